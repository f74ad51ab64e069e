''' <summary>
''' Jobs of Form_CustomSetting, the editor of one custom setting, and the grid helpers it shares
''' with Form_CustomSettingManyBandBlock, Form_SettingCustomGroup, Form_Result and
''' Form_Preconfirm. Band and frequency cells hold list indexes (band index, index in the band's
''' tBandAllFreq) and show the names behind them.
''' </summary>
Module Mod_CustomSetting

    ''' <summary>
    ''' Arguments of Set_Frequency_Val_and_Font: the lower guard moves the start frequency (column
    ''' 3), the upper guard the end frequency (column 4).
    ''' </summary>
    Public Const D_INDEX_DOWN As Integer = 0
    Public Const D_INDEX_UP As Integer = 1
    Public Const D_INDEX_DOWN_VALUE As Integer = 3
    Public Const D_INDEX_UP_VALUE As Integer = 4

    ''' <summary>
    ''' CustomGP_DispState: how the editor was opened (new file, a slot's file, a unit's data).
    ''' </summary>
    Public Enum D_CUSTOM_DISP_TYPE As Integer
        D_TYPE_NO_SELECT = STS_DISP_CG_SETTING_INIT
        D_TYPE_CUSTOMGP_ADD_PRESETGP = STS_DISP_CG_SETTING_CREATE_NEW
        D_TYPE_CUSTOMGP_ONLY = STS_DISP_CG_SETTING_FILE_READ
        D_TYPE_EDIT_CUSTOMGP_ONLY = STS_DISP_CG_SETTING_MODEL_READ
    End Enum

    ''' <summary>
    ''' CustomSettingEvent is 1 to 3 while the editor loads and back to 0 (edits are tracked) after.
    ''' </summary>
    Public Enum D_CUSTOM_EVENT_TYPE As Integer
        D_ENABLE = EVT_CUSTOM_SETTING_NONE
    End Enum

    ''' <summary>
    ''' Locations with a TV band whose use flag cannot be changed (see Load_CustomSetting_Job).
    ''' </summary>
    Public Enum D_LOCATION_VALUE As Integer
        D_LOCATION_BASEBAND = DATA_LOCATION_US
        D_LOCATION_JC = DATA_LOCATION_EUROPE
    End Enum

    ''' <summary>
    ''' The file image of the setting as loaded or last saved; IsChangeCustomSetting compares with it.
    ''' </summary>
    Private savedSrcData() As Byte

    ''' <summary>
    ''' Fills the editor for CustomSettingEvent 1 (new file of the chosen model), 2 (the file of
    ''' slot tModelSetting.selectedIndex) or 3 (the data read from a unit, read-only). Every control
    ''' is set again, because the form instance is reused. A runtime error returns False and leaves
    ''' CustomSettingEvent as it was.
    ''' </summary>
    Public Function Load_CustomSetting_Job() As Boolean
        On Error GoTo err_

        Dim model As Integer = tMyInfo.tModelSetting.selectedIndex
        Dim isReadOnly As Boolean = (CustomSettingEvent = EVT_CUSTOM_SETTING_MODEL_READ)
        Dim tvUbound As Integer = UBound(tMyInfo.tDest(model).tTVChannel)
        Dim loc As Integer = IniFileData.location
        Dim j As Integer

        ReDim tMyInfo.tUiInfo.backUseCheckBox(tvUbound)
        ReDim tMyInfo.tUiInfo.backGuardBandL(tvUbound)
        ReDim tMyInfo.tUiInfo.backGuardBandU(tvUbound)
        ReDim tMyInfo.tUiInfo.backBandIndex(CUSTOM_GP_NUM - 1)
        tMyInfo.tCustomSetting.Initialize()
        For j = 0 To CUSTOM_GP_NUM - 1
            tMyInfo.tCustomSetting.tCG(j).Initialize()
        Next

        With Form_CustomSetting
            InitSaveFileDialog(.SaveFileDialog1)
            .Text = "Create new file"
            .Txt_Model.Text = LD_Table(loc - 1, model)
            .Txt_Custom_Name.Text = ""
            .Txt_Custom_Name.ReadOnly = isReadOnly
            .Cmb_Custom_Type.SelectedIndex = 0
            .Cmb_Custom_Type.Enabled = Not isReadOnly
            .Btn_Setting.Enabled = Not isReadOnly
            .Cmb_CH_Num.Enabled = Not isReadOnly

            '-----------------------------------
            '   TV bands (defaults: used, no guard)
            '-----------------------------------
            Init_guardband_collection(1, .DG_TV_CH)
            Init_guardband_collection(2, .DG_TV_CH)
            Init_dgv_other_setting_Custom_Setting(.DG_TV_CH)
            .DG_TV_CH.Rows.Clear()
            For j = 0 To tvUbound
                .DG_TV_CH.Rows.Add()
                .DG_TV_CH.Rows(j).HeaderCell.Value = GetStrTV_CH_Header(tMyInfo.tDest(model).tTVChannel(j))
                .DG_TV_CH.Rows(j).ReadOnly = isReadOnly
                ' The bands that IsSrcFileCustomized skips (location 2 model 1 band 7, location 3
                ' model 3 bands 3 and 4) cannot be used; their Use cell stays unchecked.
                If (loc = D_LOCATION_VALUE.D_LOCATION_BASEBAND And model = 1 And j = 7) Or _
                   (loc = D_LOCATION_VALUE.D_LOCATION_JC And model = 3 And (j = 3 Or j = 4)) Then
                    .DG_TV_CH.Rows(j).Cells(0).ReadOnly = True
                    setTVBand(j, False, 0, 0)
                Else
                    setTVBand(j, DEF_TV_BAND_USE, DEF_TV_BAND_GUARD_BAND_L, DEF_TV_BAND_GUARD_BAND_U)
                End If
            Next
            ' Only location 1 with the JAB model gets the wider 183 header, as in the many-band form.
            If loc = E_LOCATION.JAPAN And model = E_SIMUKE_INDEX.JAB Then
                .DG_TV_CH.RowHeadersWidth = 183
            Else
                .DG_TV_CH.RowHeadersWidth = 165
            End If

            '-----------------------------------
            '   Custom groups C01 to C12 (defaults: band 0, no frequency, DEF_CUSTOM_CH_NUM channels)
            '-----------------------------------
            Init_dgv_band_column(.DG_Band)
            Init_dgv_other_setting_Custom_Setting(.DG_Band)
            .DG_Band.Rows.Add()
            .DG_Band.Rows(0).HeaderCell.Value = "Band"
            .DG_Band.Rows(0).ReadOnly = isReadOnly
            .DG_Band.RowHeadersWidth = 80
            Init_band_collection(model, .DG_Band)

            Init_dgv_gpch_column(.DG_CG)
            Init_dgv_other_setting_Custom_Setting(.DG_CG)
            For j = 0 To MAX_CUSTOM_CH_NUM - 1
                .DG_CG.Rows.Add()
                .DG_CG.Rows(j).HeaderCell.Value = "#" + (j + 1).ToString("D2")
            Next
            .DG_CG.RowHeadersWidth = 80
            For j = 0 To CUSTOM_GP_NUM - 1
                Init_allCH_collection(.DG_CG, model, j, 0)
            Next

            .Cmb_CH_Num.Items.Clear()
            .Cmb_CH_Num.Items.AddRange(IniFileData.customCHList)
            .Cmb_CH_Num.SelectedIndex = Get_Cmb_Custom_Channel_Index(DEF_CUSTOM_CH_NUM)

            Select Case CustomSettingEvent
                Case EVT_CUSTOM_SETTING_FILE_READ
                    setDispFromFile(model)
                Case EVT_CUSTOM_SETTING_MODEL_READ
                    setDispFromEEP(model)
            End Select

            ' The combo handlers compare the edited value with these copies.
            For j = 0 To CUSTOM_GP_NUM - 1
                tMyInfo.tUiInfo.backBandIndex(j) = .DG_Band.Rows(0).Cells(j).Value
                If Not isReadOnly Then
                    Init_allCH_value(j, tMyInfo.tCustomSetting.tCG(j).freqNum)
                End If
            Next
            Control_custom_channel_visible(.Cmb_CH_Num.SelectedIndex, .DG_CG)

            ' Set after the grids exist: its SelectedIndexChanged scrolls both group grids.
            .Cmb_GP_Index.Items.Clear()
            For j = 0 To CUSTOM_GP_NUM - 1
                .Cmb_GP_Index.Items.Add("C" + (j + 1).ToString("D2"))
            Next
            .Cmb_GP_Index.SelectedIndex = 0
            .Cmb_GP_Index.Enabled = Not isReadOnly
        End With

        CustomSettingEvent = D_CUSTOM_EVENT_TYPE.D_ENABLE
        savedSrcData = makeSrcDataOfForm()

        Return True
err_:
        Return False
    End Function

    ''' <summary>
    ''' Event 2: name, type, TV bands, channel count and groups from tDest(slot).tUpdate, which
    ''' Btn_Read_Top_Job filled from the slot's file. Frequencies the band's list lacks are dropped.
    ''' </summary>
    Private Sub setDispFromFile(ByVal model As Integer)
        Dim j As Integer
        Dim k As Integer
        Dim i As Integer
        Dim band As Integer

        With tMyInfo.tDest(model).tUpdate
            Form_CustomSetting.Text = "Property " + LD_Table(IniFileData.location - 1, model)
            Form_CustomSetting.Txt_Custom_Name.Text = Trim(.customName)
            Form_CustomSetting.Cmb_Custom_Type.SelectedIndex = .customType
            For j = 0 To .tvBandNum - 1
                setTVBand(j, .tCS_TVBand(j).useFlag = 1, .tCS_TVBand(j).guardBand_L, .tCS_TVBand(j).guardBand_H)
            Next
            Form_CustomSetting.Cmb_CH_Num.SelectedIndex = Get_Cmb_Custom_Channel_Index(.maxCustomCHNum)

            For j = 0 To .maxCustomGPNum - 1
                band = GetBandIndexFromBandCode(.tCS_GPCH(j).bandCode, model)
                Form_CustomSetting.DG_Band.Rows(0).Cells(j).Value = band
                Init_allCH_collection(Form_CustomSetting.DG_CG, model, j, band)

                With tMyInfo.tCustomSetting.tCG(j)
                    .bandIndex = band
                    For k = 0 To tMyInfo.tDest(model).tUpdate.maxCustomCHNum - 1
                        ' Empty slots (&HFFFF) are not in the list.
                        i = Array.IndexOf(tMyInfo.tDest(model).tBandAllFreq(band).intFreq, tMyInfo.tDest(model).tUpdate.tCS_GPCH(j).usFreq(k))
                        If i >= 0 Then
                            Form_CustomSetting.DG_CG.Rows(.freqNum).Cells(j).Value = i
                            .strFreq(.freqNum) = tMyInfo.tDest(model).tBandAllFreq(band).strFreq(i)
                            .intFreq(.freqNum) = tMyInfo.tDest(model).tBandAllFreq(band).intFreq(i)
                            .dgvFreqIndex(.freqNum) = i
                            .freqNum = .freqNum + 1
                        End If
                    Next
                End With
            Next
        End With
    End Sub

    ''' <summary>
    ''' Event 3: the unit's data in EepromData_Read, whose custom block starts at page 0 (the
    ''' many-band form reads each of its blocks the same way).
    ''' </summary>
    Private Sub setDispFromEEP(ByVal model As Integer)
        Dim eep() As T_EEPROM_DATA = EepromData_Read
        Dim j As Integer
        Dim name As String = ""
        Dim useBits As Integer

        With Form_CustomSetting
            .Text = "Property " + Form_Top.TreeView1.Nodes(tMyInfo.tModelProperty.parentIndex).Nodes(tMyInfo.tModelProperty.childIndex).Text

            ' Page 3: bytes 0-7 name (128 and above read as a space), 9 type, 16-17 TV use bits,
            ' 19 channels per group. Page 4: lower guards from byte 0, upper from byte 16, raw
            ' values above 40 read as 0.
            For j = 0 To CUSTOM_NAME_SIZE - 1
                If eep(3).data(j) < 128 Then
                    name = name + Chr(eep(3).data(j))
                Else
                    name = name + " "
                End If
            Next
            .Txt_Custom_Name.Text = Trim(name)
            .Cmb_Custom_Type.SelectedIndex = eep(3).data(9)

            useBits = eep(3).data(17) * &H100 + eep(3).data(16)
            For j = 0 To .DG_TV_CH.RowCount - 1
                setTVBand(j, (useBits And Bit16Value(j)) <> 0, If(eep(4).data(j) <= 40, eep(4).data(j), 0), If(eep(4).data(16 + j) <= 40, eep(4).data(16 + j), 0))
            Next

            Set_band_value_from_EEP(model, eep, 0, .DG_Band)
            .Cmb_CH_Num.SelectedIndex = Get_Cmb_Custom_Channel_Index(eep(3).data(19))

            For j = 0 To CUSTOM_GP_NUM - 1
                Init_allCH_collection(.DG_CG, model, j, .DG_Band.Rows(0).Cells(j).Value)
                If Get_freqNum_from_EEP(j, model, eep, 0) > 0 Then
                    Set_allCH_value_from_EEP(j, model, .DG_Band.Rows(0).Cells(j).Value, eep, 0, .DG_CG)
                End If
                ChangeReadOnlyForDGV_CG(j, eep, 0, .DG_CG, True)
            Next
        End With
    End Sub

    ''' <summary>
    ''' One TV band row: Use, guards shown in steps (raw \ (guardBandStep \ basicGuardBand)), and the
    ''' start and end frequencies of a used band.
    ''' </summary>
    Private Sub setTVBand(ByVal row As Integer, ByVal use As Boolean, ByVal rawL As Integer, ByVal rawU As Integer)
        Dim ratio As Integer = IniFileData.guardBandStep \ IniFileData.basicGuardBand
        Dim model As Integer = tMyInfo.tModelSetting.selectedIndex

        With Form_CustomSetting.DG_TV_CH
            .Rows(row).Cells(1).Value = rawL \ ratio
            .Rows(row).Cells(2).Value = rawU \ ratio
            .Rows(row).Cells(0).Value = use
            tMyInfo.tUiInfo.backGuardBandL(row) = rawL \ ratio
            tMyInfo.tUiInfo.backGuardBandU(row) = rawU \ ratio
            If use Then
                Set_Frequency_Val_and_Font(Form_CustomSetting.DG_TV_CH, row, D_INDEX_DOWN_VALUE, D_INDEX_DOWN, model, IniFileData.guardBandStep, rawL)
                Set_Frequency_Val_and_Font(Form_CustomSetting.DG_TV_CH, row, D_INDEX_UP_VALUE, D_INDEX_UP, model, IniFileData.guardBandStep, rawU)
            Else
                .Rows(row).Cells(D_INDEX_DOWN_VALUE).Value = ""
                .Rows(row).Cells(D_INDEX_UP_VALUE).Value = ""
            End If
        End With
    End Sub

    ''' <summary>
    ''' Opens the group editor for the group chosen in "Custom group".
    ''' </summary>
    Public Function Btn_Setting_CustomSetting_Job() As Boolean
        On Error GoTo err_

        tMyInfo.tCustomSetting.CG_selectedIndex = Form_CustomSetting.Cmb_GP_Index.SelectedIndex
        Form_SettingCustomGroup.ShowDialog()

        Return True
err_:
        Return False
    End Function

    ''' <summary>
    ''' Saves the setting as a .src file under Documents\(main window title) once it passes the
    ''' checks, then, if the user agrees, registers the file in the model's slot on the main window
    ''' as Btn_Read_Top_Job does.
    ''' </summary>
    Public Function Btn_SaveAs_CustomSetting_Job() As Boolean
        On Error GoTo err_

        Dim srcData() As Byte = makeSrcDataOfForm()
        Dim model As Integer = tMyInfo.tModelSetting.selectedIndex
        Dim tRet As T_RESULT_CUSTOM_INFO
        Dim filePath As String

        With Form_CustomSetting
            If IsSrcFileCustomized(model, srcData) = False Then
                SubMsg(E_MSG_INDEX.ERR_NOT_SAVE_FILE2, "", "Save as")
            ElseIf CheckSrcFileAbleToWrite(srcData, model) = False Then
                SubMsg(E_MSG_INDEX.ERR_NOT_SAVE_FILE1, "", "Save as")
            ElseIf IsOKMaxCustomGroups(model, srcData, tRet) = False Then
                SubMsg(E_MSG_INDEX.ERR_NOT_SAVE_FILE3, tRet, "Save as")
            Else
                MakeDirectory(Form_Top.Text)
                .SaveFileDialog1.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\" + Form_Top.Text
                .SaveFileDialog1.FileName = LD_Table(IniFileData.location - 1, model) + "_" + Trim(.Txt_Custom_Name.Text)
                If .SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                    filePath = .SaveFileDialog1.FileName
                    If WriteSrcFile(srcData, filePath) = True Then
                        savedSrcData = srcData
                        If SubMsg(E_MSG_INDEX.CG_UPDATE, "", "Save as") = MsgBoxResult.Ok Then
                            Add_Remove_Asterisk(IniFileData.location - 1, model, srcData)
                            MakeUpdateDataFromByteArray(model, srcData)
                            Update_Disp_Top(model, filePath)
                            Update_TreeViewFont_For_ReadAndSave(Form_Top.TreeView1, model)
                            Update_Enabled_BtnWrite_and_BtnErase()
                            Update_Enabled_Write_and_Erase_Info()
                        End If
                    End If
                End If
            End If
        End With

        Return True
err_:
        Return False
    End Function

    ''' <summary>
    ''' The form's FormClosing asks whether to save a changed setting.
    ''' </summary>
    Public Function Btn_Close_CustomSetting_Job() As Boolean
        On Error GoTo err_

        Form_CustomSetting.Close()
        Return True
err_:
        Return False
    End Function

    ''' <summary>
    ''' A band chosen in DG_Band (tUiInfo.dgv_band_selectedBandIndex) for group column. A group that
    ''' has frequencies asks first, as the group editor does; Cancel returns False and the combo goes
    ''' back. Otherwise the group's frequencies are cleared and its list becomes the new band's.
    ''' </summary>
    Public Function DG_Band_CellEndEdit_Job(ByVal column As Integer) As Boolean
        On Error GoTo err_

        Dim band As Integer = tMyInfo.tUiInfo.dgv_band_selectedBandIndex

        If tMyInfo.tCustomSetting.tCG(column).freqNum > 0 Then
            If SubMsg(E_MSG_INDEX.CG_CHANGE_BAND, "", Form_CustomSetting.Text) <> MsgBoxResult.Ok Then
                Return False
            End If
        End If

        tMyInfo.tCustomSetting.tCG(column).Initialize()
        tMyInfo.tCustomSetting.tCG(column).freqNum = 0
        tMyInfo.tCustomSetting.tCG(column).bandIndex = band
        Init_allCH_value(column, 0)
        Init_allCH_collection(Form_CustomSetting.DG_CG, tMyInfo.tModelSetting.selectedIndex, column, band)

        Return True
err_:
        Return False
    End Function

    ''' <summary>
    ''' A guard band chosen for row (column 1 lower, 2 upper; the new step is
    ''' tUiInfo.dgv_guardBand_selectedGuardBandIndex). A used band shows its new start or end
    ''' frequency at once.
    ''' </summary>
    Public Function DG_TV_CH_CellEndEdit_Job(ByVal column As Integer, ByVal row As Integer) As Boolean
        On Error GoTo err_

        If tMyInfo.tUiInfo.backUseCheckBox(row) = True Then
            ' Column 1 sets D_INDEX_DOWN_VALUE (3) with D_INDEX_DOWN, column 2 D_INDEX_UP_VALUE (4) with D_INDEX_UP.
            Set_Frequency_Val_and_Font(Form_CustomSetting.DG_TV_CH, row, column + 2, column - 1, tMyInfo.tModelSetting.selectedIndex, IniFileData.guardBandStep, _
                                       tMyInfo.tUiInfo.dgv_guardBand_selectedGuardBandIndex * (IniFileData.guardBandStep \ IniFileData.basicGuardBand))
        End If

        Return True
err_:
        Return False
    End Function

    ''' <summary>
    ''' True when the setting in the form differs from the one loaded or last saved.
    ''' </summary>
    Public Function IsChangeCustomSetting() As Boolean
        On Error GoTo err_

        Return Not makeSrcDataOfForm().SequenceEqual(savedSrcData)
err_:
        Return False
    End Function

    ''' <summary>
    ''' The file image of the setting in Form_CustomSetting.
    ''' </summary>
    Private Function makeSrcDataOfForm() As Byte()
        Dim srcData() As Byte = Nothing

        With Form_CustomSetting
            MakeSrcData(srcData, tMyInfo.tModelSetting.selectedIndex, .Cmb_CH_Num, .Txt_Custom_Name, .Cmb_Custom_Type, .DG_TV_CH, .DG_Band, .DG_CG)
        End With

        Return srcData
    End Function

    ''' <summary>
    ''' A new count of channels per group shows that many rows of DG_CG. Hidden rows keep their
    ''' values; MakeSrcData reads only the shown ones.
    ''' </summary>
    Public Sub Job_Cmb_CH_Num_SelectedIndexChanged(ByVal selIndex As Integer)
        On Error GoTo err_

        Control_custom_channel_visible(selIndex, Form_CustomSetting.DG_CG)
err_:
    End Sub

    ''' <summary>
    ''' The name is stored one byte per character, so only printable ASCII and Backspace are taken.
    ''' </summary>
    Public Function Txt_Custom_Name_KeyPress_Job(ByVal e As KeyPressEventArgs) As KeyPressEventArgs
        If (e.KeyChar < " "c Or e.KeyChar > "~"c) And e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
        Return e
    End Function

    Public Sub DrawRectangle_CustomSetting()

        Dim p As New Pen(Color.Black, 1)

        ' Drawn through CreateGraphics, so lost on the next repaint; the form's Paint calls this.
        With Form_CustomSetting
            .CreateGraphics.DrawRectangle(p, 11, 11, 686, 41)
            .CreateGraphics.DrawRectangle(p, 11, 52, 686, 566)
        End With

        p.Dispose()

    End Sub

    ''' <summary>
    ''' Writes into Cells(col) of row the start (upDown D_INDEX_DOWN) or end (D_INDEX_UP) frequency of
    ''' the model's TV band moved inward by guardRaw units of 1/40 MHz, in MHz; a moved value is bold.
    ''' </summary>
    Public Sub Set_Frequency_Val_and_Font(ByVal dgv As DataGridView, ByVal row As Integer, ByVal col As Integer, ByVal upDown As Integer, ByVal modelIndex As Integer, ByVal guardBandStep As Integer, ByVal guardRaw As Integer)
        Dim freq As Integer

        If upDown = D_INDEX_DOWN Then
            freq = tMyInfo.tDest(modelIndex).tTVChannel(row).startFreq * 40 + guardRaw
        Else
            freq = tMyInfo.tDest(modelIndex).tTVChannel(row).endFreq * 40 - guardRaw
        End If

        dgv.Rows(row).Cells(col).Value = (freq / 40).ToString("0.000")
        If guardRaw = 0 Then
            dgv.Rows(row).Cells(col).Style.Font = New Font(dgv.Font, FontStyle.Regular)
        Else
            dgv.Rows(row).Cells(col).Style.Font = New Font(dgv.Font, FontStyle.Bold)
        End If
    End Sub

    Public Function GetStrTV_CH_Header(ByVal tv As T_TV_CH) As String
        Return tv.name + " (" + tv.startFreq.ToString() + "-" + tv.endFreq.ToString() + "MHz)"
    End Function

    ''' <summary>
    ''' Guard band column col (1 lower, 2 upper) lists the steps 0 to GuardBandStepNum; the item
    ''' index is the value.
    ''' </summary>
    Public Sub Init_guardband_collection(ByVal col As Integer, ByVal dgv As DataGridView)
        Dim column As DataGridViewComboBoxColumn = dgv.Columns(col)
        Dim i As Integer

        column.Items.Clear()
        For i = 0 To IniFileData.guardBandStepNum
            column.Items.Add(i)
        Next
    End Sub

    ''' <summary>
    ''' Replaces the columns with the 12 group columns "C01" to "C12"; the form handlers find a
    ''' group by this header text.
    ''' </summary>
    Public Sub Init_dgv_band_column(ByVal dgv As DataGridView)
        Dim j As Integer
        Dim column As DataGridViewComboBoxColumn

        dgv.Columns.Clear()
        For j = 0 To CUSTOM_GP_NUM - 1
            column = New DataGridViewComboBoxColumn()
            column.HeaderText = "C" + (j + 1).ToString("D2")
            column.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            column.DisplayStyleForCurrentCellOnly = True
            column.Resizable = DataGridViewTriState.False
            column.Width = 90
            dgv.Columns.Add(column)
        Next
    End Sub

    Public Sub Init_dgv_gpch_column(ByVal dgv As DataGridView)
        Init_dgv_band_column(dgv)
    End Sub

    ''' <summary>
    ''' Every group column lists the model's bands (value: band index); row 0 is set to band 0.
    ''' </summary>
    Public Sub Init_band_collection(ByVal modelIndex As Integer, ByVal dgv As DataGridView)
        Dim list As New List(Of KeyValuePair(Of Integer, String))
        Dim b As Integer

        For b = 0 To UBound(tMyInfo.tDest(modelIndex).tBand_Group_Ch)
            list.Add(New KeyValuePair(Of Integer, String)(b, tMyInfo.tDest(modelIndex).tBand_Group_Ch(b).name))
        Next
        For b = 0 To dgv.ColumnCount - 1
            setListOfColumn(dgv.Columns(b), list)
            dgv.Rows(0).Cells(b).Value = 0
        Next
    End Sub

    ''' <summary>
    ''' Group column cgIndex lists every frequency of the band (value: index in tBandAllFreq).
    ''' </summary>
    Public Sub Init_allCH_collection(ByVal dgv As DataGridView, ByVal modelIndex As Integer, ByVal cgIndex As Integer, ByVal bandIndex As Integer)
        Dim list As New List(Of KeyValuePair(Of Integer, String))
        Dim i As Integer

        With tMyInfo.tDest(modelIndex).tBandAllFreq(bandIndex)
            For i = 0 To UBound(.strFreq)
                list.Add(New KeyValuePair(Of Integer, String)(i, .strFreq(i)))
            Next
        End With
        setListOfColumn(dgv.Columns(cgIndex), list)
    End Sub

    Private Sub setListOfColumn(ByVal column As DataGridViewComboBoxColumn, ByVal list As List(Of KeyValuePair(Of Integer, String)))
        column.ValueMember = "Key"
        column.DisplayMember = "Value"
        column.DataSource = list
    End Sub

    ''' <summary>
    ''' Group cgIndex of Form_CustomSetting.DG_CG holds freqNum frequencies from the top: the rows
    ''' below are emptied, and only the first empty row can be edited next.
    ''' </summary>
    Public Sub Init_allCH_value(ByVal cgIndex As Integer, ByVal freqNum As Integer)
        Dim r As Integer

        With Form_CustomSetting.DG_CG
            For r = 0 To MAX_CUSTOM_CH_NUM - 1
                If r >= freqNum Then
                    .Rows(r).Cells(cgIndex).Value = Nothing
                End If
                .Rows(r).Cells(cgIndex).ReadOnly = (r > freqNum)
            Next
        End With
        ' Emptying the cells above marks the column as edited; that is not a user edit.
        tMyInfo.tUiInfo.backAllCustomChannel_ValueChange(cgIndex) = False
    End Sub

    ''' <summary>
    ''' Shows the first customCHList(selIndex) of the 24 channel rows.
    ''' </summary>
    Public Sub Control_custom_channel_visible(ByVal selIndex As Integer, ByVal dgv As DataGridView)
        Dim n As Integer = CInt(IniFileData.customCHList(selIndex))
        Dim r As Integer

        For r = 0 To MAX_CUSTOM_CH_NUM - 1
            dgv.Rows(r).Visible = (r < n)
        Next
    End Sub

    ''' <summary>
    ''' Index of chNum in the INI's CustomCHList; 0 when the list lacks it.
    ''' </summary>
    Public Function Get_Cmb_Custom_Channel_Index(ByVal chNum As Integer) As Integer
        Dim k As Integer

        For k = 0 To UBound(IniFileData.customCHList)
            If CInt(IniFileData.customCHList(k)) = chNum Then
                Return k
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Row 0 of dgv: the band of each group whose bit is set in page topPage+3 (groups 0-7 in byte
    ''' 13, 8-11 in byte 12), from its band code in page topPage+5; band 0 otherwise.
    ''' </summary>
    Public Sub Set_band_value_from_EEP(ByVal modelIndex As Integer, ByVal eep() As T_EEPROM_DATA, ByVal topPage As Integer, ByVal dgv As DataGridView)
        Dim j As Integer

        For j = 0 To CUSTOM_GP_NUM - 1
            If eep(topPage + 3).data(13 - j \ 8) And Bit8Value(j Mod 8) Then
                dgv.Rows(0).Cells(j).Value = GetBandIndexFromBandCode(eep(topPage + 5).data(j), modelIndex)
            Else
                dgv.Rows(0).Cells(j).Value = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Number of frequencies of group cgIndex (byte 8 of its first page); 0 when the group has no
    ''' page.
    ''' </summary>
    Public Function Get_freqNum_from_EEP(ByVal cgIndex As Integer, ByVal modelIndex As Integer, ByVal eep() As T_EEPROM_DATA, ByVal topPage As Integer) As Integer
        Dim page As Integer = getGroupTopPage(cgIndex, eep, topPage)

        If page = E_TF_FLAG._INVALID Then
            Return 0
        End If
        Return eep(page).data(8)
    End Function

    ''' <summary>
    ''' First page of group cgIndex: its address is the little-endian word cgIndex of pages
    ''' topPage+6 and +7 (&HFFFF, no page, for a group that is not written).
    ''' </summary>
    Private Function getGroupTopPage(ByVal cgIndex As Integer, ByVal eep() As T_EEPROM_DATA, ByVal topPage As Integer) As Integer
        Dim page As Integer = topPage + 6 + cgIndex \ 16
        Dim b As Integer = 2 * (cgIndex Mod 16)

        Return GetEepRomTopPage(eep(page).data(b) + eep(page).data(b + 1) * &H100, eep)
    End Function

    ''' <summary>
    ''' Rows 0 onward of column cgIndex: the index in the band's tBandAllFreq of each frequency of the
    ''' group. A frequency is stored from byte 12 of the group as a little-endian offset from the top
    ''' frequency of the band block that holds the group (the nearest band address at or below it in
    ''' page topPage).
    ''' </summary>
    Public Sub Set_allCH_value_from_EEP(ByVal cgIndex As Integer, ByVal modelIndex As Integer, ByVal bandIndex As Integer, ByVal eep() As T_EEPROM_DATA, ByVal topPage As Integer, ByVal dgv As DataGridView)
        Dim page As Integer = getGroupTopPage(cgIndex, eep, topPage)
        Dim bandAdr As Integer = 0
        Dim adr As Integer
        Dim topFreq As Integer
        Dim b As Integer
        Dim k As Integer
        Dim p As Integer

        For b = 0 To eep(topPage).data(0) - 1
            adr = eep(topPage).data(1 + 2 * b) + eep(topPage).data(2 + 2 * b) * &H100
            If adr <= eep(page).PageStartAddress And adr > bandAdr Then
                bandAdr = adr
            End If
        Next
        b = GetEepRomTopPage(bandAdr, eep)
        topFreq = eep(b).data(12) * &H100 + eep(b).data(11)

        For k = 0 To eep(page).data(8) - 1
            p = 12 + 2 * k
            dgv.Rows(k).Cells(cgIndex).Value = Array.IndexOf(tMyInfo.tDest(modelIndex).tBandAllFreq(bandIndex).intFreq, _
                                                             CUShort(topFreq + eep(page + p \ 32).data(p Mod 32) + eep(page + p \ 32).data(p Mod 32 + 1) * &H100))
        Next
    End Sub

    ''' <summary>
    ''' Rows of column cgIndex are read-only when isReadOnly, or when below the first empty row of
    ''' the group.
    ''' </summary>
    Public Sub ChangeReadOnlyForDGV_CG(ByVal cgIndex As Integer, ByVal eep() As T_EEPROM_DATA, ByVal topPage As Integer, ByVal dgv As DataGridView, ByVal isReadOnly As Boolean)
        Dim n As Integer = Get_freqNum_from_EEP(cgIndex, 0, eep, topPage)
        Dim r As Integer

        For r = 0 To MAX_CUSTOM_CH_NUM - 1
            dgv.Rows(r).Cells(cgIndex).ReadOnly = isReadOnly Or r > n
        Next
    End Sub

    ''' <summary>
    ''' Grid attributes for the lists the program fills: no rows added, deleted or sorted by the
    ''' user (rows are read by index). Called after the columns exist.
    ''' </summary>
    Public Sub Init_dgv_other_setting(ByVal dgv As DataGridView)
        Dim column As DataGridViewColumn

        dgv.AllowUserToAddRows = False
        dgv.AllowUserToDeleteRows = False
        For Each column In dgv.Columns
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
    End Sub

    Public Sub Init_dgv_other_setting_Custom_Setting(ByVal dgv As DataGridView)
        Init_dgv_other_setting(dgv)
    End Sub

    ''' <summary>
    ''' Index of bandCode in the model's row of the location's band code table; 0 when the row lacks
    ''' it (callers index with the result before they check the group is used).
    ''' </summary>
    Public Function GetBandIndexFromBandCode(ByVal bandCode As Byte, ByVal modelIndex As Byte) As Integer
        Dim k As Integer

        For k = 0 To UBound(Loc1_DBCode_Table, 2)
            ' &HFF fills the unused places of the table and is no band.
            If bandCode <> &HFF And GetBandCodeFromBandIndex(modelIndex, k) = bandCode Then
                Return k
            End If
        Next
        Return 0
    End Function

    Public Function GetBandCodeFromBandIndex(ByVal modelIndex As Byte, ByVal bandIndex As Byte) As Byte
        Return getBandCode(IniFileData.location, modelIndex, bandIndex)
    End Function

    ''' <summary>
    ''' The J34B layout keeps its custom groups in bands 2 to 4 of the JAB row, counted from 0 here.
    ''' </summary>
    Public Function GetBandCodeFromBandIndexForDWR_S02D_J34B(ByVal modelIndex As Byte, ByVal bandIndex As Byte) As Byte
        Return GetBandCodeFromBandIndex(modelIndex, bandIndex + 2)
    End Function

End Module
