Imports System.Reflection

''' <summary>
''' The property dialog of a unit whose plan has three band blocks (Form_CustomSettingManyBandBlock),
''' opened on the image as Read_Job leaves it in EepromData_Read: one tab per block, and Save as
''' saves the chosen tab when it holds a setting.
''' </summary>
Public Class ManyBandBlockTests

    <Fact>
    Public Sub Three_block_unit_shows_its_custom_group_and_saves_the_chosen_tab()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "ManyBandBlockTests.src")
        Dim kind As E_CH_PLAN_KIND_INDEX = E_CH_PLAN_KIND_INDEX.WL_WM_WH_V3
        Dim freqs() As UShort = Nothing
        Dim tabs() As String = Nothing
        Dim names() As String = Nothing
        Dim band As Object = Nothing
        Dim shown() As Object = Nothing
        Dim bytes() As Byte = Nothing
        IO.File.Delete(path)

        UI.Run(Sub()
                   UI.StartAt(1)
                   ' The setting written to the unit: WM, named "MBB", every TV band used, custom
                   ' group C03 on band 1 with the band's frequencies 2, 0 and 1.
                   With tMyInfo.tDest(E_SIMUKE_INDEX.WM)
                       freqs = {.tBandAllFreq(1).intFreq(2), .tBandAllFreq(1).intFreq(0), .tBandAllFreq(1).intFreq(1)}
                       .tUpdate.Initialize()
                       .tUpdate.customFlag = 1
                       .tUpdate.customName = "MBB"
                       .tUpdate.tvBandNum = .tTVChannel.Length
                       ReDim .tUpdate.tCS_TVBand(.tTVChannel.Length - 1)
                       For i = 0 To UBound(.tUpdate.tCS_TVBand)
                           .tUpdate.tCS_TVBand(i).useFlag = 1
                       Next
                       For g = 0 To 11
                           .tUpdate.tCS_GPCH(g).usFreq = Enumerable.Repeat(UShort.MaxValue, 24).ToArray()
                       Next
                       .tUpdate.tCS_GPCH(2).gpEnabled = 1
                       .tUpdate.tCS_GPCH(2).bandCode = GetBandCodeFromBandIndex(E_SIMUKE_INDEX.WM, 1)
                       freqs.CopyTo(.tUpdate.tCS_GPCH(2).usFreq, 0)
                   End With

                   ' The unit's image as Write_Job builds it, and as Read_Job leaves it after
                   ' reading it from the unit's node.
                   ReDim tAryEepRom(Loc_CHPlanKind_Table(0) - 1)
                   Assert.True(GetType(Form_Top).Assembly.GetType("TelsaZo.Mod_Top").GetMethod("make_EEPROM_Data_New_72MHz_NBandBlock", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, New Object() {kind}))
                   EepromData_Read = tAryEepRom(kind).tEepRom
                   UI.Forms.Form_Top.TreeView1.Nodes.Add("WL/WM/WH").Nodes.Add("unit")
                   tMyInfo.tModelProperty.parentIndex = 0
                   tMyInfo.tModelProperty.childIndex = 0
                   tMyInfo.tModelProperty.simukeIndex = E_SIMUKE_INDEX.WL_WM_WH

                   ' As Mod_ProgressBar opens it after a good read.
                   CustomSettingManyBandBlockEvent = 3
                   CustomGPManyBandBlock_DispState = 3
                   UI.OnForm(Of Form_CustomSettingManyBandBlock)(Sub(f)
                                                                     tabs = f.TabControl1.TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToArray()
                                                                     names = f.Txt_Custom_Names.Select(Function(t) t.Text).ToArray()
                                                                     band = f.DG_Bands(1).Rows(0).Cells(2).Value
                                                                     shown = f.DG_CGs(1).Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Cells(2).Value IsNot Nothing).Select(Function(r) r.Cells(2).Value).ToArray()
                                                                     ' WL's block holds no setting: nothing to save.
                                                                     f.TabControl1.SelectedIndex = 0
                                                                     f.Btn_SaveAs.PerformClick()
                                                                     f.TabControl1.SelectedIndex = 1
                                                                     UI.Answers.Enqueue(path)
                                                                     f.Btn_SaveAs.PerformClick()
                                                                 End Sub)
                   UI.Forms.Form_CustomSettingManyBandBlock.ShowDialog()
                   ' Drops the main window holding the node, as StartAt does.
                   UI.Forms.Form_Top = Nothing
                   Assert.Equal({"Your edited file is not customized." & vbCrLf}, UI.Messages)
               End Sub)

        Assert.Equal({"WL", "WM", "WH"}, tabs)
        Assert.Equal("MBB", names(1))
        Assert.Equal(1, band)
        Assert.Equal(New Object() {2, 0, 1}, shown)

        ' The saved file is WM's (the chosen tab) and holds the group as written to the unit.
        Assert.True(ReadSrcFile(bytes, path))
        Assert.Equal(E_RESULT.OK, CheckSrcFile(E_SIMUKE_INDEX.WM, bytes))
        tMyInfo.tDest(E_SIMUKE_INDEX.WM).tUpdate.tCS_GPCH(2).usFreq = Nothing
        Assert.True(MakeUpdateDataFromByteArray(E_SIMUKE_INDEX.WM, bytes))
        Assert.Equal(freqs, tMyInfo.tDest(E_SIMUKE_INDEX.WM).tUpdate.tCS_GPCH(2).usFreq.Take(3))
    End Sub

End Class
