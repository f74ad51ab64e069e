''' <summary>
''' Runs Load_ProgressBar_Job when the form loads and silently ignores any error it raises.
''' </summary>
Public Class Form_ProgressBar

    Private Sub Form_ProgressBar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error GoTo Form_ProgressBar_Load_error

        Load_ProgressBar_Job()

        Exit Sub

Form_ProgressBar_Load_error:
        Exit Sub
    End Sub
End Class
