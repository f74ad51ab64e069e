''' <summary>
''' Gathers the form's four result labels and grids into indexable arrays on load, then hands
''' loading to Load_Result_Job and OK clicks to Btn_OK_Result_Job.
''' </summary>
Public Class Form_Result

    Public Lbl_Results() As Label
    Public DGV_Results() As DataGridView

    Private Sub init_control_array_for_Results()
        ' ReDim takes an upper bound, so 3 gives four slots, indices 0 to 3.
        Dim temp As Integer = 3

        ReDim Lbl_Results(temp)
        Lbl_Results(0) = Label1
        Lbl_Results(1) = Label2
        Lbl_Results(2) = Label3
        Lbl_Results(3) = Label4

        ReDim DGV_Results(temp)
        DGV_Results(0) = DGV_Result1
        DGV_Results(1) = DGV_Result2
        DGV_Results(2) = DGV_Result3
        DGV_Results(3) = DGV_Result4
    End Sub

    Private Sub Form_Result_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Filling the arrays first means they are populated before Load_Result_Job runs.
        init_control_array_for_Results()
        Load_Result_Job()
    End Sub

    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        Btn_OK_Result_Job()
    End Sub
End Class
