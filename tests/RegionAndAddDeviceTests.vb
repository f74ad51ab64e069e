Imports System.Net
Imports ReceiverStandIn

''' <summary>
''' The region dialog (at start and from the menu) and the Add dialog, driven through the program's
''' default form instances as a person would use them.
''' </summary>
Public Class RegionAndAddDeviceTests

    <Fact>
    Public Sub Ok_at_start_saves_the_region_and_opens_the_main_window_with_its_plans()
        UI.Run(Sub()
                   UI.RestoreIni()
                   ' Location 1 and LocationDispFlag 1 make the start show the region dialog.
                   UI.SetIni("Location", "1")
                   UI.SetIni("LocationDispFlag", "1")
                   UI.DetachEnd(UI.Forms.Form_Top)
                   UI.OnForm(Of Form_RegionSetting)(Sub(f)
                                                       ' RadioButton3 saves Location=3. Checking CB_work
                                                       ' saves LocationDispFlag=0, the inverse of the box.
                                                       f.RadioButton3.Checked = True
                                                       f.CB_work.Checked = True
                                                       f.Btn_OK.PerformClick()
                                                   End Sub)
                   Load_Main_Job()
                   Dim shown = UI.Forms.Form_Top.Visible
                   Dim slot1 = UI.Forms.Form_Top.Lbl_Dest1.Text
                   UI.Forms.Form_Top.Hide()
                   ' The main window is dropped so that later tests build a fresh one.
                   UI.Forms.Form_Top = Nothing
                   Assert.Empty(UI.Messages)
                   Assert.Contains("Location=3", UI.IniLines())
                   Assert.Contains("LocationDispFlag=0", UI.IniLines())
                   Assert.True(shown)
                   ' Location 3 fills the first destination label with CE3338 and gives four
                   ' destinations, each with band groups.
                   Assert.Equal("CE3338", slot1)
                   Assert.Equal(4, tMyInfo.tDest.Length)
                   For Each d In tMyInfo.tDest
                       Assert.NotEmpty(d.tBand_Group_Ch)
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub Menu_change_of_the_start_box_alone_is_saved_without_asking()
        UI.Run(Sub()
                   UI.StartAt(1)
                   UI.OnForm(Of Form_RegionSetting)(Sub(f)
                                                       ' Only the start box changes while the region stays
                                                       ' at 1. The result is LocationDispFlag=1, saved with
                                                       ' no message.
                                                       f.CB_work.Checked = False
                                                       f.Btn_OK.PerformClick()
                                                   End Sub)
                   Menu_RegionSetting_Job()
                   Assert.Empty(UI.Messages)
                   Assert.Contains("Location=1", UI.IniLines())
                   Assert.Contains("LocationDispFlag=1", UI.IniLines())
               End Sub)
    End Sub

    <Fact>
    Public Sub Add_of_an_address_already_in_the_tree_is_refused_as_a_conflict()
        Dim unit As New ReceiverUnit(3, 101, "1.50", IPAddress.Loopback)
        unit.Start()
        Try
            UI.Run(Sub()
                       UI.StartAt(1)
                       UI.AddUnit("127.000.000.001")
                       ' The same address a second time is refused with one message, and the tree
                       ' keeps a single unit.
                       UI.AddUnit("127.000.000.001")
                       Assert.Equal({"Your specified IP address is already registered."}, UI.Messages)
                       Assert.Equal("DWR-R02D(127.0.0.1)", UI.Forms.Form_Top.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode).Single().Text)
                   End Sub)
        Finally
            unit.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub Address_out_of_range_is_refused_and_corrected_on_leaving_the_field()
        UI.Run(Sub()
                   UI.Forms.Form_AddNewDevice.MTxt_IP.Text = "000.300.001.255"
                   Assert.True(MTxt_IP_LostFocus_Job())
                   ' Here 000 becomes 223, 300 becomes 255, and the last 255 becomes 254, all with
                   ' one "IP Address error." message.
                   Assert.Equal("223.255.001.254", UI.Forms.Form_AddNewDevice.MTxt_IP.Text)
                   Assert.StartsWith("IP Address error.", Assert.Single(UI.Messages))
               End Sub)
    End Sub
End Class
