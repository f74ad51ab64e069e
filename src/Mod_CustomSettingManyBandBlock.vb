''' <summary>
''' Fills a multi-tab, read-only custom setting form from the EEPROM image in EepromData_Read and
''' lets one tab be saved to a file. Load_CustomSettingManyBandBlock_Job runs the private
''' initializer, prepares the save dialog and shows the form. The initializer acts only when
''' CustomSettingManyBandBlockEvent is 3, and it sets the event back to 0 both when it finishes and
''' when it rejects the destination code. Each tab is built from a block address stored in page 0
''' and from the pages at and after that block's top page. The save job rebuilds source data from
''' one tab's controls and writes it only if IsSrcFileCustomized accepts it, and the draw routine
''' outlines a tab page.
''' </summary>
Module Mod_CustomSettingManyBandBlock
    Public Function Load_CustomSettingManyBandBlock_Job() As Boolean
        On Error GoTo err_

        With Form_CustomSettingManyBandBlock

            '表示初期化
            init_Disp_CustomSettingManyBandBlock()

            InitSaveFileDialog(.SaveFileDialog1)

            '表示
            .Visible = True
        End With

        Return True
' Errors in the initializer are caught by its own handler, so False here comes only from the
' dialog setup or from showing the form.
err_:
        Return False
    End Function

    Private Sub init_Disp_CustomSettingManyBandBlock()

        On Error GoTo err_
        Dim block_count As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim tv_gb As Integer
        Dim gp_gb As Integer
        Dim rawGuardU As Integer
        ' IniFileData.location is treated as one-based, so subtracting 1 gives the LD_Table row
        ' used for the model text.
        Dim localIdx As Integer = IniFileData.location - 1
        Dim simukeIndex() As E_SIMUKE_INDEX
        Dim topPage As Integer
        Dim destCode As Byte
        Dim channleName As String = ""
        Dim tvChNum As Integer
        Dim check_bit16 As UInt16
        Dim blockAdr As UInt16
        Dim rawGuardL As Integer
        Dim byteNo As Integer
        Dim bitNo As Integer
        Dim bandIndex As Integer
        Dim allCHFreqNum As Integer

        ' Only event value 3 builds the display; any other value leaves the form untouched.
        Select Case CustomSettingManyBandBlockEvent
            Case 3


                ' The progress form is hidden and closed before the tabs are filled.
                With Form_ProgressBar
                    .Visible = False
                    .Close()
                End With

                With Form_CustomSettingManyBandBlock
                    .Text = "Property " + Form_Top.TreeView1.Nodes(tMyInfo.tModelProperty.parentIndex).Nodes(tMyInfo.tModelProperty.childIndex).Text
                    ' Byte 0 of page 1 holds the destination code that picks the tab layout, and
                    ' byte 0 of page 0 holds the number of blocks.
                    destCode = EepromData_Read(1).data(0)

                    block_count = EepromData_Read(0).data(0)


                    '機種確認
                    ReDim simukeIndex(block_count - 1)
                    ' Both accepted codes fill three simukeIndex entries and name tab pages 0 to
                    ' 2, so a block_count below 3 raises an index error that ends the sub through
                    ' err_.
                    Select Case destCode
                        Case 115
                            simukeIndex(0) = E_SIMUKE_INDEX.WL
                            simukeIndex(1) = E_SIMUKE_INDEX.WM
                            simukeIndex(2) = E_SIMUKE_INDEX.WH

                            .TabControl1.TabPages(0).Text = "WL"
                            .TabControl1.TabPages(1).Text = "WM"
                            .TabControl1.TabPages(2).Text = "WH"


                        Case 116
                            simukeIndex(0) = E_SIMUKE_INDEX.WH
                            simukeIndex(1) = E_SIMUKE_INDEX.JAB
                            simukeIndex(2) = E_SIMUKE_INDEX.J1_2G

                            .TabControl1.TabPages(0).Text = "WH"
                            .TabControl1.TabPages(1).Text = "JB"
                            .TabControl1.TabPages(2).Text = "1.2G"

                        ' An unrecognised code clears the event flag and leaves every tab
                        ' unfilled.
                        Case Else
                            CustomSettingManyBandBlockEvent = 0

                            Exit Sub

                    End Select

                    For i = 0 To block_count - 1
                        '-----------------------------------
                        '   CustomChannel Names
                        '-----------------------------------

                        blockAdr = EepromData_Read(0).data(1 + i * 2) + EepromData_Read(0).data(2 + i * 2) * &H100

                        ' The block address read just above is little-endian, with two bytes per
                        ' block after the count byte. For i = 1, bytes 3 and 4 of page 0 holding
                        ' &H34 and &H12 give &H1234, which GetEepRomTopPage turns into the block's
                        ' first page.
                        topPage = GetEepRomTopPage(blockAdr, EepromData_Read)
                        .Txt_Custom_Names(i).ReadOnly = True
                        channleName = ""

                        ' The name comes from the first 8 bytes of page topPage+3; any byte of 128
                        ' or more becomes a space, and the later Trim strips padding from both
                        ' ends.
                        For j = 0 To 7
                            If EepromData_Read(topPage + 3).data(0 + j) < 128 Then
                                channleName = channleName + Chr(EepromData_Read(topPage + 3).data(0 + j))
                            Else
                                channleName = channleName + " "
                            End If
                        Next

                        .Txt_Custom_Names(i).Text = Trim(channleName)


                        '-----------------------------------
                        '   Models
                        '-----------------------------------

                        .Txt_Models(i).ReadOnly = True
                        .Txt_Models(i).Text = LD_Table(localIdx, simukeIndex(i))

                        '-----------------------------------
                        '   Custom Types
                        '-----------------------------------

                        .Cmb_Custom_Types(i).Enabled = False
                        ' Byte 9 of page topPage+3 is used directly as the combo index, so it must
                        ' fall within the combo's item count or the error handler ends the load.
                        .Cmb_Custom_Types(i).SelectedIndex = EepromData_Read(topPage + 3).data(9)
                        '-----------------------------------
                        'TV Channels
                        '-----------------------------------
                        tvChNum = EepromData_Read(topPage + 3).data(15)

                        ' Byte 15 of page topPage+3 gives the TV channel row count; all rows are
                        ' added first, then their headers come from the destination's tTVChannel
                        ' table.
                        .DG_TV_CHs(i).Rows.Clear()
                        For j = 0 To tvChNum - 1
                            .DG_TV_CHs(i).Rows.Add()
                        Next

                        For j = 0 To tvChNum - 1
                            .DG_TV_CHs(i).Rows(j).HeaderCell.Value = GetStrTV_CH_Header(tMyInfo.tDest(simukeIndex(i)).tTVChannel(j))
                        Next
                        Init_guardband_collection(1, .DG_TV_CHs(i))
                        Init_guardband_collection(2, .DG_TV_CHs(i))
                        ' Bytes 16 (low) and 17 (high) of page topPage+3 form a 16-bit enable
                        ' mask, and row j counts as enabled when Bit16Value(j) overlaps it.
                        check_bit16 = EepromData_Read(topPage + 3).data(16 + 1) * &H100 + EepromData_Read(topPage + 3).data(16)

                        For j = 0 To tvChNum - 1
                            If (Bit16Value(j) And check_bit16) Then
                                .DG_TV_CHs(i).Rows(j).Cells(0).Value = True
                            Else
                                .DG_TV_CHs(i).Rows(j).Cells(0).Value = False

                            End If
                            ' Lower guard bands start at byte 0 of page topPage+4 and upper ones
                            ' at byte 16, and raw values above 40 show as 0. The shown value is
                            ' the raw value integer-divided by guardBandStep \ basicGuardBand; for
                            ' example, raw 7 with step 10 and basic 5 gives 7 \ 2 = 3.
                            If EepromData_Read(topPage + 4).data(0 + j) <= 40 Then
                                tv_gb = EepromData_Read(topPage + 4).data(0 + j)
                                tv_gb = tv_gb \ (IniFileData.guardBandStep \ IniFileData.basicGuardBand)
                                .DG_TV_CHs(i).Rows(j).Cells(1).Value = tv_gb
                                rawGuardL = EepromData_Read(topPage + 4).data(0 + j)
                            Else
                                .DG_TV_CHs(i).Rows(j).Cells(1).Value = 0
                                rawGuardL = 0
                            End If

                            If EepromData_Read(topPage + 4).data(16 + j) <= 40 Then
                                gp_gb = EepromData_Read(topPage + 4).data(16 + j)
                                gp_gb = gp_gb \ (IniFileData.guardBandStep \ IniFileData.basicGuardBand)
                                .DG_TV_CHs(i).Rows(j).Cells(2).Value = gp_gb
                                rawGuardU = EepromData_Read(topPage + 4).data(16 + j)
                            Else
                                .DG_TV_CHs(i).Rows(j).Cells(2).Value = 0
                                rawGuardU = 0
                            End If

                            ' Frequency cells are filled only for enabled rows and receive the raw
                            ' guard value (0 when out of range), not the divided one; disabled
                            ' rows are blanked.
                            If Bit16Value(j) And check_bit16 Then
                                Set_Frequency_Val_and_Font(.DG_TV_CHs(i), j, D_INDEX_DOWN_VALUE, D_INDEX_DOWN, simukeIndex(i), IniFileData.guardBandStep, rawGuardL)
                                Set_Frequency_Val_and_Font(.DG_TV_CHs(i), j, D_INDEX_UP_VALUE, D_INDEX_UP, simukeIndex(i), IniFileData.guardBandStep, rawGuardU)
                            Else
                                .DG_TV_CHs(i).Rows(j).Cells(D_INDEX_DOWN_VALUE).Value = ""
                                .DG_TV_CHs(i).Rows(j).Cells(D_INDEX_UP_VALUE).Value = ""
                            End If

                            .DG_TV_CHs(i).Rows(j).Cells(0).ReadOnly = True
                            .DG_TV_CHs(i).Rows(j).Cells(1).ReadOnly = True
                            .DG_TV_CHs(i).Rows(j).Cells(2).ReadOnly = True
                        Next
                        ' Under Japan the JAB tab gets a wider row header (183) than the other
                        ' tabs (165).
                        Select Case IniFileData.location
                            Case E_LOCATION.JAPAN
                                If simukeIndex(i) = E_SIMUKE_INDEX.JAB Then
                                    .DG_TV_CHs(i).RowHeadersWidth = 183
                                Else
                                    .DG_TV_CHs(i).RowHeadersWidth = 165
                                End If
                            Case Else
                                .DG_TV_CHs(i).RowHeadersWidth = 165
                        End Select
                        Init_dgv_other_setting_Custom_Setting(.DG_TV_CHs(i))

                        '-----------------------------------
                        'GP Index(és’†g)
                        '-----------------------------------
                        .Cmb_GP_Indexs(i).Items.Clear()
                        ' The loop runs NUM_CUSTOM_GP + 1 times and labels the items C01, C02 and
                        ' so on.
                        For j = 0 To NUM_CUSTOM_GP
                            .Cmb_GP_Indexs(i).Items.Add("C" + (j + 1).ToString("D2"))
                        Next

                        .Cmb_GP_Indexs(i).Enabled = False
                        .Cmb_GP_Indexs(i).SelectedIndex = 0

                        '-----------------------------------
                        'Settings(Btn)
                        '-----------------------------------
                        .Btn_Settings(i).Enabled = False

                        '--------------------------------------
                        '   Band Setting
                        '--------------------------------------
                        Init_dgv_band_column(.DG_Bands(i))

                        ' The band grid always gets exactly one row, which is then filled from
                        ' EEPROM for this tab's destination.
                        .DG_Bands(i).Rows.Clear()
                        .DG_Bands(i).Rows.Add()

                        .DG_Bands(i).Rows(0).HeaderCell.Value = "Band"

                        Init_band_collection(simukeIndex(i), .DG_Bands(i))
                        Set_band_value_from_EEP(simukeIndex(i), EepromData_Read, topPage, .DG_Bands(i))
                        .DG_Bands(i).RowHeadersWidth = 80
                        Init_dgv_other_setting_Custom_Setting(.DG_Bands(i))

                        '--------------------------------------
                        '   All CG Channel Setting
                        '--------------------------------------
                        Init_dgv_gpch_column(.DG_CGs(i))
                        .Cmb_CH_Nums(i).Items.Clear()

                        For k = 0 To UBound(IniFileData.customCHList)
                            .Cmb_CH_Nums(i).Items.Add(IniFileData.customCHList(k))
                        Next

                        ' Byte 19 of page topPage+3 selects the channel-count entry, mapped to a
                        ' combo index by Get_Cmb_Custom_Channel_Index.
                        .Cmb_CH_Nums(i).SelectedIndex = Get_Cmb_Custom_Channel_Index(EepromData_Read(topPage + 3).data(19))
                        .Cmb_CH_Nums(i).Enabled = False

                        .DG_CGs(i).Rows.Clear()

                        ' &H17 is 23, so the grid gets 24 rows headed #01 to #24.
                        For j = 0 To &H17
                            .DG_CGs(i).Rows.Add()
                        Next
                        For j = 0 To &H17
                            .DG_CGs(i).Rows(j).HeaderCell.Value = "#" + (j + 1).ToString("D2")
                        Next
                        Control_custom_channel_visible(.Cmb_CH_Nums(i).SelectedIndex, .DG_CGs(i))

                        For j = 0 To NUM_CUSTOM_GP
                            ' The per-group enable bits run downward from byte 13 of page
                            ' topPage+3. For j = 10, byteNo is 1 and bitNo is 2, so bit 2 of byte
                            ' 12 is tested. Enabled groups take their band code from byte j of
                            ' page topPage+5, and all others use band index 0.
                            byteNo = j \ 8
                            bitNo = j Mod 8
                            If EepromData_Read(topPage + 3).data(13 - byteNo) And Bit8Value(bitNo) Then
                                bandIndex = GetBandIndexFromBandCode(EepromData_Read(topPage + 5).data(j), simukeIndex(i))
                            Else
                                bandIndex = 0
                            End If
                            Init_allCH_collection(.DG_CGs(i), simukeIndex(i), j, bandIndex)


                            ' Channel values are copied only when the group has a positive
                            ' frequency count, but the read-only state is applied to every group.
                            allCHFreqNum = Get_freqNum_from_EEP(j, simukeIndex(i), EepromData_Read, topPage)
                            If allCHFreqNum > 0 Then

                                Set_allCH_value_from_EEP(j, simukeIndex(i), bandIndex, EepromData_Read, topPage, .DG_CGs(i))
                            End If
                            ChangeReadOnlyForDGV_CG(j, EepromData_Read, topPage, .DG_CGs(i), True)
                        Next
                        .DG_CGs(i).RowHeadersWidth = 80
                        Init_dgv_other_setting_Custom_Setting(.DG_CGs(i))
                    Next

                    ' Clearing the event after all tabs are built means a later call does nothing
                    ' until the event is set to 3 again.
                    CustomSettingManyBandBlockEvent = 0

                End With

                Exit Sub
            Case Else

        End Select

        Exit Sub

