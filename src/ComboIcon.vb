''' <summary>
''' An owner-drawn ComboBox that shows each item's image from ImageList in front of its text.
''' </summary>
Public Class ComboIcon
    Inherits ComboBox

    Public Property ImageList As ImageList

    Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
        e.DrawBackground()
        If e.Index >= 0 Then
            Dim Item As ComboBoxIconItem = Items(e.Index)
            ' An item with image index -1 has no preview and shows its text only.
            If Item.ImageIndex >= 0 Then
                ImageList.Draw(e.Graphics, e.Bounds.Left, e.Bounds.Top + (e.Bounds.Height - ImageList.ImageSize.Height) \ 2, Item.ImageIndex)
            End If
            TextRenderer.DrawText(e.Graphics, Item.ToString, e.Font, New Point(e.Bounds.Left + ImageList.ImageSize.Width + 2, e.Bounds.Top), e.ForeColor)
        End If
        e.DrawFocusRectangle()
        MyBase.OnDrawItem(e)
    End Sub
End Class
