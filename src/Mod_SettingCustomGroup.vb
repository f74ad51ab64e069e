''' <summary>
''' Drives a dialog for editing one custom group. It fills a preset grid with the channels of the
''' chosen model, band and group, lets the user copy preset frequencies into a custom grid of fixed
''' length, and on OK writes that list into tMyInfo.tCustomSetting and the Form_CustomSetting grids.
''' Load_SettingCustomGroup_Job builds the dialog and copies the selected group index into
''' tMyInfo.tSettingCustomGroup, which the OK handler later reads. The custom row count always comes
''' from Form_CustomSetting.Cmb_CH_Num. The add, remove and button-state logic uses
''' getDGVCustomNullIndex and keeps filled rows packed at the top. Radio_CheckedChanged_Job and
''' Cmb_GP_selectedIndex_Changed_Job rebuild the preset grid, and a band change also empties the
''' custom list.
''' </summary>
Module Mod_SettingCustomGroup

    ''' <summary>
    ''' The unit is appended to every frequency shown in the grids and is stripped off again in the
    ''' OK handler before the number is parsed, so both places must use this same text.
    ''' </summary>
    Public Const STR_MHZ As String = "MHz"

    ''' <summary>
    ''' Marks the dialog OFF while its controls are filled and ON only once the form is visible. If
    ''' any step raises an error, the function returns False and the state stays OFF.
    ''' </summary>
    Public Function Load_SettingCustomGroup_Job() As Boolean
        On Error GoTo ErrMsg

        SettingCustomGP_DispState = E_DISP_STS.E_DISP_STS_OFF

        init_Disp_SettingCustomGroup()

        ' Visibility is set only after every grid and radio button is filled, so the form never
        ' shows half-built lists.
        Form_SettingCustomGroup.Visible = True

        SettingCustomGP_DispState = E_DISP_STS.E_DISP_STS_ON

        Return True
ErrMsg:
        Return False
    End Function

    ''' <summary>
    ''' Copies preset rows, starting from the first preset channel and not the selected one, into
    ''' the custom grid from its first empty row onward. It stops when either the free custom rows
    ''' or the preset rows run out.
    ''' </summary>
    Public Function Btn_AddAll_SettingCustomGroup_Job() As Boolean
        On Error GoTo ErrMsg

        Dim nIndex As Integer
        Dim bIndex As Integer
        Dim chNum As Integer
        Dim gpIndex As Integer
        Dim dgvRowIndex As Integer
        Dim nullDgvIndex As Integer
        Dim addNum As Integer
        Dim addNumRest As Integer
        Dim max As Integer
        Dim strFreq As String

        nIndex = tMyInfo.tModelSetting.selectedIndex
        chNum = Form_CustomSetting.Cmb_CH_Num.SelectedItem

        With Form_SettingCustomGroup
            bIndex = getBandIndexFromRadio()
            gpIndex = .Cmb_GP.SelectedIndex

            ' With no empty row, the last custom row becomes the target, so at most that one row
            ' is overwritten; changeButtonEnabled disables this button in that state.
            nullDgvIndex = getDGVCustomNullIndex()
            If nullDgvIndex = -1 Then
                nullDgvIndex = chNum - 1
            End If
            ' Free slots run from the first empty row to the end, so this equals chNum -
            ' nullDgvIndex. For example, chNum = 8 and an empty row at 3 give 5 slots.
            addNumRest = chNum - 1 - nullDgvIndex + 1
            ' Taking the smaller count keeps both grids in range. With 5 free slots and 12 preset
            ' rows, addNum is 5, and preset channels 0 to 4 land in custom rows 3 to 7.
            max = .DGV_Preset.RowCount
            If addNumRest < max Then
                addNum = addNumRest
            Else
                addNum = max
            End If

            For dgvRowIndex = 0 To addNum - 1
                ' The group comes from the combo box index, so preset grid rows must match tCh of
                ' that group one to one, as the preset-building loops make them.
                strFreq = tMyInfo.tDest(nIndex).tBand_Group_Ch(bIndex).tGp(gpIndex).tCh(dgvRowIndex).strFreq
                strFreq = strFreq & " " & STR_MHZ
                .DGV_Custom.Rows.Item(nullDgvIndex + dgvRowIndex).Cells(0).Value = strFreq
            Next

            ' Moves the selection to the last row copied in each grid. If the preset grid is
            ' empty, addNum is 0 and the index -1 raises an error, so the function returns False.
            .DGV_Preset.Item(0, addNum - 1).Selected = True
            .DGV_Custom.Item(0, nullDgvIndex + addNum - 1).Selected = True
        End With
        Call changeButtonEnabled()
        Return True
ErrMsg:
        Return False
    End Function

    ''' <summary>
    ''' Copies the frequency of the current preset row into the first empty custom row. It then
    ''' advances the selection in both grids so that repeated clicks add consecutive channels.
    ''' </summary>
    Public Function Btn_Add_SettingCustomGroup_Job() As Boolean
        On Error GoTo ErrMsg

        Dim nIndex As Integer
        Dim bIndex As Integer
        Dim chNum As Integer
        Dim gpIndex As Integer
        Dim dgvRowIndex As Integer
        Dim dgvPresetSelRowIndex As Integer
        Dim nullDgvIndex As Integer
        Dim strFreq As String

        nIndex = tMyInfo.tModelSetting.selectedIndex
        chNum = Form_CustomSetting.Cmb_CH_Num.SelectedItem

        With Form_SettingCustomGroup
            bIndex = getBandIndexFromRadio()
            gpIndex = .Cmb_GP.SelectedIndex
            ' CurrentCell must exist; otherwise the error handler returns False before anything is
            ' written.
            dgvPresetSelRowIndex = .DGV_Preset.CurrentCell.RowIndex
            ' When the custom grid is full this is -1, and writing row -1 below fails into the
            ' error handler, so the grid stays unchanged.
            nullDgvIndex = getDGVCustomNullIndex()
            strFreq = tMyInfo.tDest(nIndex).tBand_Group_Ch(bIndex).tGp(gpIndex).tCh(dgvPresetSelRowIndex).strFreq
            strFreq = strFreq & " " & STR_MHZ

            ' The cell holds the frequency plus the unit, for example "470.125 MHz", which is the
            ' form the OK handler strips back to a number.
            .DGV_Custom.Rows.Item(nullDgvIndex).Cells(0).Value = strFreq


            ' The preset selection stops at the group's last channel (UBound of tCh) and does not
            ' wrap.
            If dgvPresetSelRowIndex < UBound(tMyInfo.tDest(nIndex).tBand_Group_Ch(bIndex).tGp(gpIndex).tCh) Then
                .DGV_Preset.Item(0, dgvPresetSelRowIndex + 1).Selected = True
            End If

            ' The custom selection moves down only if another row exists below the one just
            ' filled.
            If nullDgvIndex < chNum - 1 Then
                .DGV_Custom.Item(0, nullDgvIndex + 1).Selected = True
            End If
        End With
        Call changeButtonEnabled()
        Return True
