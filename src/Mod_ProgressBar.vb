''' <summary>
''' Runs each device job behind the progress dialog and reports how it ended. Load_ProgressBar_Job
''' reads the global ProgressEvent, sets the bar style, title and label, and shows Form_ProgressBar.
''' It then runs the matching job and picks the next screen from the job's return value and tResult.
''' On failure, GetErrorData folds every tResult entry into a bit mask, GetErrorKindNum counts the
''' kinds set, and changeResultDialog stretches Form_Result before it is shown. tProgress holds the
''' overall operation, item index and per-item step that GetProgessValue turns into one bar value.
''' Load_ChannelPlan_Job and SetRemainEepPageNumForV1 fill tMyInfo from embedded resources chosen by
''' IniFileData.location.
''' </summary>
Module Mod_ProgressBar

    'Constant
    Private Const FORM_RESULT_X_SIZE_BASE As Integer = 408
    ''' <summary>
    ''' Together with the width above, this is the Form_Result size for a single error kind; each
    ''' extra kind adds POS_AND_SIZE_OFFSET_BASE to the height only.
    ''' </summary>
    Private Const FORM_RESULT_Y_SIZE_BASE As Integer = 232
    ''' <summary>
    ''' Added once per error kind beyond the first, both to the dialog height and to the OK button's
    ''' Y position, so the button keeps its distance from the bottom edge.
    ''' </summary>
    Private Const POS_AND_SIZE_OFFSET_BASE As Integer = 158
    Private Const BTN_OK_X_POS_BASE As Integer = 167
    Private Const BTN_OK_Y_POS_BASE As Integer = 164

    'Variable
    Public tProgress As T_PROGRESS_INFO

    'Structure
    Structure T_PROGRESS_INFO
        ''' <summary>
        ''' GetProgessValue returns 0 while this is OPE_NONE, which Initialize restores.
        ''' </summary>
        Dim operation As E_PROGRESS
        ''' <summary>
        ''' Zero-based index of the item in progress; each finished item contributes one full
        ''' totalStep to the bar value.
        ''' </summary>
        Dim currentNum As Integer
        Dim totalNum As Integer
        ''' <summary>
        ''' Bar units given to one item. Initialize leaves this field unchanged, so it keeps
        ''' whatever value it last had.
        ''' </summary>
        Dim totalStep As Double
        ''' <summary>
        ''' Called at the start of Load_ProgressBar_Job, so every job begins with no operation and
        ''' zero counts.
        ''' </summary>
        Sub Initialize()
            operation = E_PROGRESS.OPE_NONE
            currentNum = 0
            totalNum = 0
        End Sub
    End Structure

    'Enum
    Enum E_PROGRESS
        OPE_NONE
        OPE_ERASE
        OPE_WRITE
        OPE_READ
    End Enum

    ''' <summary>
    ''' Sub-steps of one item: for erase and write, each item is split into a write half followed by
    ''' a read (verify) half.
    ''' </summary>
    Enum E_SUB_PROGRESS
        OPE_NONE
        OPE_WRITE
        OPE_READ
    End Enum

    ''' <summary>
    ''' Mapped one-to-one onto WinForms ProgressBarStyle by ControlProgressStyle; MARQUEE animates
    ''' without using Value and is chosen only for adding a device.
    ''' </summary>
    Enum E_PROGRESS_STYLE
        BLOCKS
        CONTINUOUTS
        MARQUEE
    End Enum

    ''' <summary>
    ''' Every case first sets ProgressEvent back to EVT_PROGRESS_NONE. An event value not listed
    ''' here shows nothing and runs no job.
    ''' </summary>
    Public Sub Load_ProgressBar_Job()
        Dim bytErrData As Byte = 0
        Dim intErrKindNum As Integer = 0

        ' Clears operation and counts before any job runs.
        Call tProgress.Initialize()

        With Form_ProgressBar
            Select Case ProgressEvent
                'Read Channel Plan
                Case EVT_PROGRESS_CH_PLAN_READ
                    ' For the channel plan, the progress form stays visible while resources are
                    ' parsed. Form_Top is then shown modally, and this form closes only after
                    ' Form_Top is dismissed.
                    ProgressEvent = EVT_PROGRESS_NONE
                    Call ControlProgressStyle(E_PROGRESS_STYLE.BLOCKS)
                    Call ControlTitle_ProgressBar("Read channel plan")
                    Call ControlLabel_ProgressBar("Now loading ...")
                    .Visible = True
                    ' Same three calls in the same order as the start-up path of the region
                    ' setting OK handler.
                    Call Load_ChannelPlan_Job()
                    Call SetRemainEepPageNumForV1()
                    Call Init_Array_Size_BandAllFreq()
                    ' ShowDialog raises an error on a form that is already visible, so Visible is
                    ' cleared first; every ShowDialog in this module follows that pattern.
                    Form_Top.Visible = False
                    Form_Top.ShowDialog()
                    .Close()

                'Read
                Case EVT_PROGRESS_MODEL_PROPERTY
                    ProgressEvent = EVT_PROGRESS_NONE
                    Call ControlProgressStyle(E_PROGRESS_STYLE.BLOCKS)
                    Call ControlTitle_ProgressBar("Read property")
                    Call ControlLabel_ProgressBar("Now reading ...")
                    .Visible = True
                    ' Only tResult(0) decides which screen follows a successful read.
                    If (Read_Job() = True) Then
                        Select Case tResult(0).result
                            'OK
                            Case E_READ_RET.OK_READ
                                ' Hiding the form and dropping TopMost keeps it from sitting above
                                ' the next modal dialog.
                                .Visible = False
                                .TopMost = False
                                ' Two model indices go to the many-band-block form with event and
                                ' display state 3. Every other index goes to the standard
                                ' custom-setting form and first copies simukeIndex into
                                ' tModelSetting.selectedIndex.
                                Select Case tMyInfo.tModelProperty.simukeIndex
                                    Case E_SIMUKE_INDEX.WL_WM_WH, E_SIMUKE_INDEX.WH_B_J1_2G
                                        CustomSettingManyBandBlockEvent = 3
                                        CustomGPManyBandBlock_DispState = 3
                                        Form_CustomSettingManyBandBlock.Visible = False
                                        Form_CustomSettingManyBandBlock.ShowDialog()
                                    Case Else
                                        CustomSettingEvent = EVT_CUSTOM_SETTING_MODEL_READ
                                        CustomGP_DispState = STS_DISP_CG_SETTING_MODEL_READ
                                        tMyInfo.tModelSetting.selectedIndex = tMyInfo.tModelProperty.simukeIndex
                                        Form_CustomSetting.Visible = False
                                        Form_CustomSetting.ShowDialog()
                                End Select
                                .Close()
                            Case E_READ_RET.OK_READ_CUSTOM_NONE
                                .Visible = False
                                .TopMost = False
                                Call SubMsg(E_MSG_INDEX.OK_READ_CUSTOM_NONE, "", "Read")
                                .Close()
                            Case Else
                                'NG
                        End Select
                    Else
                        ' Failure path shared by all jobs: ResultEvent tells Form_Result which job
                        ' failed. The error mask and its kind count then set the dialog size
                        ' before it is shown.
                        ResultEvent = EVT_RESULT_READ
                        .Visible = False
                        .TopMost = False
                        bytErrData = GetErrorData()
                        intErrKindNum = GetErrorKindNum(bytErrData)
                        Call changeResultDialog(intErrKindNum)
                        Form_Result.Visible = False
                        Form_Result.ShowDialog()
                        .Close()
                    End If

                'search
                Case EVT_PROGRESS_SEARCH
                    ProgressEvent = EVT_PROGRESS_NONE
                    Call ControlProgressStyle(E_PROGRESS_STYLE.BLOCKS)
                    Call ControlTitle_ProgressBar("Search")
                    Call ControlLabel_ProgressBar("Now searching ...")
                    .Visible = True
                    ' On success only TopMost is dropped; the form is closed below on either path.
                    If (Search_Job() = True) Then
                        Form_ProgressBar.TopMost = False
                    Else
                        ResultEvent = EVT_RESULT_SEARCH
                        .Visible = False
                        .TopMost = False
                        bytErrData = GetErrorData()
                        intErrKindNum = GetErrorKindNum(bytErrData)
                        Call changeResultDialog(intErrKindNum)
                        Form_Result.Visible = False
                        Form_Result.ShowDialog()
                    End If
                    .Close()

                'Erase
                Case EVT_PROGRESS_ERASE
                    ProgressEvent = EVT_PROGRESS_NONE
                    Call ControlProgressStyle(E_PROGRESS_STYLE.BLOCKS)
                    Call ControlTitle_ProgressBar("Erase")
                    Call ControlLabel_ProgressBar("Now erasing ...")
                    .Visible = True
                    If Erase_Job() = True Then
                        .Visible = False
                        .TopMost = False
                        Call SubMsg(E_MSG_INDEX.OK_ERASE, "", "Erase")
                    Else
                        ResultEvent = EVT_RESULT_ERASE
                        .Visible = False
                        .TopMost = False
                        bytErrData = GetErrorData()
                        intErrKindNum = GetErrorKindNum(bytErrData)
                        Call changeResultDialog(intErrKindNum)
                        Form_Result.Visible = False
                        Form_Result.ShowDialog()
                    End If
                    .Close()

                'Write
                Case EVT_PROGRESS_WRITE
                    ProgressEvent = EVT_PROGRESS_NONE
                    Call ControlProgressStyle(E_PROGRESS_STYLE.BLOCKS)
                    Call ControlTitle_ProgressBar("Write")
                    Call ControlLabel_ProgressBar("Now writing ...")
                    .Visible = True
                    ' Write_Job has three outcomes. BREAK shows no message and only reaches the
                    ' Close below.
                    Select Case Write_Job()
                        Case E_WRITE_RET.OK
                            .Visible = False
                            .TopMost = False
                            Call SubMsg(E_MSG_INDEX.OK_WRITE, "", "Write")
                        Case E_WRITE_RET.NG
                            ResultEvent = EVT_RESULT_WRITE
                            .Visible = False
                            .TopMost = False
                            bytErrData = GetErrorData()
                            intErrKindNum = GetErrorKindNum(bytErrData)
                            Call changeResultDialog(intErrKindNum)
                            Form_Result.Visible = False
                            Form_Result.ShowDialog()
                        Case E_WRITE_RET.BREAK
                    End Select
                    .Close()

                Case EVT_PROGRESS_ADD_NEW_DEVICE
                    ProgressEvent = EVT_PROGRESS_NONE
                    Call ControlProgressStyle(E_PROGRESS_STYLE.MARQUEE)
                    Call ControlTitle_ProgressBar("Add a new device")
                    Call ControlLabel_ProgressBar("Now adding a new device ...")
                    .Visible = True
                    ' Success shows no message: the form is hidden and SoftWait(1) runs before
                    ' Close.
                    If (AddNewDevice_Job() = True) Then
                        .Visible = False
                        .TopMost = False
                        Call SoftWait(1)
                    Else
                        ' Only E_ADD_NEW_DEVICE_RET.ERR goes through the error dialog. Any other
                        ' failure shows ERR_DWR_NOT_DETECT, captioned with the title set above
                        ' ("Add a new device").
                        If (tResult(0).result = E_ADD_NEW_DEVICE_RET.ERR) Then
                            ResultEvent = EVT_RESULT_ADD_DEVICE
                            .Visible = False
                            .TopMost = False
                            bytErrData = GetErrorData()
                            intErrKindNum = GetErrorKindNum(bytErrData)
                            Call changeResultDialog(intErrKindNum)
                            Form_Result.Visible = False
                            Form_Result.ShowDialog()
                        Else
                            .Visible = False
                            .TopMost = False
                            Call SubMsg(E_MSG_INDEX.ERR_DWR_NOT_DETECT, "", Form_ProgressBar.Text)
                        End If
                    End If
                    .Close()
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Each result sets one bit: timeout &amp;H1, wrong data &amp;H2, closed port &amp;H4, other
    ''' &amp;H8. OK and unlisted values add nothing, and repeats of one kind set the same bit, so
    ''' the mask records kinds, not counts. For example, two timeouts and one wrong-data result give
    ''' &amp;H3. Every entry from 0 to UBound(tResult) is checked against E_READ_RET, whatever job
    ''' filled it.
    ''' </summary>
    Public Function GetErrorData() As Byte
        Dim i As Integer = 0
        Dim bytRet As Byte = 0
            For i = 0 To UBound(tResult)
                Select Case tResult(i).result
                    Case E_READ_RET.OK_READ
                        bytRet = bytRet Or &H0
                    Case E_READ_RET.NG_READ_TIMEOUT
                        bytRet = bytRet Or &H1
                    Case E_READ_RET.NG_READ_WRONG_DATA
                        bytRet = bytRet Or &H2
                    Case E_READ_RET.NG_CLOSE_PORT
                        bytRet = bytRet Or &H4
                    Case E_READ_RET.NG_READ_OTHER
                        bytRet = bytRet Or &H8
                    Case Else
                        'Nothing
                End Select
            Next
        GetErrorData = bytRet
    End Function

    ''' <summary>
    ''' Counts the indices 0 to 7 for which every bit of Bit8Value(i) is also set in bytJudge.
    ''' Load_ProgressBar_Job passes the count straight to changeResultDialog.
    ''' </summary>
    Public Function GetErrorKindNum(ByVal bytJudge As Byte) As Integer
        Dim intErrorKindNum As Integer = 0
        Dim i As Integer = 0

        For i = 0 To 7
            If (Bit8Value(i) = (bytJudge And Bit8Value(i))) Then
                intErrorKindNum += 1
            End If
        Next
        GetErrorKindNum = intErrorKindNum
    End Function

    ''' <summary>
    ''' For n kinds the offset is (n - 1) * 158. With 3 kinds, tmp is 2, the button moves to (167,
    ''' 480) and the form becomes 408 x 548. A count of 1 restores the base size, while 0 leaves the
    ''' form at whatever size it last had.
    ''' </summary>
    Private Sub changeResultDialog(ByVal errKindNum As Integer)
        Dim tmp As Integer

        If (errKindNum >= 1) Then
            tmp = errKindNum - 1
            Form_Result.Btn_OK.Location = New Point(BTN_OK_X_POS_BASE, BTN_OK_Y_POS_BASE _
                + tmp * POS_AND_SIZE_OFFSET_BASE)
            Form_Result.Size = New Size(FORM_RESULT_X_SIZE_BASE, FORM_RESULT_Y_SIZE_BASE _
                + tmp * POS_AND_SIZE_OFFSET_BASE)
        End If
    End Sub

    ''' <summary>
    ''' For each band of the configured location, reads an embedded resource string, converts it
    ''' into EEPROM_SIZE_V2 records, and builds tDest(i).tBand_Group_Ch from them. TWN fills slots
    ''' 0-4, KOR 0-2, CHN 0-3 and EUR only 0; each location except EUR puts its hopped EEPROM page
    ''' data in its last slot. tDest must already have that many slots, which the region start-up
    ''' path sizes from LDNum_Table. An unlisted location loads nothing.
    ''' </summary>
    Public Sub Load_ChannelPlan_Job()
        Dim strResource As String = ""
        Dim eepData() As T_EEPROM_DATA = Nothing

        Select Case IniFileData.location
            Case E_LOCATION.TWN_4LD
                'Band A
                Read_Resource(E_LDX_CH_PLAN_A, strResource)
                Conv_Str2EEPROM_Data(EEPROM_SIZE_V2, eepData, strResource)
                Make_Channel_Plan_Data(tMyInfo.tDest(0).tBand_Group_Ch, eepData)

                'Band B
                Read_Resource(E_LDX_CH_PLAN_B, strResource)
                Conv_Str2EEPROM_Data(EEPROM_SIZE_V2, eepData, strResource)
                Make_Channel_Plan_Data(tMyInfo.tDest(1).tBand_Group_Ch, eepData)

                'Band C
                Read_Resource(E_LDX_CH_PLAN_C, strResource)
                Conv_Str2EEPROM_Data(EEPROM_SIZE_V2, eepData, strResource)
                Make_Channel_Plan_Data(tMyInfo.tDest(2).tBand_Group_Ch, eepData)

                'Band D
                Read_Resource(E_LDX_CH_PLAN_D, strResource)
                Conv_Str2EEPROM_Data(EEPROM_SIZE_V2, eepData, strResource)
                Make_Channel_Plan_Data(tMyInfo.tDest(3).tBand_Group_Ch, eepData)

                'Hoped EEPROM Page
                Read_Resource(E_LDX_HOPED_EEP_PAGE_LOC_1_4, strResource)
                Conv_Str2EEPROM_Data(EEPROM_SIZE_V2, eepData, strResource)
                Make_Channel_Plan_Data(tMyInfo.tDest(4).tBand_Group_Ch, eepData)

            Case E_LOCATION.KOR_2LD
                'Band A
                Read_Resource(E_LDX_CH_PLAN_A_LOC_5_6, strResource)
                Conv_Str2EEPROM_Data(EEPROM_SIZE_V2, eepData, strResource)
                Make_Channel_Plan_Data(tMyInfo.tDest(0).tBand_Group_Ch, eepData)

                'Band B
                Read_Resource(E_LDX_CH_PLAN_B_LOC_5_6, strResource)
                Conv_Str2EEPROM_Data(EEPROM_SIZE_V2, eepData, strResource)
                Make_Channel_Plan_Data(tMyInfo.tDest(1).tBand_Group_Ch, eepData)

                'Hoped EEPROM Page
                Read_Resource(E_LDX_HOPED_EEP_PAGE_LOC_5_6, strResource)
                Conv_Str2EEPROM_Data(EEPROM_SIZE_V2, eepData, strResource)
                Make_Channel_Plan_Data(tMyInfo.tDest(2).tBand_Group_Ch, eepData)

            Case E_LOCATION.CHN_3LD
                'Band A
                Read_Resource(E_LDX_CH_PLAN_A_LOC_7_to_9, strResource)
                Conv_Str2EEPROM_Data(EEPROM_SIZE_V2, eepData, strResource)
                Make_Channel_Plan_Data(tMyInfo.tDest(0).tBand_Group_Ch, eepData)

                'Band B
                Read_Resource(E_LDX_CH_PLAN_B_LOC_7_to_9, strResource)
                Conv_Str2EEPROM_Data(EEPROM_SIZE_V2, eepData, strResource)
                Make_Channel_Plan_Data(tMyInfo.tDest(1).tBand_Group_Ch, eepData)

                'Band C
                Read_Resource(E_LDX_CH_PLAN_C_LOC_7_to_9, strResource)
                Conv_Str2EEPROM_Data(EEPROM_SIZE_V2, eepData, strResource)
                Make_Channel_Plan_Data(tMyInfo.tDest(2).tBand_Group_Ch, eepData)

                'Hoped EEPROM Page
                Read_Resource(E_LDX_HOPED_EEP_PAGE_LOC_7_to_9, strResource)
                Conv_Str2EEPROM_Data(EEPROM_SIZE_V2, eepData, strResource)
                Make_Channel_Plan_Data(tMyInfo.tDest(3).tBand_Group_Ch, eepData)

            Case E_LOCATION.EUR_1LD
                'Band A
                Read_Resource(E_LDX_CH_PLAN_A_LOC_10, strResource)
                Conv_Str2EEPROM_Data(EEPROM_SIZE_V2, eepData, strResource)
                Make_Channel_Plan_Data(tMyInfo.tDest(0).tBand_Group_Ch, eepData)

            Case Else
        End Select
    End Sub


    ''' <summary>
    ''' Remaining pages per V1 parameter block are the record count minus the top page
    ''' GetNextBandBlockTopPage(0, ...) returns. For example, 128 records with a top page of 100
    ''' leave 28. ldIndex turns the location into a zero-based table index by subtracting 1.
    ''' </summary>
    Public Sub SetRemainEepPageNumForV1()
        Dim strResource As String = ""
        Dim eepData() As T_EEPROM_DATA = Nothing
        Dim topPageNum_NextBandBlock As Integer
        Dim ldIndex As Integer = IniFileData.location - 1

        Select Case IniFileData.location
            Case E_LOCATION.TWN_4LD
                ' TWN fills two entries, KOR three and CHN four, so Loc_CHPlanKind_V1_Table must
                ' give at least that many for each location or the indexing below fails.
                ReDim tMyInfo.eeprom_v1(Loc_CHPlanKind_V1_Table(ldIndex) - 1)
                Call Read_Resource(E_LDX_WLAN_PARA_A_LOC_1_4, strResource)
                Call Conv_Str2EEPROM_Data(EEPROM_SIZE_V1, eepData, strResource)
                topPageNum_NextBandBlock = GetNextBandBlockTopPage(0, eepData)   'index0:Band A index1:Band B index2:Band c index3:Band D index4:Hoped Page Number
                tMyInfo.eeprom_v1(0).remainEepPageNum = eepData.Length - topPageNum_NextBandBlock

                Call Read_Resource(E_LDX_WLAN_PARA_B_LOC_1_4, strResource)
                Call Conv_Str2EEPROM_Data(EEPROM_SIZE_V1, eepData, strResource)
                topPageNum_NextBandBlock = GetNextBandBlockTopPage(0, eepData)   'index0:Band A index1:Band B index2:Band c index3:Band D index4:Hoped Page Number
                tMyInfo.eeprom_v1(1).remainEepPageNum = eepData.Length - topPageNum_NextBandBlock

            Case E_LOCATION.KOR_2LD
                ReDim tMyInfo.eeprom_v1(Loc_CHPlanKind_V1_Table(ldIndex) - 1)
                Call Read_Resource(E_LDX_WLAN_PARA_A_LOC_5_6, strResource)
                Call Conv_Str2EEPROM_Data(EEPROM_SIZE_V1, eepData, strResource)
                topPageNum_NextBandBlock = GetNextBandBlockTopPage(0, eepData)   'index0:Band A index1:Band B index2:Hoped Page Number
                tMyInfo.eeprom_v1(0).remainEepPageNum = eepData.Length - topPageNum_NextBandBlock

                Call Read_Resource(E_LDX_WLAN_PARA_B_LOC_5_6, strResource)
                Call Conv_Str2EEPROM_Data(EEPROM_SIZE_V1, eepData, strResource)
                topPageNum_NextBandBlock = GetNextBandBlockTopPage(0, eepData)   'index0:Band A index1:Band B index2:Hoped Page Number
                tMyInfo.eeprom_v1(1).remainEepPageNum = eepData.Length - topPageNum_NextBandBlock

                ' KOR's third entry comes from a type-specific resource instead of a band
                ' parameter resource.
                Call Read_Resource(TYPE_U4250_V1, strResource)
                Call Conv_Str2EEPROM_Data(EEPROM_SIZE_V1, eepData, strResource)
                topPageNum_NextBandBlock = GetNextBandBlockTopPage(0, eepData)
                tMyInfo.eeprom_v1(2).remainEepPageNum = eepData.Length - topPageNum_NextBandBlock

            Case E_LOCATION.CHN_3LD
                ReDim tMyInfo.eeprom_v1(Loc_CHPlanKind_V1_Table(ldIndex) - 1)
                Call Read_Resource(E_LDX_WLAN_PARA_A_LOC_7_to_9, strResource)
                Call Conv_Str2EEPROM_Data(EEPROM_SIZE_V1, eepData, strResource)
                topPageNum_NextBandBlock = GetNextBandBlockTopPage(0, eepData)   'index0:Band A index1:Band B index2:Band c index3:Hoped Page Number
                tMyInfo.eeprom_v1(0).remainEepPageNum = eepData.Length - topPageNum_NextBandBlock

                Call Read_Resource(E_LDX_WLAN_PARA_B_LOC_7_to_9, strResource)
                Call Conv_Str2EEPROM_Data(EEPROM_SIZE_V1, eepData, strResource)
                topPageNum_NextBandBlock = GetNextBandBlockTopPage(0, eepData)   'index0:Band A index1:Band B index2:Band c index3:Hoped Page Number
                tMyInfo.eeprom_v1(1).remainEepPageNum = eepData.Length - topPageNum_NextBandBlock

                Call Read_Resource(E_LDX_WLAN_PARA_C_LOC_7_to_9, strResource)
                Call Conv_Str2EEPROM_Data(EEPROM_SIZE_V1, eepData, strResource)
                topPageNum_NextBandBlock = GetNextBandBlockTopPage(0, eepData)
                tMyInfo.eeprom_v1(2).remainEepPageNum = eepData.Length - topPageNum_NextBandBlock

                Call Read_Resource(TYPE_CE6267_V1, strResource)
                Call Conv_Str2EEPROM_Data(EEPROM_SIZE_V1, eepData, strResource)
                topPageNum_NextBandBlock = GetNextBandBlockTopPage(0, eepData)   'index0:Band A index1:Band B index2:Band c index3:Hoped Page Number
                tMyInfo.eeprom_v1(3).remainEepPageNum = eepData.Length - topPageNum_NextBandBlock

            Case E_LOCATION.EUR_1LD
                ' EUR has no V1 data, so eeprom_v1 is set to Nothing and anything reading it must
                ' allow for that.
                tMyInfo.eeprom_v1 = Nothing

            Case Else
        End Select
    End Sub

    Public Sub ControlTitle_ProgressBar(ByVal strTitle As String)
        Form_ProgressBar.Text = strTitle
    End Sub

    Public Sub ControlLabel_ProgressBar(ByVal strMsg As String)
        Form_ProgressBar.Lbl_Progress.Text = strMsg
    End Sub

    ''' <summary>
    ''' Value must lie between ProgressBar1.Minimum and Maximum, or WinForms raises
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub ControlProgressValue(ByVal intVal As Integer)
        Form_ProgressBar.ProgressBar1.Value = intVal
    End Sub

    ''' <summary>
    ''' Any value outside the enum leaves the style unchanged.
    ''' </summary>
    Public Sub ControlProgressStyle(ByVal eStyle As E_PROGRESS_STYLE)
        With Form_ProgressBar
            Select Case eStyle
                Case E_PROGRESS_STYLE.BLOCKS
                    .ProgressBar1.Style = ProgressBarStyle.Blocks
                Case E_PROGRESS_STYLE.CONTINUOUTS
                    .ProgressBar1.Style = ProgressBarStyle.Continuous
                Case E_PROGRESS_STYLE.MARQUEE
                    .ProgressBar1.Style = ProgressBarStyle.Marquee
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Result = finished items (totalStep * currentNum) + the current item's share. Erase and write
    ''' give the write sub-step the first half of the item and the verify read the second half. Read
    ''' uses the whole step. Example: totalStep 10, currentNum 3, a write job, read sub-step 5 of 20
    ''' → 5*0.25 + 30 + 5 = 36.25 → 36. Any combination not listed, including OPE_NONE, returns 0.
    ''' </summary>
    Public Function GetProgessValue(ByVal subOpe As E_SUB_PROGRESS, _
            ByVal subCurNum As Integer, _
            ByVal subTotalNum As Integer _
        ) As Integer
        Dim intRet As Integer = 0
        Dim dblIncrVal As Double
        Dim dblFixedVal As Double
        Dim dblSubTotalStep As Double
        Dim intFixedIncrVal As Integer
        Const ERASE_SUB_TOTAL_OPE_NUM As Double = 2
        Const WRITE_SUB_TOTAL_OPE_NUM As Double = 2
        Const READ_SUB_TOTAL_OPE_NUM  As Double = 1
        ' Multiplied by the half-step, these place the verify half after the write half within one
        ' item.
        Const SUB_OPE_ORDER_CURRENT   As Double = 0     'Spec definition order
        Const SUB_OPE_ORDER_VERIFY    As Double = 1     'Spec definition order

        ' Any runtime error returns 0. For example, subTotalNum 0 makes the ratio infinite or NaN,
        ' and converting that to Integer overflows.
        On Error GoTo L1

        Select Case tProgress.operation
            Case E_PROGRESS.OPE_ERASE
                Select Case subOpe
                    Case E_SUB_PROGRESS.OPE_WRITE
                        dblSubTotalStep = tProgress.totalStep / ERASE_SUB_TOTAL_OPE_NUM
                        dblIncrVal = dblSubTotalStep * (subCurNum / subTotalNum)
                        ' Assigning to an Integer rounds here, before the sum: totalStep 2.5 with
                        ' currentNum 1 gives 2, by banker's rounding.
                        intFixedIncrVal = tProgress.totalStep * tProgress.currentNum
                        dblFixedVal = dblSubTotalStep * SUB_OPE_ORDER_CURRENT
                        intRet = dblIncrVal + intFixedIncrVal + dblFixedVal

                    Case E_SUB_PROGRESS.OPE_READ
                        dblSubTotalStep = tProgress.totalStep / ERASE_SUB_TOTAL_OPE_NUM
                        dblIncrVal = dblSubTotalStep * (subCurNum / subTotalNum)
                        intFixedIncrVal = tProgress.totalStep * tProgress.currentNum
                        dblFixedVal = dblSubTotalStep * SUB_OPE_ORDER_VERIFY
                        intRet = dblIncrVal + intFixedIncrVal + dblFixedVal
                End Select

            Case E_PROGRESS.OPE_WRITE
                Select Case subOpe
                    Case E_SUB_PROGRESS.OPE_WRITE
                        dblSubTotalStep = tProgress.totalStep / WRITE_SUB_TOTAL_OPE_NUM
                        dblIncrVal = dblSubTotalStep * (subCurNum / subTotalNum)
                        intFixedIncrVal = tProgress.totalStep * tProgress.currentNum
                        dblFixedVal = dblSubTotalStep * SUB_OPE_ORDER_CURRENT
                        intRet = dblIncrVal + intFixedIncrVal + dblFixedVal

                    Case E_SUB_PROGRESS.OPE_READ
                        dblSubTotalStep = tProgress.totalStep / WRITE_SUB_TOTAL_OPE_NUM
                        dblIncrVal = dblSubTotalStep * (subCurNum / subTotalNum)
                        intFixedIncrVal = tProgress.totalStep * tProgress.currentNum
                        dblFixedVal = dblSubTotalStep * SUB_OPE_ORDER_VERIFY
                        intRet = dblIncrVal + intFixedIncrVal + dblFixedVal
                End Select

            Case E_PROGRESS.OPE_READ
                Select Case subOpe
                    Case E_SUB_PROGRESS.OPE_READ
                        dblSubTotalStep = tProgress.totalStep
                        dblIncrVal = dblSubTotalStep * (subCurNum / subTotalNum)
                        intFixedIncrVal = tProgress.totalStep * tProgress.currentNum
                        dblFixedVal = dblSubTotalStep * SUB_OPE_ORDER_CURRENT
                        intRet = dblIncrVal + intFixedIncrVal + dblFixedVal
                    Case Else
                        'Nothing
                End Select

            Case Else
                'Nothing
        End Select

        GetProgessValue = intRet
        Exit Function
L1:
        GetProgessValue = 0
    End Function

End Module
