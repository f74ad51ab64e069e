''' <summary>
''' Passes form load and the Yes and No clicks to shared job routines and closes the form after each
''' button job, with PreConfirmEvent holding the result.
''' </summary>
Public Class Form_Preconfirm

    Private Sub Form_Preconfirm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        'Set Event_ID EVT_PRECONFIRM_NO, If operator close preconfirm window with X
        If PreConfirmEvent = EVT_PRECONFIRM_NONE Then
            ' Any value other than EVT_PRECONFIRM_NONE is left unchanged when the form closes.
            PreConfirmEvent = EVT_PRECONFIRM_NO
        End If
    End Sub

    Private Sub Form_Preconfirm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Load_Preconfirm_Job()
    End Sub

    Private Sub Btn_Yes_Click(sender As Object, e As EventArgs) Handles Btn_Yes.Click
        Call Click_Btn_Yes_Job()
        Close()
    End Sub

    Private Sub Btn_No_Click(sender As Object, e As EventArgs) Handles Btn_No.Click
        Call Click_Btn_No_Job()
        Close()
    End Sub
End Class