ErrMsg:
        Return False
    End Function

    ''' <summary>
    ''' Removes the current custom row by shifting every row below it up by one and blanking the
    ''' freed row. This keeps filled rows contiguous from row 0.
    ''' </summary>
    Public Function Btn_Remove_SettingCustomGroup_Job() As Boolean
        On Error GoTo ErrMsg

        Dim nullDgvIndex As Integer
        Dim chNum As Integer
        Dim dgvRowIndex As Integer
        Dim selDgvRowIndex As Integer
        Dim leftNum As Integer

        chNum = Form_CustomSetting.Cmb_CH_Num.SelectedItem

        With Form_SettingCustomGroup
            ' The row to remove is taken from the grid's current cell, not from its selection.
            selDgvRowIndex = .DGV_Custom.CurrentCell.RowIndex

            nullDgvIndex = getDGVCustomNullIndex()

            ' With no empty row the grid is full, so the shift runs to the end of the grid.
            If nullDgvIndex = -1 Then
                ' This equals chNum - selDgvRowIndex. For chNum = 4 and row 1 selected, the value
                ' is 3: row 1 takes row 2, row 2 takes row 3, and row 3 is blanked.
                leftNum = chNum - 1 - selDgvRowIndex + 1
                If leftNum <= 0 Then
                    .DGV_Custom.Rows.Item(selDgvRowIndex).Cells(0).Value = ""
                Else
                    For dgvRowIndex = 0 To leftNum - 1
                        ' The last grid row has no row below it to copy, so it is cleared instead.
                        If (selDgvRowIndex + 1) + dgvRowIndex > chNum - 1 Then
                            .DGV_Custom.Rows.Item(selDgvRowIndex + dgvRowIndex).Cells(0).Value = ""
                        Else
                            .DGV_Custom.Rows.Item(selDgvRowIndex + dgvRowIndex).Cells(0).Value = _
                                    .DGV_Custom.Rows.Item(selDgvRowIndex + 1 + dgvRowIndex).Cells(0).Value
                        End If
                    Next
                End If
            Else
                ' Only the filled rows between the selection and the first empty row move. For an
                ' empty row at 3 and selection 0, rows 0 to 2 take rows 1 to 3, so the empty value
                ' moves into row 2.
                leftNum = nullDgvIndex - selDgvRowIndex
                ' A selection on or below the first empty row has nothing under it to shift, so
                ' only that row is blanked.
                If leftNum <= 0 Then
                    .DGV_Custom.Rows.Item(selDgvRowIndex).Cells(0).Value = ""
                Else
                    For dgvRowIndex = 0 To leftNum - 1
                        If (selDgvRowIndex + 1) + dgvRowIndex > chNum - 1 Then
                            .DGV_Custom.Rows.Item(selDgvRowIndex + dgvRowIndex).Cells(0).Value = ""
                        Else
                            .DGV_Custom.Rows.Item(selDgvRowIndex + dgvRowIndex).Cells(0).Value = _
                                    .DGV_Custom.Rows.Item(selDgvRowIndex + 1 + dgvRowIndex).Cells(0).Value
                        End If
                    Next
                End If
            End If

        End With
        Call changeButtonEnabled()
        Return True
