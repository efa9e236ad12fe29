''' <summary>
''' The program's jobs, run through frmMain as a user runs them.
''' </summary>
Public Class frmMainTests
    Implements IDisposable

    Private ReadOnly m_Form As New frmMain

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Form.Dispose()
    End Sub

    <Fact>
    Public Sub Start_ShowsVersionAndEveryLookWithItsPreview()
        m_Form.Show()
        Assert.Matches(" v\d+(\.\d+)+$", m_Form.Text)
        Dim Looks As List(Of ComboBoxIconItem) = m_Form.cbImgTyp.Items.Cast(Of ComboBoxIconItem).ToList
        Assert.Equal({"Blue", "Red"}, Looks.Select(Function(Item) Item.ToString))
        For Each Item As ComboBoxIconItem In Looks
            Assert.InRange(Item.ImageIndex, 0, m_Form.imTYP.Images.Count - 1)
            Assert.Equal(Item.ImageIndex, m_Form.imTYP.Images.IndexOfKey(Item.ToString))
        Next
    End Sub
End Class
