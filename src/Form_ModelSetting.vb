''' <summary>
''' Passes form load and the OK and Cancel clicks to their shared job routines; each button runs its
''' job before the form is closed and disposed.
''' </summary>
Public Class Form_ModelSetting
    Private Sub Form_ModelSetting_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Load_ModelSetting_Job()
    End Sub

    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        Btn_OK_ModelSetting_Job()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Btn_Cancel_ModelSetting_Job()
        Me.Close()
        Me.Dispose()
    End Sub
End Class