ErrMsg:
        Return False
    End Function

    ''' <summary>
    ''' Clears every filled custom row and puts the selection back at the top.
    ''' </summary>
    Public Function Btn_RemoveAll_SettingCustomGroup_Job() As Boolean
        On Error GoTo ErrMsg
        Dim chNum As Integer
        Dim dgvRowIndex As Integer
        Dim nullDgvIndex As Integer

        chNum = Form_CustomSetting.Cmb_CH_Num.SelectedItem

        With Form_SettingCustomGroup
            nullDgvIndex = getDGVCustomNullIndex()

            ' A full grid is cleared row by row for all chNum rows.
            If nullDgvIndex = -1 Then
                For dgvRowIndex = 0 To chNum - 1
                    .DGV_Custom.Rows.Item(dgvRowIndex).Cells(0).Value = ""
                Next
            Else
                ' Only rows above the first empty one are cleared. This relies on Add and Remove
                ' keeping every filled row above it.
                For dgvRowIndex = 0 To nullDgvIndex - 1
                    .DGV_Custom.Rows.Item(dgvRowIndex).Cells(0).Value = ""
                Next
            End If
            ' The selection goes to row 0, where the next Add will write.
            .DGV_Custom.Item(0, 0).Selected = True
        End With
        Call changeButtonEnabled()
        Return True
ErrMsg:
        Return False
    End Function

    ''' <summary>
    ''' Commits the custom grid to tMyInfo.tCustomSetting.tCG for the selected group. It stores the
    ''' band, each row's text, a scaled integer and the matching position in the band's full
    ''' frequency list, then refreshes that group's column on Form_CustomSetting.
    ''' </summary>
    Public Function Btn_OK_SettingCustomGroup_Job() As Boolean
        On Error GoTo ErrMsg

        Dim nIndex As Integer
        Dim bandIndex As Integer
        Dim CG_selectedIndex As Integer
        Dim canditate_index As Integer
        Dim chNum As Integer
        Dim chNumIndex As Integer
        Dim searchAvaraibleNum As Integer
        Dim searchListIndex As Integer
        Dim strFreq As String
        Dim dblFreq As Double


        '仮設定
        nIndex = tMyInfo.tModelSetting.selectedIndex
        ' Counts non-empty rows; this count becomes freqNum.
        searchAvaraibleNum = 0
        chNum = Form_CustomSetting.Cmb_CH_Num.SelectedItem

        With Form_SettingCustomGroup
            bandIndex = getBandIndexFromRadio()
            ' This index was copied here by init_Disp_SettingCustomGroup when the dialog opened.
            CG_selectedIndex = tMyInfo.tSettingCustomGroup.CG_selectedIndex


            ' The band is saved from the radio buttons even if the custom list is empty.
            tMyInfo.tCustomSetting.tCG(CG_selectedIndex).bandIndex = bandIndex

            For chNumIndex = 0 To chNum - 1
                If .DGV_Custom.Rows.Item(chNumIndex).Cells(0).Value <> "" Then
                    ' Trimming, removing the unit, then trimming again turns "470.125 MHz" into
                    ' "470.125", which must match the text in tBandAllFreq exactly for the search
                    ' below.
                    strFreq = Trim(.DGV_Custom.Rows.Item(chNumIndex).Cells(0).Value)
                    strFreq = strFreq.Replace(STR_MHZ, "")
                    strFreq = Trim(strFreq)
                    tMyInfo.tCustomSetting.tCG(CG_selectedIndex).strFreq(chNumIndex) = strFreq

                    ' Val reads only the leading number and yields 0 for text that does not start
                    ' with one.
                    dblFreq = Val(strFreq)
                    dblFreq = dblFreq * 1000
                    ' Integer division after scaling: "470.125" gives 470125 and then 18805, and
                    ' "470.1" gives 470100 and then 4004.
                    dblFreq = dblFreq \ 25
                    tMyInfo.tCustomSetting.tCG(CG_selectedIndex).intFreq(chNumIndex) = dblFreq

                    ' Linear search over the band's full list; the first exact text match sets
                    ' dgvFreqIndex. With no match, the value already stored for that row is kept.
                    For searchListIndex = 0 To UBound(tMyInfo.tDest(nIndex).tBandAllFreq(bandIndex).strFreq, 1)
                        If strFreq = Trim(tMyInfo.tDest(nIndex).tBandAllFreq(bandIndex).strFreq(searchListIndex)) Then
                            tMyInfo.tCustomSetting.tCG(CG_selectedIndex).dgvFreqIndex(chNumIndex) = searchListIndex
                            Exit For
                        End If
                    Next

                    searchAvaraibleNum = searchAvaraibleNum + 1
                Else
                    ' Empty rows are reset to an empty string and zeros so that stale data from an
                    ' earlier edit does not remain.
                    tMyInfo.tCustomSetting.tCG(CG_selectedIndex).strFreq(chNumIndex) = ""
                    tMyInfo.tCustomSetting.tCG(CG_selectedIndex).intFreq(chNumIndex) = 0
                    tMyInfo.tCustomSetting.tCG(CG_selectedIndex).dgvFreqIndex(chNumIndex) = 0
                End If
            Next
            'データ登録
            tMyInfo.tCustomSetting.tCG(CG_selectedIndex).freqNum = searchAvaraibleNum

        End With

        With Form_CustomSetting
            ' Row 0 of DG_Band holds one band index per custom group, with the column chosen by
            ' the group index.
            .DG_Band.Rows.Item(0).Cells(CG_selectedIndex).Value = tMyInfo.tCustomSetting.tCG(CG_selectedIndex).bandIndex
            ' The band's list of choices and the value count are prepared on DG_CG before the loop
            ' below writes cell values into it.
            Call Init_allCH_collection(.DG_CG, nIndex, CG_selectedIndex, bandIndex)
            Call Init_allCH_value(CG_selectedIndex, tMyInfo.tCustomSetting.tCG(CG_selectedIndex).freqNum)

            ' Always walks 24 rows, so DG_CG needs at least 24 rows, whatever chNum is. The first
            ' freqNum rows get list positions in grid order and the rest are set to Nothing, which
            ' is why filled rows must be packed at the top.
            For chNumIndex = 0 To 23
                If chNumIndex < tMyInfo.tCustomSetting.tCG(CG_selectedIndex).freqNum Then
                    .DG_CG.Rows.Item(chNumIndex).Cells(CG_selectedIndex).Value = tMyInfo.tCustomSetting.tCG(CG_selectedIndex).dgvFreqIndex(chNumIndex)
                Else
                    .DG_CG.Rows.Item(chNumIndex).Cells(CG_selectedIndex).Value = Nothing
                End If
            Next
        End With

        Return True
