Imports System.Net
Imports System.Net.NetworkInformation
Imports ReceiverStandIn

''' <summary>
''' Each unit job end to end, as the main window's buttons start it, against the stand-in unit on
''' loopback: a DWR-R02D with destination 101 (WL, location 1) holding the WL factory plan.
''' </summary>
Public Class DeviceTests

    Private Const UNIT_IP As String = "127.000.000.001"
    ' Custom flag of a 2K image: page 3, byte 14 (getResultCustomFlagFromEepRead).
    Private Const CUSTOM_FLAG_ADR As Integer = &H26E

    ''' <summary>The factory plan of a WL unit, as Erase_Job builds it (getResourseType gives TYPE_WL_V2).</summary>
    Private Shared Function FactoryPlan() As T_EEPROM_DATA()
        Dim strPlan As String = ""
        Dim plan() As T_EEPROM_DATA = Nothing
        Read_Resource(TYPE_WL_V2, strPlan)
        Conv_Str2EEPROM_Data(EEPROM_SIZE_V2, plan, strPlan)
        Return plan
    End Function

    ''' <summary>Starts a stand-in unit at 127.0.0.1 that holds the factory plan.</summary>
    Private Shared Function StartUnit() As ReceiverUnit
        ' Model code 3 gives boot port 50001, the DWR-R02D of the tree text. Destination 101 is
        ' reported to command 07, and the version goes out as the 8-byte padded string "1.50    ".
        Dim unit As New ReceiverUnit(3, 101, "1.50", IPAddress.Loopback)
        For Each p In FactoryPlan()
            For i = 0 To EEPROM_PAGE_SIZE - 1
                unit.Store(p.PageStartAddress + i) = CByte(p.data(i))
            Next
        Next
        ' Start must come before any Add or Search. It binds UDP 51010 on every address, and TCP
        ' 51000 and 50001 on loopback.
        unit.Start()
        Return unit
    End Function

    ''' <summary>Property on the first unit of the tree, as a right click on its node selects it.</summary>
    Private Shared Sub ReadProperty()
        ' Nodes(0).Nodes(0) is the first unit under the first destination node. Setting it as
        ' selectedNode takes the place of the right click, so the menu job acts on that unit.
        tMyInfo.tTopSetting.selectedNode = UI.Forms.Form_Top.TreeView1.Nodes(0).Nodes(0)
        ContextMenuStrip1_Click_Job()
    End Sub

    Private Shared Sub WithUnit(body As Action(Of ReceiverUnit))
        Dim unit = StartUnit()
        Try
            UI.Run(Sub() body(unit))
        Finally
            ' Stop runs even when an assertion fails. This releases the three ports, so the next
            ' test's unit can bind them again.
            unit.Stop()
        End Try
    End Sub

    '--- Search and Add ---------------------------------------------------------------------------

    <Fact>
    Public Sub Search_finds_the_unit_and_fills_the_tree()
        ' Search broadcasts on every card: only inside the test namespace, whose cards are all loopback addresses.
        Dim outside = NetworkInterface.GetAllNetworkInterfaces().
            Where(Function(n) n.OperationalStatus = OperationalStatus.Up AndAlso n.NetworkInterfaceType <> NetworkInterfaceType.Loopback).
            SelectMany(Function(n) n.GetIPProperties().UnicastAddresses).
            Where(Function(a) a.Address.AddressFamily = Sockets.AddressFamily.InterNetwork AndAlso a.Address.GetAddressBytes()(0) <> 127).
            Select(Function(a) a.Address.ToString()).ToArray()
        ' The query above collects every IPv4 address of a running non-loopback card whose first
        ' byte isn't 127. Any such address fails the test here, before a broadcast could leave the
        ' machine.
        Assert.True(outside.Length = 0, "Search would broadcast on " & String.Join(", ", outside) & ": run it with bash tests/run only.")

        WithUnit(Sub(unit)
                     UI.StartAt(1)
                     Btn_Search_Top_Job()
                     Assert.Empty(UI.Messages)
                     Dim tree = UI.Forms.Form_Top.TreeView1
                     ' Single fails if the search added a second node, for example from a
                     ' duplicate reply.
                     Assert.Equal("WL", tree.Nodes.Cast(Of TreeNode).Single().Text)
                     Assert.Equal("DWR-R02D(127.0.0.1)", tree.Nodes(0).Nodes.Cast(Of TreeNode).Single().Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub Add_reports_not_detected_where_no_unit_listens_or_it_refuses_or_drops_and_reads_split_replies()
        Const NOT_DETECTED As String = "DWR with your specified IP address is not detected."
        UI.Run(Sub()
                   UI.StartAt(1)
                   UI.AddUnit(UNIT_IP)
                   ' No unit listened yet: the next Add closes the UDP client whose receive this one left pending.
                   Dim unit = StartUnit()
                   Try
                       ' The unit now answers the 0B connection request with NAK, which gives the
                       ' second message.
                       unit.RefuseConnection = True
                       UI.AddUnit(UNIT_IP)
                       unit.RefuseConnection = False
                       ' The 51000 connection is now closed instead of answered, which gives the
                       ' third message.
                       unit.DropReplies = True
                       UI.AddUnit(UNIT_IP)
                       Assert.Equal({NOT_DETECTED, NOT_DETECTED, NOT_DETECTED}, UI.Messages)
                       Assert.Empty(UI.Forms.Form_Top.TreeView1.Nodes)

                       unit.DropReplies = False
                       ' Each 51000 reply now arrives as 3 bytes, a 100 ms pause, then the rest.
                       ' The Add still succeeds, so the program reads a reply header across
                       ' separate receives.
                       unit.SplitReplies = True
                       UI.AddUnit(UNIT_IP)
                       Assert.Equal("DWR-R02D(127.0.0.1)", UI.Forms.Form_Top.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode).Single().Text)
                   Finally
                       unit.Stop()
                   End Try
               End Sub)
    End Sub

    '--- Write and Property -------------------------------------------------------------------------

    <Fact>
    Public Sub Write_of_a_src_then_a_read_gives_back_the_custom_flag_and_the_group()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "DeviceTests.src")
        WithUnit(Sub(unit)
                     UI.StartAt(1)
                     UI.AddUnit(UNIT_IP)
                     Dim written = UI.MakeSrc(path)
                     UI.Answers.Enqueue(path)
                     Btn_Read_Top_Job(DEST_INDEX_0)
                     Btn_Write_Top_Job()
                     Dim read As Object() = Nothing
                     ' The handler is set before ReadProperty opens the editor. It runs when the
                     ' editor shows, and it captures group 0 as read back from the unit.
                     UI.OnForm(Of Form_CustomSetting)(Sub(f) read = UI.GroupOf(f, 0))
                     ReadProperty()
                     Assert.Equal({"Writing custom settings is complete." & vbCrLf}, UI.Messages)
                     Assert.Equal(E_TF_FLAG._TRUE, unit.Store(CUSTOM_FLAG_ADR))
                     Assert.Equal({0, 0, 1, 2, 3}, written.Take(5))
                     Assert.Equal(written, read)
                 End Sub)
    End Sub

    '--- Erase ------------------------------------------------------------------------------------

    <Fact>
    Public Sub Erase_puts_the_factory_plan_back_and_a_read_says_not_customized()
        WithUnit(Sub(unit)
                     ' The unit starts out marked customized, so the final read saying not
                     ' customized shows the erase took effect.
                     unit.Store(CUSTOM_FLAG_ADR) = E_TF_FLAG._TRUE
                     UI.StartAt(1)
                     UI.AddUnit(UNIT_IP)
                     Btn_Erase_Top_Job()
                     ReadProperty()
                     Assert.Equal({"Erasing custom settings is complete." & vbCrLf, "This model is not customized." & vbCrLf}, UI.Messages)
                     Dim plan = FactoryPlan()
                     ' The flattened plan is compared with one run of store bytes, starting at the
                     ' first page's address and spanning plan.Length pages.
                     Assert.Equal(plan.SelectMany(Function(p) p.data.Select(Function(d) CByte(d))), unit.Store.Skip(plan(0).PageStartAddress).Take(plan.Length * EEPROM_PAGE_SIZE))
                 End Sub)
    End Sub

    <Fact>
    Public Sub Erase_of_a_unit_whose_destination_changed_reports_a_mismatch()
        WithUnit(Sub(unit)
                     UI.StartAt(1)
                     UI.AddUnit(UNIT_IP)
                     ' Add recorded destination 101, but the unit now reports 105. Erase must
                     ' notice the difference and refuse.
                     unit.DestinationCode = 105
                     unit.Store(CUSTOM_FLAG_ADR) = E_TF_FLAG._TRUE
                     Dim shown As String() = Nothing
                     UI.OnForm(Of Form_Result)(Sub(f) shown = {f.Text, f.Lbl_Results(0).Text, CStr(f.DGV_Results(0).Rows(0).Cells(0).Value)})
                     Btn_Erase_Top_Job()
                     Assert.Equal("Erase", shown(0))
                     Assert.StartsWith("The following models did not Erase. Because the destination", shown(1))
                     Assert.Equal("DWR-R02D(127.0.0.1)", shown(2))
                     ' The flag is left at _TRUE, so nothing was written to the unit.
                     Assert.Equal(E_TF_FLAG._TRUE, unit.Store(CUSTOM_FLAG_ADR))
                 End Sub)
    End Sub

End Class
