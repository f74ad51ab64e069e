''' <summary>
''' The channel plans in the exe and the files beside it: a start at each location builds every
''' destination from them, a plan survives DebugMakeFile, and an unknown index has no plan.
''' </summary>
Public Class ResourceTests

    <Theory>
    <InlineData(1)>
    <InlineData(2)>
    <InlineData(3)>
    <InlineData(4)>
    Public Sub Start_fills_bands_groups_channels_and_tv_table_of_every_destination(location As Integer)
        UI.Run(Sub()
                   ' The location number picks one of the four code tables by zero-based index
                   ' (location 1 takes the first). Each row is a destination and each column a
                   ' band, so dbCode(d, b) is the code expected for band b of destination d.
                   Dim dbCode(,) As Byte = {Loc1_DBCode_Table, Loc2_DBCode_Table, Loc3_DBCode_Table, Loc4_DBCode_Table}(location - 1)

                   UI.StartAt(location)
                   Assert.Empty(UI.Messages)
                   ' The number of destinations built must equal the table entry for this
                   ' location.
                   Assert.Equal(CInt(LDNum_Table(location - 1)), tMyInfo.tDest.Length)
                   For d = 0 To UBound(tMyInfo.tDest)
                       With tMyInfo.tDest(d)
                           Assert.NotEmpty(.tTVChannel)
                           Assert.All(.tTVChannel, Sub(tv) Assert.True(tv.startFreq < tv.endFreq))
                           Assert.Equal(.tBand_Group_Ch.Length, .tBandAllFreq.Length)
                           For b = 0 To UBound(.tBand_Group_Ch)
                               Assert.Equal(dbCode(d, b), .tBand_Group_Ch(b).code)
                               Assert.Equal(12, .tBand_Group_Ch(b).maxCustomGPNum)
                               ' Every preset channel is in the band's list, which the custom-group editor looks it up in.
                               Dim allFreq As New HashSet(Of String)(.tBandAllFreq(b).strFreq)
                               Assert.All(.tBand_Group_Ch(b).tGp, Sub(gp)
                                                                      Assert.NotEmpty(gp.tCh)
                                                                      Assert.Subset(allFreq, New HashSet(Of String)(gp.tCh.Select(Function(c) c.strFreq)))
                                                                  End Sub)
                               Assert.NotEmpty(.tBandAllFreq(b).intFreq)
                               For i = 0 To UBound(.tBandAllFreq(b).intFreq)
                                   ' The shown string is intFreq times 25, split at the thousands
                                   ' with a three-digit fraction: 18003 gives 450075, so the
                                   ' expected string is "450.075".
                                   Assert.Equal(.tBandAllFreq(b).intFreq(i) * 25 \ 1000 & "." & (.tBandAllFreq(b).intFreq(i) * 25 Mod 1000).ToString("000"), .tBandAllFreq(b).strFreq(i))
                               Next
                           Next
                       End With
                   Next
                   ' Location 4 builds no plans. Every other location must leave each plan with at
                   ' least 24 remaining pages.
                   If location = 4 Then
                       Assert.Null(tMyInfo.eeprom_v1)
                   Else
                       Assert.All(tMyInfo.eeprom_v1, Sub(v1) Assert.True(v1.remainEepPageNum >= 24))
                   End If
               End Sub)
    End Sub

    ''' <summary>
    ''' Each plan index is paired with its EEPROM size constant, which the parser takes as the type
    ''' for both reading the resource and reading the file back.
    ''' </summary>
    <Theory>
    <InlineData(TYPE_JB_V1, EEPROM_SIZE_V1)>
    <InlineData(TYPE_WH_V2, EEPROM_SIZE_V2)>
    <InlineData(TYPE_WH_JB_1_2G_V3, EEPROM_SIZE_V3)>
    Public Sub Plan_written_back_by_DebugMakeFile_gives_the_same_pages(index As Byte, eepType As Byte)
        UI.Run(Sub()
                   Dim strPlan As String = ""
                   Dim plan() As T_EEPROM_DATA = Nothing
                   Dim back() As T_EEPROM_DATA = Nothing
                   ' GetTempFileName creates an empty file. Its path is queued as the answer to
                   ' the file dialog that DebugMakeFile opens.
                   Dim path As String = IO.Path.GetTempFileName()

                   Assert.True(Read_Resource(index, strPlan))
                   Conv_Str2EEPROM_Data(eepType, plan, strPlan)
                   ' The plan is placed in slot 0, the index passed to DebugMakeFile.
                   ReDim tAryEepRom(0)
                   tAryEepRom(0).tEepRom = plan
                   UI.Answers.Enqueue(path)
                   DebugMakeFile(0)

                   ' The file holds every page: each line of the plan and all-255 lines besides.
                   Assert.Subset(New HashSet(Of String)(IO.File.ReadAllLines(path)), New HashSet(Of String)(Split(strPlan, vbCrLf).Where(Function(s) s <> "")))
                   ' The file is parsed with the same type as the resource, so any page that was
                   ' added or changed shows up as a length or data mismatch.
                   Conv_Str2EEPROM_Data(eepType, back, IO.File.ReadAllText(path))
                   ' The file is deleted before the page comparisons, so a mismatch there leaves
                   ' no file behind.
                   IO.File.Delete(path)
                   Assert.Equal(plan.Length, back.Length)
                   For i = 0 To UBound(plan)
                       Assert.Equal(plan(i).PageStartAddress, back(i).PageStartAddress)
                       Assert.Equal(plan(i).data, back(i).data)
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub Index_with_no_plan_returns_False()
        ' The string is seeded with a non-empty value, so the test can see that a failed lookup
        ' clears it.
        Dim strResource As String = "x"

        Assert.False(Read_Resource(TYPE_NONE, strResource))
        Assert.Equal("", strResource)
    End Sub

End Class