ErrMsg:
        Return False
    End Function

    ''' <summary>
    ''' Cancel makes no changes to settings or grids and always returns True.
    ''' </summary>
    Public Function Btn_Cancel_SettingCustomGroup_Job() As Boolean
        On Error GoTo ErrMsg

        Return True
ErrMsg:
        Return False
    End Function

    ''' <summary>
    ''' Builds the whole dialog for the selected custom group. It sets the title, shows and labels
    ''' the band radio buttons for the location and model, checks the stored band, and fills the
    ''' group combo, the preset grid from group 0 and the custom grid from stored frequencies.
    ''' </summary>
    Private Sub init_Disp_SettingCustomGroup()

        Dim bandIndex As Integer
        Dim gpIndex As Integer
        Dim topgpIndex As Integer
        Dim chNumIndex As Integer
        Dim chNum As Integer
        Dim gpName As String
        Dim nIndex As Integer
        Dim CG_selectedIndex As Integer

        gpName = ""     '初期化（意味なし）
        nIndex = tMyInfo.tModelSetting.selectedIndex
        chNum = Form_CustomSetting.Cmb_CH_Num.SelectedItem
        ' The selected group index is copied into tSettingCustomGroup so the OK handler writes
        ' back to the same group.
        CG_selectedIndex = tMyInfo.tCustomSetting.CG_selectedIndex              '2014/05/19  CHG

        tMyInfo.tSettingCustomGroup.CG_selectedIndex = CG_selectedIndex

        '*******************************************************************
        '[Set Custom Group cX]
        '*******************************************************************
        ' The title is built from the zero-based index, so index 4 gives "Custom Group C05".
        Form_SettingCustomGroup.Text = "Custom Group C" & (CG_selectedIndex + 1).ToString("D2")

        '*******************************************************************
        '[Set Band]
        '*******************************************************************
        ' No.No.  Radio  Band_Group_GH):1.0[MHz] /NO.00   Band
        ' -----  ------  -----------------------------------------------  ----
        '   NO.00  Radio1  SDCH NTSC 1.0[MHz][NTSC],2.5[MHz][NTSC] /NO.00  CH01
        '   NO.01  Radio2  SDCH PAL 1.0[MHz][PAL],2.5[MHz][PAL] /NO.00     CH01
        '   NO.02  Radio3  WRC NTSC 8.0[MHz][NTCS] /NO.00                 CH01
        '   NO.03  Radio4  WRC PAL  8.0[MHz][PAL+] /NO.00                 CH01
        '   NO.04  Radio5  HCH B1 1.0[MHz] /NO.00                         CH01

        Select Case IniFileData.location

            ' Each location and model combination shows one radio button per band that model
            ' offers here, labelled with the band name from tDest. Combinations not listed leave
            ' radio visibility and text unchanged.
            Case E_DST_LOCATION.IMPORT
                With Form_SettingCustomGroup
                    Select Case nIndex
                        Case E_DST.LS500             '0:LS500 value
                            .Radio1.Visible = True
                            .Radio1.Text = tMyInfo.tDest(E_DST.LS500).tBand_Group_Ch(E_BAND.BAND1).name

                            .Radio2.Visible = True
                            .Radio2.Text = tMyInfo.tDest(E_DST.LS500).tBand_Group_Ch(E_BAND.BAND2).name

                            .Radio3.Visible = True
                            .Radio3.Text = tMyInfo.tDest(E_DST.LS500).tBand_Group_Ch(E_BAND.BAND3).name

                            .Radio4.Visible = False
                            .Radio5.Visible = False

                        Case E_DST.LS400             '1:LS400 value
                            .Radio1.Visible = True
                            .Radio1.Text = tMyInfo.tDest(E_DST.LS400).tBand_Group_Ch(E_BAND.BAND1).name

                            .Radio2.Visible = True
                            .Radio2.Text = tMyInfo.tDest(E_DST.LS400).tBand_Group_Ch(E_BAND.BAND2).name

                            .Radio3.Visible = True
                            .Radio3.Text = tMyInfo.tDest(E_DST.LS400).tBand_Group_Ch(E_BAND.BAND3).name

                            .Radio4.Visible = False
                            .Radio5.Visible = False

                        Case E_DST.LS500A
                            .Radio1.Visible = True
                            .Radio1.Text = tMyInfo.tDest(E_DST.LS500A).tBand_Group_Ch(E_BAND.BAND1).name

                            .Radio2.Visible = True
                            .Radio2.Text = tMyInfo.tDest(E_DST.LS500A).tBand_Group_Ch(E_BAND.BAND2).name

                            .Radio3.Visible = True
                            .Radio3.Text = tMyInfo.tDest(E_DST.LS500A).tBand_Group_Ch(E_BAND.BAND3).name

                            .Radio4.Visible = True
                            .Radio4.Text = tMyInfo.tDest(E_DST.LS500A).tBand_Group_Ch(E_BAND.BAND4).name

                            .Radio5.Visible = False

                        ' This model shows all five bands at this location.
                        Case E_DST.LS700             '3:LS700 value
                            .Radio1.Visible = True
                            .Radio1.Text = tMyInfo.tDest(E_DST.LS700).tBand_Group_Ch(E_BAND.BAND1).name

                            .Radio2.Visible = True
                            .Radio2.Text = tMyInfo.tDest(E_DST.LS700).tBand_Group_Ch(E_BAND.BAND2).name

                            .Radio3.Visible = True
                            .Radio3.Text = tMyInfo.tDest(E_DST.LS700).tBand_Group_Ch(E_BAND.BAND3).name

                            .Radio4.Visible = True
                            .Radio4.Text = tMyInfo.tDest(E_DST.LS700).tBand_Group_Ch(E_BAND.BAND4).name

                            .Radio5.Visible = True
                            .Radio5.Text = tMyInfo.tDest(E_DST.LS700).tBand_Group_Ch(E_BAND.BAND5).name

                        Case E_DST.LS900         '4:LS990 value
                            .Radio1.Visible = True
                            .Radio1.Text = tMyInfo.tDest(E_DST.LS900).tBand_Group_Ch(E_BAND.BAND1).name

                            .Radio2.Visible = True
                            .Radio2.Text = tMyInfo.tDest(E_DST.LS900).tBand_Group_Ch(E_BAND.BAND2).name

                            .Radio3.Visible = True
                            .Radio3.Text = tMyInfo.tDest(E_DST.LS900).tBand_Group_Ch(E_BAND.BAND3).name

                            .Radio4.Visible = False
                            .Radio5.Visible = False

                    End Select
                End With

            ' The same labelling as above, but this location offers fewer models.
            Case E_DST_LOCATION.JPN
                With Form_SettingCustomGroup
                    Select Case nIndex
                        Case E_DST.LS500             '0:LS500 value
                            .Radio1.Visible = True
                            .Radio1.Text = tMyInfo.tDest(E_DST.LS500).tBand_Group_Ch(E_BAND.BAND1).name

                            .Radio2.Visible = True
                            .Radio2.Text = tMyInfo.tDest(E_DST.LS500).tBand_Group_Ch(E_BAND.BAND2).name

                            .Radio3.Visible = True
                            .Radio3.Text = tMyInfo.tDest(E_DST.LS500).tBand_Group_Ch(E_BAND.BAND3).name

                            .Radio4.Visible = False
                            .Radio5.Visible = False

                        Case E_DST.LS400             '1:LS400 value
                            .Radio1.Visible = True
                            .Radio1.Text = tMyInfo.tDest(E_DST.LS400).tBand_Group_Ch(E_BAND.BAND1).name

                            .Radio2.Visible = True
                            .Radio2.Text = tMyInfo.tDest(E_DST.LS400).tBand_Group_Ch(E_BAND.BAND2).name

                            .Radio3.Visible = True
                            .Radio3.Text = tMyInfo.tDest(E_DST.LS400).tBand_Group_Ch(E_BAND.BAND3).name

                            .Radio4.Visible = False
                            .Radio5.Visible = False

                        Case E_DST.LS500A
                            .Radio1.Visible = True
                            .Radio1.Text = tMyInfo.tDest(E_DST.LS500A).tBand_Group_Ch(E_BAND.BAND1).name

                            .Radio2.Visible = True
                            .Radio2.Text = tMyInfo.tDest(E_DST.LS500A).tBand_Group_Ch(E_BAND.BAND2).name

                            .Radio3.Visible = True
                            .Radio3.Text = tMyInfo.tDest(E_DST.LS500A).tBand_Group_Ch(E_BAND.BAND3).name

                            .Radio4.Visible = False
                            .Radio5.Visible = False

                    End Select
                End With

            ' At this location the model with five bands elsewhere shows only the first two.
            Case E_DST_LOCATION.ASIA
                With Form_SettingCustomGroup
                    Select Case nIndex
                        Case E_DST.LS500             '0:LS500 value
                            .Radio1.Visible = True
                            .Radio1.Text = tMyInfo.tDest(E_DST.LS500).tBand_Group_Ch(E_BAND.BAND1).name

                            .Radio2.Visible = True
                            .Radio2.Text = tMyInfo.tDest(E_DST.LS500).tBand_Group_Ch(E_BAND.BAND2).name

                            .Radio3.Visible = True
                            .Radio3.Text = tMyInfo.tDest(E_DST.LS500).tBand_Group_Ch(E_BAND.BAND3).name

                            .Radio4.Visible = False
                            .Radio5.Visible = False

                        Case E_DST.LS400             '1:LS400 value
                            .Radio1.Visible = True
                            .Radio1.Text = tMyInfo.tDest(E_DST.LS400).tBand_Group_Ch(E_BAND.BAND1).name

                            .Radio2.Visible = True
                            .Radio2.Text = tMyInfo.tDest(E_DST.LS400).tBand_Group_Ch(E_BAND.BAND2).name

                            .Radio3.Visible = True
                            .Radio3.Text = tMyInfo.tDest(E_DST.LS400).tBand_Group_Ch(E_BAND.BAND3).name

                            .Radio4.Visible = False
                            .Radio5.Visible = False

                        Case E_DST.LS500A
                            .Radio1.Visible = True
                            .Radio1.Text = tMyInfo.tDest(E_DST.LS500A).tBand_Group_Ch(E_BAND.BAND1).name

                            .Radio2.Visible = True
                            .Radio2.Text = tMyInfo.tDest(E_DST.LS500A).tBand_Group_Ch(E_BAND.BAND2).name

                            .Radio3.Visible = True
                            .Radio3.Text = tMyInfo.tDest(E_DST.LS500A).tBand_Group_Ch(E_BAND.BAND3).name

                            .Radio4.Visible = False
                            .Radio5.Visible = False

                        Case E_DST.LS700             '3:LS700 value
                            .Radio1.Visible = True
                            .Radio1.Text = tMyInfo.tDest(E_DST.LS700).tBand_Group_Ch(E_BAND.BAND1).name

                            .Radio2.Visible = True
                            .Radio2.Text = tMyInfo.tDest(E_DST.LS700).tBand_Group_Ch(E_BAND.BAND2).name

                            .Radio3.Visible = False
                            .Radio4.Visible = False
                            .Radio5.Visible = False

                    End Select
                End With

            ' This location handles a single model with three bands.
            Case E_DST_LOCATION.IC
                With Form_SettingCustomGroup
                    Select Case nIndex
                        Case E_DST.LS500             '0:LS500 value
                            .Radio1.Visible = True
                            .Radio1.Text = tMyInfo.tDest(E_DST.LS500).tBand_Group_Ch(E_BAND.BAND1).name

                            .Radio2.Visible = True
                            .Radio2.Text = tMyInfo.tDest(E_DST.LS500).tBand_Group_Ch(E_BAND.BAND2).name

                            .Radio3.Visible = True
                            .Radio3.Text = tMyInfo.tDest(E_DST.LS500).tBand_Group_Ch(E_BAND.BAND3).name

                            .Radio4.Visible = False
                            .Radio5.Visible = False

                    End Select
                End With
        End Select

        '*******************************************************************
        '[Set radio]
        '*******************************************************************
        With Form_SettingCustomGroup
            ' The stored band both checks its radio button and seeds the band and temporary band
            ' fields. A value outside BAND1 to BAND5 checks nothing and leaves both fields as they
            ' were.
            bandIndex = tMyInfo.tCustomSetting.tCG(CG_selectedIndex).bandIndex
            Select Case bandIndex
                Case E_BAND.BAND1
                    .Radio1.Checked = True
                    tMyInfo.tSettingCustomGroup.tmpBandIndex = bandIndex
                    tMyInfo.tSettingCustomGroup.bandIndex = bandIndex
                Case E_BAND.BAND2
                    .Radio2.Checked = True
                    tMyInfo.tSettingCustomGroup.tmpBandIndex = bandIndex
                    tMyInfo.tSettingCustomGroup.bandIndex = bandIndex
                Case E_BAND.BAND3
                    .Radio3.Checked = True
                    tMyInfo.tSettingCustomGroup.tmpBandIndex = bandIndex
                    tMyInfo.tSettingCustomGroup.bandIndex = bandIndex
                Case E_BAND.BAND4
                    .Radio4.Checked = True
                    tMyInfo.tSettingCustomGroup.tmpBandIndex = bandIndex
                    tMyInfo.tSettingCustomGroup.bandIndex = bandIndex
                Case E_BAND.BAND5
                    .Radio5.Checked = True
                    tMyInfo.tSettingCustomGroup.tmpBandIndex = bandIndex
                    tMyInfo.tSettingCustomGroup.bandIndex = bandIndex
            End Select

            '*******************************************************************
            '[Set combo box ( Group ) and DGV_Preset]
            '*******************************************************************
            '          Band_Group_Ch(band).Gp
            '    name
            '  ------------------------------------------------------------------
            '   super wide NTSC 8.0[MHz][NTSC]    
            '   super wide PAL  8.0[MHz][PAL+]    
            .Cmb_GP.Enabled = False
            ' The combo is disabled while its items are replaced and then set to the first group,
            ' which the preset grid below matches by always reading tGp(0).
            .Cmb_GP.Items.Clear()
            For gpIndex = 0 To UBound(tMyInfo.tDest(nIndex).tBand_Group_Ch(bandIndex).tGp)
                .Cmb_GP.Items.Add(tMyInfo.tDest(nIndex).tBand_Group_Ch(bandIndex).tGp(gpIndex).name)
            Next
            .Cmb_GP.Enabled = True
            .Cmb_GP.SelectedIndex = 0    '初期表示は最上位となる　⇒ 2014/08/20 ADD

            ' The preset grid gets one row per channel of group 0. Rows are added here without
            ' clearing, so the grid is expected to start empty when the dialog opens.
            For chNumIndex = 0 To UBound(tMyInfo.tDest(nIndex).tBand_Group_Ch(bandIndex).tGp(0).tCh)
                .DGV_Preset.Rows.Add()
            Next
            For chNumIndex = 0 To UBound(tMyInfo.tDest(nIndex).tBand_Group_Ch(bandIndex).tGp(0).tCh)
                ' Each preset row reads "group /channel [freq MHz]". For example, names G1 and
                ' CH01 with freq 470.125 give "G1 /CH01 [470.125 MHz]".
                gpName = Trim(tMyInfo.tDest(nIndex).tBand_Group_Ch(bandIndex).tGp(0).name)
                gpName = gpName + " /" + Trim(tMyInfo.tDest(nIndex).tBand_Group_Ch(bandIndex).tGp(0).tCh(chNumIndex).name)
                gpName = gpName + " [" + Trim(tMyInfo.tDest(nIndex).tBand_Group_Ch(bandIndex).tGp(0).tCh(chNumIndex).strFreq) + " " + STR_MHZ + "]"
                .DGV_Preset.Rows.Item(chNumIndex).Cells(0).Value = gpName
            Next

            Call Init_dgv_other_setting(.DGV_Preset)

            '*******************************************************************
            '[Set DGV_Custom]
            '*******************************************************************
            For chNumIndex = 0 To chNum - 1
                ' The custom grid gets exactly chNum rows, one per custom channel.
                .DGV_Custom.Rows.Add()
            Next

            For chNumIndex = 0 To chNum - 1
                ' Row headers are numbered from 1 with two digits, so row 0 shows "#01".
                .DGV_Custom.Rows.Item(chNumIndex).HeaderCell.Value = "#" & (chNumIndex + 1).ToString("D2")
            Next


            '登録値をデータグリッドデータにも反映

            tMyInfo.tSettingCustomGroup.frqNum = 0
            ' Stored frequencies are shown with the unit added. Non-empty ones are also counted
            ' into frqNum and copied into tSettingCustomGroup.strFreq, and an empty stored entry
            ' becomes an empty row at the same position.
            For chNumIndex = 0 To chNum - 1
                If tMyInfo.tCustomSetting.tCG(CG_selectedIndex).strFreq(chNumIndex) <> "" Then
                    .DGV_Custom.Rows.Item(chNumIndex).Cells(0).Value = tMyInfo.tCustomSetting.tCG(CG_selectedIndex).strFreq(chNumIndex) + " " + STR_MHZ
                    tMyInfo.tSettingCustomGroup.frqNum = tMyInfo.tSettingCustomGroup.frqNum + 1
                    tMyInfo.tSettingCustomGroup.strFreq(chNumIndex) = tMyInfo.tCustomSetting.tCG(CG_selectedIndex).strFreq(chNumIndex)

                Else
                    .DGV_Custom.Rows.Item(chNumIndex).Cells(0).Value = ""
                End If
            Next

            Call Init_dgv_other_setting(.DGV_Custom)

            ' Button states are set only after the custom grid is filled, because they depend on
            ' where its first empty row is.
            Call changeButtonEnabled()

        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the preset grid for the group now chosen in the combo box under the checked band,
    ''' and leaves the custom grid as it is.
    ''' </summary>
    Public Sub Cmb_GP_selectedIndex_Changed_Job()

        Dim chNumIndex As Integer
        Dim bandIndex As Integer
        Dim nIndex As Integer
        Dim gpName As String

        '仮設定
        nIndex = tMyInfo.tModelSetting.selectedIndex
        bandIndex = getBandIndexFromRadio()

        '*******************************************************************
        '[Set DGV_Preset]
        '*******************************************************************
        With Form_SettingCustomGroup
            ' Rows are cleared first so that the row count matches the new group's channel count
            ' exactly.
            .DGV_Preset.Rows.Clear()
            For chNumIndex = 0 To UBound(tMyInfo.tDest(nIndex).tBand_Group_Ch(bandIndex).tGp(.Cmb_GP.SelectedIndex).tCh)
                .DGV_Preset.Rows.Add()
            Next

            For chNumIndex = 0 To UBound(tMyInfo.tDest(nIndex).tBand_Group_Ch(bandIndex).tGp(.Cmb_GP.SelectedIndex).tCh)
                gpName = Trim(tMyInfo.tDest(nIndex).tBand_Group_Ch(bandIndex).tGp(.Cmb_GP.SelectedIndex).name)
                gpName = gpName + " /" + Trim(tMyInfo.tDest(nIndex).tBand_Group_Ch(bandIndex).tGp(.Cmb_GP.SelectedIndex).tCh(chNumIndex).name)
                gpName = gpName + " [" + Trim(tMyInfo.tDest(nIndex).tBand_Group_Ch(bandIndex).tGp(.Cmb_GP.SelectedIndex).tCh(chNumIndex).strFreq) + " " + STR_MHZ + "]"

                .DGV_Preset.Rows.Item(chNumIndex).Cells(0).Value = gpName
            Next

            Call Init_dgv_other_setting(.DGV_Preset)
        End With

    End Sub

    ''' <summary>
    ''' Returns the band for whichever radio button in Panel1 is checked, or 0 when none is. The For
    ''' Each casts every control in Panel1 to RadioButton, so the panel must hold only radio
    ''' buttons.
    ''' </summary>
    Private Function getBandIndexFromRadio() As Integer
        Dim bandInd As Integer

        bandInd = 0
        For Each ctrl As RadioButton In Form_SettingCustomGroup.Panel1.Controls
            If ctrl.Checked Then
                Select Case ctrl.Name
                    Case "Radio1"
                        bandInd = E_BAND.BAND1
                    Case "Radio2"
                        bandInd = E_BAND.BAND2
                    Case "Radio3"
                        bandInd = E_BAND.BAND3
                    Case "Radio4"
                        bandInd = E_BAND.BAND4
                    Case "Radio5"
                        bandInd = E_BAND.BAND5
                End Select

            End If
        Next

        getBandIndexFromRadio = bandInd
    End Function
    '呼び出しあり
    Public Sub SetRadioFromBandIndex(ByVal bIndex As Integer)
        ' Checks the radio button for the given band. An index outside BAND1 to BAND5 leaves the
        ' radio buttons unchanged.
        With Form_SettingCustomGroup
            Select Case bIndex
                Case E_BAND.BAND1
                    .Radio1.Checked = True
                Case E_BAND.BAND2
                    .Radio2.Checked = True
                Case E_BAND.BAND3
                    .Radio3.Checked = True
                Case E_BAND.BAND4
                    .Radio4.Checked = True
                Case E_BAND.BAND5
                    .Radio5.Checked = True
            End Select

        End With

    End Sub


    ''' <summary>
    ''' Handles a band switch. It records the new band in the temporary and current band fields and
    ''' in the per-group backBandIndex, reloads the group combo and preset grid for that band, and
    ''' empties the custom list, because its frequencies belong to the old band.
    ''' </summary>
    Public Sub Radio_CheckedChanged_Job(ByVal eIndex As E_DISP_CG_CTRL_INDEX)
        On Error GoTo ErrMsg
        Dim gpName As String
        Dim bandIndex As Integer
        Dim CG_selectedIndex As Integer
        Dim nIndex As Integer
        Dim chNum As Integer
        Dim bIndex As Integer
        Dim gpIndex As Integer
        Dim chNumIndex As Integer
        Dim dgcChIndex As Integer


        '仮設定
        bIndex = 0
        nIndex = tMyInfo.tModelSetting.selectedIndex
        CG_selectedIndex = tMyInfo.tCustomSetting.CG_selectedIndex
        chNum = Form_CustomSetting.Cmb_CH_Num.SelectedItem

        With Form_SettingCustomGroup
            '*******************************************************************
            '[Set bIndex]
            '*******************************************************************
            Select Case eIndex
                Case E_DISP_CG_CTRL_INDEX.RADIO_1
                    bIndex = E_BAND.BAND1
                    tMyInfo.tSettingCustomGroup.bandIndex = bIndex
                    tMyInfo.tSettingCustomGroup.tmpBandIndex = bIndex
                    tMyInfo.tUiInfo.backBandIndex(CG_selectedIndex) = bIndex

                Case E_DISP_CG_CTRL_INDEX.RADIO_2
                    bIndex = E_BAND.BAND2
                    tMyInfo.tSettingCustomGroup.bandIndex = bIndex
                    tMyInfo.tSettingCustomGroup.tmpBandIndex = bIndex
                    tMyInfo.tUiInfo.backBandIndex(CG_selectedIndex) = bIndex

                Case E_DISP_CG_CTRL_INDEX.RADIO_3
                    bIndex = E_BAND.BAND3
                    tMyInfo.tSettingCustomGroup.bandIndex = bIndex
                    tMyInfo.tSettingCustomGroup.tmpBandIndex = bIndex
                    tMyInfo.tUiInfo.backBandIndex(CG_selectedIndex) = bIndex

                Case E_DISP_CG_CTRL_INDEX.RADIO_4
                    bIndex = E_BAND.BAND4
                    tMyInfo.tSettingCustomGroup.bandIndex = bIndex
                    tMyInfo.tSettingCustomGroup.tmpBandIndex = bIndex
                    tMyInfo.tUiInfo.backBandIndex(CG_selectedIndex) = bIndex

                Case E_DISP_CG_CTRL_INDEX.RADIO_5
                    bIndex = E_BAND.BAND5
                    tMyInfo.tSettingCustomGroup.bandIndex = bIndex
                    tMyInfo.tSettingCustomGroup.tmpBandIndex = bIndex
                    tMyInfo.tUiInfo.backBandIndex(CG_selectedIndex) = bIndex
            End Select

            '*******************************************************************
            '[Set combo box ( Group ) and DGV_Preset]
            '*******************************************************************
            '          Band_Group_Ch(band).Gp
            '    name
            '  ------------------------------------------------------------------
            '   super wide NTSC 8.0[MHz][NTSC]    
            '   super wide PAL  8.0[MHz][PAL+]    
            If UBound(tMyInfo.tDest(nIndex).tBand_Group_Ch(bIndex).tGp) < .Cmb_GP.SelectedIndex Then
                ' The old group index may be past the new band's last group, so it is set to 0
                ' before the list is replaced.
                .Cmb_GP.SelectedIndex = 0
            End If


            .Cmb_GP.Enabled = False
            .Cmb_GP.Items.Clear()
            For gpIndex = 0 To UBound(tMyInfo.tDest(nIndex).tBand_Group_Ch(bIndex).tGp)
                .Cmb_GP.Items.Add(tMyInfo.tDest(nIndex).tBand_Group_Ch(bIndex).tGp(gpIndex).name)
            Next
            .Cmb_GP.Enabled = True
            ' Whatever was selected before, the first group of the new band is selected, and the
            ' preset grid below is built from it.
            .Cmb_GP.SelectedIndex = 0    '初期表示は最上位となる　⇒ 2014/08/20 ADD

            ' The preset grid is cleared and rebuilt with one row per channel of the selected
            ' group.
            .DGV_Preset.Rows.Clear()
            For chNumIndex = 0 To UBound(tMyInfo.tDest(nIndex).tBand_Group_Ch(bIndex).tGp(.Cmb_GP.SelectedIndex).tCh)
                .DGV_Preset.Rows.Add()
            Next

            For chNumIndex = 0 To UBound(tMyInfo.tDest(nIndex).tBand_Group_Ch(bIndex).tGp(.Cmb_GP.SelectedIndex).tCh)
                gpName = Trim(tMyInfo.tDest(nIndex).tBand_Group_Ch(bIndex).tGp(.Cmb_GP.SelectedIndex).name)
                gpName = gpName + " /" + Trim(tMyInfo.tDest(nIndex).tBand_Group_Ch(bIndex).tGp(.Cmb_GP.SelectedIndex).tCh(chNumIndex).name)
                gpName = gpName + " [" + Trim(tMyInfo.tDest(nIndex).tBand_Group_Ch(bIndex).tGp(.Cmb_GP.SelectedIndex).tCh(chNumIndex).strFreq) + " " + STR_MHZ + "]"

                .DGV_Preset.Rows.Item(chNumIndex).Cells(0).Value = gpName
            Next
            Call Init_dgv_other_setting(.DGV_Preset)

            '*******************************************************************
            '[Set DGV_Custom]
            '*******************************************************************
            tMyInfo.tSettingCustomGroup.frqNum = 0
            ' Both the visible custom rows and the staging strFreq entries are blanked, and frqNum
            ' is reset to 0 above, so nothing from the previous band survives the switch.
            For dgcChIndex = 0 To chNum - 1
                If .DGV_Custom.Rows.Item(dgcChIndex).Cells(0).Value <> "" Then
                    .DGV_Custom.Rows.Item(dgcChIndex).Cells(0).Value = ""
                End If
                If tMyInfo.tSettingCustomGroup.strFreq(dgcChIndex) <> "" Then
                    tMyInfo.tSettingCustomGroup.strFreq(dgcChIndex) = ""
                End If

            Next

            ' Selecting the top custom row puts the next Add at row 0.
            .DGV_Custom.Item(0, 0).Selected = True


            Call changeButtonEnabled()
        End With
        ' Exit Sub keeps normal completion from running into the error label. An error anywhere
        ' above jumps to the label and ends the procedure, leaving any changes already made in
        ' place.
        Exit Sub

