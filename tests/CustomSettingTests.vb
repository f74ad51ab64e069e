''' <summary>
''' The custom setting editor (Form_CustomSetting) as the main window opens it: Create new file, a
''' group set in the group editor, Save as and the saved file loaded back through the slot's
''' Property.
''' </summary>
Public Class CustomSettingTests

    ''' <summary>Create new file for model (Form_ModelSetting), with body run on the editor.</summary>
    Private Shared Sub NewFile(model As Integer, body As Action(Of Form_CustomSetting))
        UI.OnForm(Of Form_ModelSetting)(Sub(m)
                                            m.Cmb_Model.SelectedIndex = model
                                            m.Btn_OK.PerformClick()
                                        End Sub)
        UI.OnForm(Of Form_CustomSetting)(body)
        Btn_New_Top_Job()
        ' The editor's owner, Form_ModelSetting, is disposed by now. Mono's finalizer of a form with
        ' a disposed owner throws at the end of the run, which then hangs.
        UI.Forms.Form_CustomSetting.Dispose()
    End Sub

    <Fact>
    Public Sub New_file_with_one_group_is_saved_registered_and_loads_back()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "CustomSettingTests.src")
        Dim saved As Object() = Nothing
        Dim loaded As Object() = Nothing
        Dim bytes() As Byte = Nothing
        IO.File.Delete(path)

        UI.Run(Sub()
                   UI.StartAt(1)
                   NewFile(1, Sub(f)
                                  f.Cmb_GP_Index.SelectedIndex = 2
                                  UI.OnForm(Of Form_SettingCustomGroup)(Sub(g)
                                                                            g.Radio2.Checked = True
                                                                            g.Btn_AddAll.PerformClick()
                                                                            g.Btn_OK.PerformClick()
                                                                        End Sub)
                                  f.Btn_Setting.PerformClick()
                                  saved = UI.GroupOf(f, 2)
                                  UI.Answers.Enqueue(path)
                                  f.Btn_SaveAs.PerformClick()
                              End Sub)
                   ' The only message is the registration question, answered OK.
                   Assert.Equal(1, UI.Messages.Count)
                   Assert.StartsWith("Your save file is registered as the setting for WM.", UI.Messages(0))
                   Assert.Equal(path, IniFileData.loc1src2)

                   UI.OnForm(Of Form_CustomSetting)(Sub(f) loaded = UI.GroupOf(f, 2))
                   Btn_Property_Top_Job(DEST_INDEX_1)
               End Sub)

        Assert.Equal(1, saved(0))
        Assert.NotNull(saved(1))
        Assert.Equal(saved, loaded)
        Assert.True(ReadSrcFile(bytes, path))
        Assert.Equal(E_RESULT.OK, CheckSrcFile(DEST_INDEX_1, bytes))
    End Sub

    <Fact>
    Public Sub Create_new_file_leaves_the_main_window_enabled_after_OK_and_after_Cancel()
        UI.Run(Sub()
                   UI.StartAt(1)
                   Dim top = UI.ShowTop()
                   NewFile(0, Sub(f) f.Btn_Close.PerformClick())
                   Dim afterOk = top.Enabled
                   UI.OnForm(Of Form_ModelSetting)(Sub(m) m.Btn_Cancel.PerformClick())
                   Btn_New_Top_Job()
                   Dim afterCancel = top.Enabled
                   top.Hide()
                   Assert.True(afterOk, "after OK")
                   Assert.True(afterCancel, "after Cancel")
               End Sub)
    End Sub

    <Fact>
    Public Sub Save_as_refuses_a_setting_with_nothing_customized()
        UI.Run(Sub()
                   UI.StartAt(1)
                   NewFile(0, Sub(f) f.Btn_SaveAs.PerformClick())
                   Assert.Equal({"Your edited file is not customized." & vbCrLf}, UI.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub Band_index_of_a_code_the_destination_lacks_is_0()
        IniFileData.location = 1
        Assert.Equal(4, GetBandIndexFromBandCode(CH_PLAN_JB, E_SIMUKE_INDEX.JAB))
        Assert.Equal(0, GetBandIndexFromBandCode(CH_PLAN_JB, E_SIMUKE_INDEX.WL))
    End Sub

End Class