err_:
    End Sub

    Public Function Btn_Close_CustomSettingManyBandBlock_Job() As Boolean
        On Error GoTo err_

        Form_CustomSettingManyBandBlock.Close()
        Return True
' Returns False if closing the form raises an error.
err_:
        Return False
    End Function

    ''' <summary>
    ''' selIndex is the tab index; it picks that tab's controls and, together with the model's
    ''' simuke index, the LD_Table column.
    ''' </summary>
    Public Function Btn_SaveAs_CustomSettingManyBandBlock_Job(ByVal selIndex As Integer) As Boolean

        On Error GoTo err_

        Dim srcData() As Byte = Nothing
        Dim simuke_index As E_SIMUKE_INDEX
        Dim loc_idx As Integer
        Dim local_idx As Integer

        simuke_index = tMyInfo.tModelProperty.simukeIndex
        ' loc_idx here holds location - 1, the same LD_Table row index as localIdx in the
        ' loader.
        loc_idx = IniFileData.location - 1

        Select Case IniFileData.location
            Case E_LOCATION.JAPAN
                ' For WL_WM_WH, tabs 0 to 2 map to columns 0 to 2; for WH_B_J1_2G they map to
                ' columns 2 to 4, so tab 1 there uses column 3. Any other tab or model exits and
                ' returns the default False.
                Select Case simuke_index
                    Case E_SIMUKE_INDEX.WL_WM_WH
                        Select Case selIndex
                            Case 0
                                local_idx = 0
                            Case 1
                                local_idx = 1
                            Case 2
                                local_idx = 2
                            Case Else
                                Exit Function
                        End Select
                    Case E_SIMUKE_INDEX.WH_B_J1_2G
                        Select Case selIndex
                            Case 0
                                local_idx = 2
                            Case 1
                                local_idx = 3
                            Case 2
                                local_idx = 4
                            Case Else
                                Exit Function
                        End Select
                    Case Else
                        Exit Function
                End Select

                With Form_CustomSettingManyBandBlock

                    ' The file name is preset only when CustomGPManyBandBlock_DispState is 3,
                    ' built from the LD_Table model name, an underscore and the trimmed custom
                    ' name.
                    If CustomGPManyBandBlock_DispState = 3 Then
                        .SaveFileDialog1.FileName = LD_Table(loc_idx, local_idx) + "_" + Trim(.Txt_Custom_Names(selIndex).Text)

                    End If

                    ' The folder named after the main form's title is created first, then set as
                    ' the dialog's start folder under the user's documents folder.
                    MakeDirectory(Form_Top.Text)
                    .SaveFileDialog1.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\" + Form_Top.Text


                    MakeSrcData(srcData, local_idx, .Cmb_CH_Nums(selIndex), .Txt_Custom_Names(selIndex), .Cmb_Custom_Types(selIndex), .DG_TV_CHs(selIndex), .DG_Bands(selIndex), .DG_CGs(selIndex))


                    ' The dialog is shown only for data that IsSrcFileCustomized accepts;
                    ' otherwise the ERR_NOT_SAVE_FILE2 message is shown and nothing is written.
                    ' Cancelling the dialog also writes nothing but still returns True.
                    If IsSrcFileCustomized(local_idx, srcData) = True Then
                        If .SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            WriteSrcFile(srcData, .SaveFileDialog1.FileName)
                        End If
                    Else
                        SubMsg(E_MSG_INDEX.ERR_NOT_SAVE_FILE2, "", "Save as")
                    End If
                End With

                Return True

            ' Locations other than Japan fall through to Exit Function, which returns False
            ' without saving.
            Case Else

        End Select

        Exit Function
err_:
        Return False

    End Function

    Public Sub DrawRectangle_CustomSettingManyBandBlock(ByVal tabIndex As Integer)

        Dim p As New Pen(Color.Black, 1)

        With Form_CustomSettingManyBandBlock.TabControl1
            Using g As Graphics = .TabPages(tabIndex).CreateGraphics
                ' The two outlines share the edge at y = 52, with a 41-pixel header box above a
                ' 566-pixel body box. The drawing goes straight onto the page through
                ' CreateGraphics, so it happens on each call and is not stored.
                g.DrawRectangle(p, 11, 11, 686, 41)
                g.DrawRectangle(p, 11, 52, 686, 566)
            End Using
        End With

        p.Dispose()

    End Sub


End Module
