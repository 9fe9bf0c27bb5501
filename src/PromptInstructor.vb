''' <summary>
''' Confirmation dialog whose yes and cancel buttons set CloseClass to True or False, then close, so
''' the caller can read the choice.
''' </summary>
Public Class PromptInstructor
    Public CloseClass As Boolean = False
    Private Sub yes_btn_Click(sender As Object, e As EventArgs) Handles yes_btn.Click
        CloseClass = True
        Close()
    End Sub
    Private Sub cancel_btn_Click(sender As Object, e As EventArgs) Handles cancel_btn.Click
        CloseClass = False
        Close()
    End Sub
End Class
