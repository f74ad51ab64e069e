''' <summary>
''' Hands the load and both button clicks to region-setting jobs outside the class. The form closes
''' and disposes itself once the OK or Cancel job returns.
''' </summary>
Public Class Form_RegionSetting
    Private Sub Form_RegionSetting_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Load_RegionSetting_Job()
    End Sub

    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        Btn_OK_RegionSetting_Job()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Btn_Cancel_RegionSetting_Job()
        Me.Close()
        Me.Dispose()
    End Sub
End Class
