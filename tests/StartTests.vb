Public Class StartTests
    <Fact>
    Public Sub Start_reads_ini_tv_table_and_plans_and_opens_the_main_window()
        UI.Run(Sub()
                   Dim slots As String() = Nothing
                   UI.OnForm(Of Form_Top)(Sub(f)
                                              slots = {f.Lbl_Dest1.Text, f.Lbl_Dest2.Text, f.Lbl_Dest3.Text, f.Lbl_Dest4.Text, f.Lbl_Dest5.Text}
                                              f.Hide()
                                          End Sub)
                   UI.StartAt(1)
                   Assert.Empty(UI.Messages)
                   Assert.Equal({"WL", "WM", "WH", "JAB", "1.2G"}, slots)
                   Assert.Equal(5, tMyInfo.tDest.Length)
                   For Each d In tMyInfo.tDest
                       Assert.NotEmpty(d.tBand_Group_Ch)
                       Assert.NotEmpty(d.tTVChannel)
                   Next
               End Sub)
    End Sub
End Class
