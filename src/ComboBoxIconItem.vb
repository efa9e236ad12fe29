''' <summary>
''' An item of ComboIcon: its text and the index of its image in the ImageList.
''' </summary>
Public Class ComboBoxIconItem
    Public Property Text As String
    Public Property ImageIndex As Integer

    Public Sub New(strText As String, intImageIndex As Integer)
        Text = strText
        ImageIndex = intImageIndex
    End Sub

    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class