ErrMsg:
    End Sub

    '******************************************************************************
    'Function Name   :  Private getDGVCustomNullIndex()
    'Description     :  Custom group Dialog内のDGV_Customで最初の空行を検索
    'Parameters      :   none
    'Return Value    :   空行のインデックス（空行なしは-1）
    '*******************************************************************************
    Private Function getDGVCustomNullIndex() As Integer
        On Error GoTo ErrMsg
        Dim rowIndex As Integer
        Dim chNum As Integer
        Dim result As Integer

        ' Starts at -1, meaning every row is filled; the error handler also returns -1, so a
        ' failed lookup reads as a full grid.
        getDGVCustomNullIndex = -1
        result = -1
        chNum = Form_CustomSetting.Cmb_CH_Num.SelectedItem

        With Form_SettingCustomGroup
            ' Only the first chNum rows are scanned, and the first empty cell found wins.
            For rowIndex = 0 To chNum - 1
                If .DGV_Custom.Rows.Item(rowIndex).Cells(0).Value = "" Then
                    result = rowIndex
                    Exit For
                End If
            Next
        End With

        getDGVCustomNullIndex = result
        Exit Function
ErrMsg:
        getDGVCustomNullIndex = -1

    End Function



    '******************************************************************************
    'Function Name   :  Private changeButtonEnabled()
    'Description     :  Custom group Dialog内のボタンイネーブル、ディセーブル処理
    '                :  事前にデータグリッドが更新されている前提になる
    'Parameters      :   none
    'Return Value    :   Nothing
    '*******************************************************************************
    Private Sub changeButtonEnabled()
        Dim nullDgvIndex As Integer

        With Form_SettingCustomGroup

            nullDgvIndex = getDGVCustomNullIndex()

            ' -1 means the grid is full, so only removing is allowed, and 0 means row 0 is empty,
            ' so only adding is allowed. Treating an empty row 0 as an empty grid relies on filled
            ' rows being packed at the top.
            Select Case nullDgvIndex
                Case -1
                    .Btn_AddAll.Enabled = False
                    .Btn_Add.Enabled = False
                    .Btn_Remove.Enabled = True
                    .Btn_RemoveAll.Enabled = True
                Case 0
                    .Btn_AddAll.Enabled = True
                    .Btn_Add.Enabled = True
                    .Btn_Remove.Enabled = False
                    .Btn_RemoveAll.Enabled = False

                Case Else
                    .Btn_AddAll.Enabled = True
                    .Btn_Add.Enabled = True
                    .Btn_Remove.Enabled = True
                    .Btn_RemoveAll.Enabled = True
            End Select

        End With

    End Sub


    Public Sub DrawRectangle_SettingCustomGroup()
        ' The pen is disposed explicitly at the end because it is not inside the Using block.
        Dim myPen As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 1)
        With Form_SettingCustomGroup
            ' Drawing goes straight onto the form's surface through CreateGraphics, so it lasts
            ' only until that area of the form is next repainted.
            Using g As System.Drawing.Graphics = .CreateGraphics
                ' The two boxes are stacked and share the edge at y = 108 (44 + 64), and both span
                ' x = 16 to 543.
                g.DrawRectangle(myPen, 16, 44, 527, 64)
                g.DrawRectangle(myPen, 16, 108, 527, 352)
            End Using
        End With
        'オブジェクトの破棄
        myPen.Dispose()

    End Sub

End Module
