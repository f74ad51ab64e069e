''' <summary>
''' Hands each event of the dialog to its own job routine outside the class: the load, MTxt_IP
''' losing focus, and the OK and Cancel clicks. The form keeps no state of its own.
''' </summary>
Public Class Form_AddNewDevice
    Private Sub Form_AddNewDevice_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Load_AddNewDevice_Job()
    End Sub

    Private Sub MTxt_IP_LostFocus(sender As Object, e As EventArgs) Handles MTxt_IP.LostFocus
        MTxt_IP_LostFocus_Job()
    End Sub

    ' Both jobs close the form themselves.
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        Btn_OK_AddNewDevice_Job()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Btn_Cancel_AddNewDevice_Job()
    End Sub
End Class
