''' <summary>
''' Answers the message boxes that frmMain shows: a Timer that gives every open form other than
''' frmMain the next answer as its DialogResult (OK once the answers run out).
''' </summary>
Friend Class MessageBoxAnswerer
    Implements IDisposable

    Private ReadOnly m_Answers As Queue(Of DialogResult)
    Private WithEvents m_Timer As New Timer With {.Interval = 50}
    Public ReadOnly Answered As New List(Of Form)

    Public Sub New(ParamArray Answers As DialogResult())
        m_Answers = New Queue(Of DialogResult)(Answers)
        m_Timer.Start()
    End Sub

    Private Sub m_Timer_Tick(sender As Object, e As EventArgs) Handles m_Timer.Tick
        For Each OpenForm As Form In Application.OpenForms.Cast(Of Form).ToList
            If Not TypeOf OpenForm Is frmMain AndAlso Not Answered.Contains(OpenForm) Then
                Answered.Add(OpenForm)
                OpenForm.DialogResult = If(m_Answers.Count > 0, m_Answers.Dequeue, DialogResult.OK)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Dispose()
    End Sub
End Class
