''' <summary>
''' The main window's own jobs: clearing a slot through its right-click menu, and the version.
''' </summary>
Public Class TopTests

    Private Shared Sub Raise(c As Control, handler As String, e As EventArgs)
        GetType(Control).GetMethod(handler, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, {e})
    End Sub

    ''' <summary>At location 2 the slot's file also sets the group limit of the JB_V1 plan, which Delete resets.</summary>
    <Fact>
    Public Sub Delete_on_a_loaded_slot_clears_its_name_ini_key_group_limit_and_Property()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "TopTests.src")
        UI.Run(Sub()
                   UI.StartAt(2)
                   Dim top = UI.ShowTop()
                   UI.MakeSrc(path)
                   UI.Answers.Enqueue(path)
                   Btn_Read_Top_Job(DEST_INDEX_0)
                   Assert.Equal(path, IniFileData.loc2src1)
                   Assert.NotEqual(0, tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.JB_V1).maxGroupNum)
                   ' Mono's TextBox keeps its own menu in Control.context_menu (its ContextMenu property
                   ' hides it); that menu would take the right-click instead of ContextMenuStrip2.
                   Assert.Null(GetType(Control).GetField("context_menu", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(top.Txt_FileName1))

                   Dim right As New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)
                   Raise(top.Txt_FileName1, "OnMouseDown", right)
                   Raise(top.Txt_FileName1, "OnMouseUp", right)
                   Assert.Equal(top.Txt_FileName1.PointToScreen(New Drawing.Point(5, 5)), top.ContextMenuStrip2.Location)
                   Raise(top.ContextMenuStrip2, "OnClick", EventArgs.Empty)
                   top.ContextMenuStrip2.Close()
                   top.Hide()
                   Assert.Equal("", top.Txt_FileName1.Text)
                   Assert.False(top.Btn_Property1.Enabled)
                   Assert.Equal("", IniFileData.loc2src1)
                   Assert.Contains("Loc2src1=", UI.IniLines())
                   Assert.Equal(0, tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.JB_V1).maxGroupNum)
               End Sub)
    End Sub

    <Fact>
    Public Sub GUI_version_shows_the_version_and_its_date()
        UI.Run(Sub()
                   Menu_GUIVersion_Job()
                   Assert.Contains("GUI Version: " & STR_GUI_VERSION, Assert.Single(UI.Messages))
                   Assert.Contains("Date: " & STR_VER_DATE, UI.Messages(0))
               End Sub)
    End Sub

End Class
