' Writes prepared channel-plan EEPROM images to the devices queued for writing, first over USB
' serial ports and then over Ethernet, and decides for each device whether its destination's
' custom settings allow the write. Write_Job builds one image per needed channel-plan kind into
' tAryEepRom and may ask the user to confirm. It then walks the USB and Ethernet device lists,
' recording one outcome per device in tResult and updating the shared tProgress state.
' CheckCustomSettingAbleToWrite runs for each device before any data is sent; it reads destination
' settings from tMyInfo.tDest and passes the detailed check to subCheckCustomSettingAbleToWrite.
' Devices must already be in tMyInfo and IniFileData.location must be set before Write_Job runs.
Imports TelsaZo.Mod_Define

Partial Module Mod_Top

#Region "******** Pubilc Method ********"

    ''' <summary>
    ''' Returns OK only if no device failed. A device failure sets NG, but the loops still go on to
    ''' the remaining devices. A cancel at the confirm dialog returns BREAK before anything is sent.
    ''' </summary>
    Public Function Write_Job() As E_WRITE_RET
        On Error GoTo ErrTrap
        ' Each writeChKindIndex array runs parallel to its writeIndex array: index k of writeIndex
        ' is the device's position in tMyInfo.tComUSB or tComEther, and index k of
        ' writeChKindIndex is read later as that device's channel-plan kind.
        Dim writeChKindIndex_usb() As E_CH_PLAN_KIND_INDEX = Nothing
        Dim writeIndex_usb() As Integer = Nothing

        Dim writeChKindIndex_ether() As E_CH_PLAN_KIND_INDEX = Nothing
        Dim writeIndex_ether() As Integer = Nothing

        Dim usbCnt As Integer
        Dim etherCnt As Integer

        ' Both arrays hold one flag per channel-plan kind for the current location.
        ' Loc_CHPlanKind_Table is indexed with location - 1, so location counts from 1. For
        ' example, a table value of 5 gives flags 0..4.
        Dim customSetting_Made_Usb(CInt(Loc_CHPlanKind_Table(IniFileData.location - 1)) - 1) As Boolean
        Dim customSetting_Made_Ether(CInt(Loc_CHPlanKind_Table(IniFileData.location - 1)) - 1) As Boolean

        Dim i As Integer

        Write_Job = E_WRITE_RET.OK
        ' bcode starts at &HFF and is handed to SubSendReadBandCode and then to the custom-setting
        ' check for each USB device.
        Dim bcode As Byte = &HFF
        Dim strProgress As String
        Dim strDevice As String
        Dim chplanNum As Integer = CInt(Loc_CHPlanKind_Table(IniFileData.location - 1))

        ' ReDim without Preserve discards images from an earlier run, so only the kinds built
        ' below hold data for this job.
        ReDim tAryEepRom(chplanNum - 1)

        If tMyInfo.tComUSB Is Nothing Then
            usbCnt = 0
        Else
            ' Only entries whose enabled value is 2 are queued. Both arrays grow together so index
            ' usbCnt refers to the same device in each. This loop sizes writeChKindIndex_usb but
            ' does not set its entries.
            For i = 0 To UBound(tMyInfo.tComUSB)
                If tMyInfo.tComUSB(i).enabled = 2 Then
                    ReDim Preserve writeChKindIndex_usb(usbCnt)
                    ReDim Preserve writeIndex_usb(usbCnt)
                    writeIndex_usb(usbCnt) = i
                    usbCnt += 1
                End If
            Next i
        End If

        If tMyInfo.tComEther Is Nothing Then
            etherCnt = 0
        Else
            ' Ethernet devices are queued the same way, with their own counter and parallel
            ' arrays.
            For i = 0 To UBound(tMyInfo.tComEther)
                If tMyInfo.tComEther(i).enabled = 2 Then
                    ReDim Preserve writeChKindIndex_ether(etherCnt)
                    ReDim Preserve writeIndex_ether(etherCnt)
                    writeIndex_ether(etherCnt) = i
                    etherCnt += 1
                End If
            Next i
        End If

        ' USB outcomes occupy slots 0..usbCnt-1 and Ethernet outcomes follow from usbCnt. With no
        ' devices queued, ReDim to -1 leaves an empty array.
        ReDim tResult(usbCnt + etherCnt - 1)

        ' getWRKind_and_WRIndex receives the queued USB positions together with the flag and kind
        ' arrays. The loop after it reads customSetting_Made_Usb to choose which images to build.
        getWRKind_and_WRIndex(E_COMTYPE.USB, writeIndex_usb, customSetting_Made_Usb, writeChKindIndex_usb, usbCnt, tMyInfo.tComUSB, tMyInfo.tComEther)

        ' Builds one image per flagged kind. A failed build only shows a critical message:
        ' Write_Job's return value is not changed, and later kinds are still built.
        For i = 0 To UBound(customSetting_Made_Usb)
            If customSetting_Made_Usb(i) = True Then
                Select Case IniFileData.location
                    Case E_LOCATION.JAPAN
                        Select Case i
                            ' In Japan the two combined V3 kinds use the 72 MHz N-band-block
                            ' builder; every other kind, and every other location, uses
                            ' make_EEPROM_Data_New. Continue For only moves on to the next kind,
                            ' which is where falling through would also lead.
                            Case E_CH_PLAN_KIND_INDEX.WL_WM_WH_V3, E_CH_PLAN_KIND_INDEX.WH_JB_J1_2G_V3
                                If make_EEPROM_Data_New_72MHz_NBandBlock(CType(i, E_CH_PLAN_KIND_INDEX)) <> (True) Then
                                    SubMsg(E_MSG_INDEX.ERR_CRITICAL, "", "Make EEP ROM")
                                    Continue For
                                End If
                            Case Else
                                If make_EEPROM_Data_New(CType(i, E_CH_PLAN_KIND_INDEX)) <> True Then
                                    SubMsg(E_MSG_INDEX.ERR_CRITICAL, "", "Make EEP ROM")
                                End If
                        End Select
                    Case Else
                        If make_EEPROM_Data_New(CType(i, E_CH_PLAN_KIND_INDEX)) <> True Then
                            SubMsg(E_MSG_INDEX.ERR_CRITICAL, "", "Make EEP ROM")
                        End If
                End Select
            End If
        Next i

        getWRKind_and_WRIndex(E_COMTYPE.ETHERNET, writeIndex_ether, customSetting_Made_Ether, writeChKindIndex_ether, etherCnt, tMyInfo.tComUSB, tMyInfo.tComEther)

        ' A kind already flagged for USB was built in the loop above, so this loop builds only the
        ' kinds that Ethernet alone needs. Each kind is therefore built at most once per job.
        For i = 0 To UBound(customSetting_Made_Ether)
            If customSetting_Made_Usb(i) = False And customSetting_Made_Ether(i) = True Then
                Select Case IniFileData.location
                    Case E_LOCATION.JAPAN
                        Select Case i
                            Case E_CH_PLAN_KIND_INDEX.WL_WM_WH_V3, E_CH_PLAN_KIND_INDEX.WH_JB_J1_2G_V3
                                If make_EEPROM_Data_New_72MHz_NBandBlock(CType(i, E_CH_PLAN_KIND_INDEX)) <> True Then
                                    SubMsg(E_MSG_INDEX.ERR_CRITICAL, "", "Make EEP ROM")
                                    Continue For
                                End If
                            Case Else
                                If make_EEPROM_Data_New(CType(i, E_CH_PLAN_KIND_INDEX)) <> True Then
                                    SubMsg(E_MSG_INDEX.ERR_CRITICAL, "", "Make EEP ROM")
                                End If
                        End Select
                    Case Else
                        If make_EEPROM_Data_New(CType(i, E_CH_PLAN_KIND_INDEX)) <> True Then
                            SubMsg(E_MSG_INDEX.ERR_CRITICAL, "", "Make EEP ROM")
                        End If
                End Select
            End If
        Next i

        ' PreConfirmEvent is reset to NONE before the modal dialog, so the result read afterwards
        ' reflects this dialog only. The progress bar is hidden while the dialog is open and shown
        ' again when the job continues.
        If IsShowConfirmDialog(writeChKindIndex_usb, writeIndex_usb, writeChKindIndex_ether, writeIndex_ether) = True Then
            Form_ProgressBar.Visible = False
            PreConfirmEvent = E_CONFIRM_EVENT.NONE
            Form_Preconfirm.ShowDialog()
            If PreConfirmEvent = E_CONFIRM_EVENT.BREAK Then
                Write_Job = E_WRITE_RET.BREAK
                Exit Function
            Else
                Form_ProgressBar.Visible = True
            End If
        End If

#Region "**** Now writing via USB. ****"

        'Start Now writing USB 
        Mod_ProgressBar.ControlProgressValue(0)
        ' totalStep is each device's share of the bar; for example, 4 devices give 100 / 4 = 25.
        ' currentNum counts across both loops, USB devices first.
        tProgress.operation = E_PROGRESS.OPE_WRITE
        tProgress.totalNum = usbCnt + etherCnt
        tProgress.totalStep = 100 / tProgress.totalNum

        If usbCnt > 0 Then
            strProgress = "Now writing custom setting...  "
            For i = 0 To usbCnt - 1
                tProgress.currentNum = i
                Mod_ProgressBar.ControlLabel_ProgressBar(strProgress & "( " & (i + 1).ToString() & " / " & (usbCnt + etherCnt).ToString() & " )" + ControlChars.NewLine &
                                                         tMyInfo.tComUSB(writeIndex_usb(i)).strModelKind & "(" & tMyInfo.tComUSB(writeIndex_usb(i)).strCOMName & ")")

                strDevice = tMyInfo.tComUSB(writeIndex_usb(i)).strModelKind + "(" + tMyInfo.tComUSB(writeIndex_usb(i)).strCOMName + ")"

                ' Each USB device goes through these steps in order: open port, reconfirm
                ' destination, read band code, custom-setting check, write the image for the
                ' device's kind, reset the main CPU. The first failing step decides the result
                ' code, and the remaining steps are skipped.
                If Mod_SerialPort.OpenComPort(tMyInfo.tComUSB(writeIndex_usb(i)).strCOMName) = True Then
                    '===== ReConfirm Target Model =====
                    Select Case reConfirmDestinationForUSB(writeIndex_usb(i))
                        '===== ReConfirm Target Model is OK =====
                        Case E_DEST_CHECK.OK
                            ' A failed band-code read is recorded as ERR_WRITE, a refusal from the
                            ' custom-setting check as ERR_CON_CHECK, and a failed reset after a
                            ' successful write as ERR_RESET.
                            If Mod_CommandUSB.SubSendReadBandCode(tMyInfo.tComUSB(writeIndex_usb(i)).modelTypeIndex, bcode) = Mod_CommandUSB.E_RET_USB.OK Then
                                If CheckCustomSettingAbleToWrite(writeChKindIndex_usb(i), tMyInfo.tComUSB(writeIndex_usb(i)).modelTypeIndex, bcode) Then
                                    ' The image sent is the one built earlier for this device's
                                    ' channel-plan kind, indexed in tAryEepRom by that kind.
                                    If Mod_CommandUSB.SubWriteChannelPlan(tAryEepRom(writeChKindIndex_usb(i)).tEepRom,
                                                                          tMyInfo.tComUSB(writeIndex_usb(i)).modelTypeIndex) Then

                                        If Mod_CommandUSB.SubResetMainCPU(tMyInfo.tComUSB(writeIndex_usb(i)).strCOMName) Then
                                            tResult(i).result = CInt(E_RESULT.SUCCESS)
                                            tResult(i).device = strDevice
                                        Else
                                            tResult(i).result = CInt(E_RESULT.ERR_RESET)
                                            tResult(i).device = strDevice
                                            Write_Job = E_WRITE_RET.NG
                                        End If
                                    Else
                                        tResult(i).result = CInt(E_RESULT.ERR_WRITE)
                                        tResult(i).device = strDevice
                                        Write_Job = E_WRITE_RET.NG
                                    End If

                                Else
                                    tResult(i).result = CInt(E_RESULT.ERR_CON_CHECK)
                                    tResult(i).device = strDevice
                                    Write_Job = E_WRITE_RET.NG
                                End If
                            Else
                                '===== Failed to get band code. =====
                                tResult(i).result = CInt(E_RESULT.ERR_WRITE)
                                tResult(i).device = strDevice
                                Write_Job = E_WRITE_RET.NG
                            End If
                            '===== ReConfirm Target Model has comm error =====
                        Case E_DEST_CHECK.ERR_COMM_ERROR
                            ' A communication error while reconfirming the destination is reported
                            ' as a write failure. A destination mismatch gets its own code,
                            ' ERR_DEST_UNMATCH.
                            tResult(i).result = CInt(E_RESULT.ERR_WRITE)
                            tResult(i).device = strDevice
                            Write_Job = E_WRITE_RET.NG
                            '===== ReConfirm Target Model has unmatch Model =====
                        Case E_DEST_CHECK.ERR_DEST_UNMATCH
                            tResult(i).result = CInt(E_RESULT.ERR_DEST_UNMATCH)
                            tResult(i).device = strDevice
                            Write_Job = E_WRITE_RET.NG
                    End Select
                Else
                    tResult(i).result = E_RESULT.ERR_WRITE
                    tResult(i).device = strDevice
                    Write_Job = E_WRITE_RET.NG
                End If
                ' The port is closed after every device, including one whose port failed to open,
                ' so the next device starts with no port held.
                Mod_SerialPort.CloseComPort()
            Next i
        End If
#End Region
#Region "**** Now writing via Ether. ****"
        'Start Now writing Ethernet 
        bcode = &H0

        ' Ethernet devices never read a band code. bcode is set to 0 just before this loop, so
        ' CheckCustomSettingAbleToWrite receives 0 for every Ethernet device.
        If etherCnt > 0 Then
            strProgress = "Now writing custom setting...  "
            For i = 0 To etherCnt - 1
                ' isConnected starts as False on each pass, so DisconnectTarget is called only for
                ' a device that connected during that pass.
                Dim isConnected As Boolean = False
                Dim portnumber As Integer

                tProgress.currentNum = usbCnt + i
                Mod_ProgressBar.ControlLabel_ProgressBar(strProgress & "( " & (usbCnt + i + 1).ToString() & " / " & (usbCnt + etherCnt).ToString() & " )" + ControlChars.NewLine &
                                                         tMyInfo.tComEther(writeIndex_ether(i)).strModelKind & "(" & tMyInfo.tComEther(writeIndex_ether(i)).strIP & ")")

                strDevice = tMyInfo.tComEther(writeIndex_ether(i)).strModelKind +
                            "(" + tMyInfo.tComEther(writeIndex_ether(i)).strIP + ")"

                ' The boot port depends on the model, and only these four models select one.
                Select Case tMyInfo.tComEther(writeIndex_ether(i)).modelTypeIndex
                    Case E_MODEL_TYPE_INDEX.DWR_R01D
                        portnumber = TCP_BOOT_R01D_DEST_PORT
                    Case E_MODEL_TYPE_INDEX.DWR_R02D
                        portnumber = TCP_BOOT_R02D_DEST_PORT
                    Case E_MODEL_TYPE_INDEX.DWR_R02DN
                        portnumber = TCP_BOOT_R02DN_DEST_PORT
                    Case E_MODEL_TYPE_INDEX.DWR_P01DN_ETHER
                        portnumber = TCP_BOOT_P01DN_DEST_PORT
                End Select

                'Check the Target model
                Select Case reConfirmDestinationForEther(writeIndex_ether(i))

                    '===== ReConfirm Target Model is OK =====
                    Case E_DEST_CHECK.OK
                        '=== Connect to Target
                        If ConnectTarget(tMyInfo.tComEther(writeIndex_ether(i)).ipAdr, portnumber) = True Then
                            ' After connecting, the steps are the custom-setting check,
                            ' BootEntryJob on the same address and port, writing the kind's image,
                            ' and RebootJob. A failed BootEntryJob is recorded as ERR_RESET, and a
                            ' failed connection as ERR_WRITE.
                            isConnected = True
                            If CheckCustomSettingAbleToWrite(writeChKindIndex_ether(i), tMyInfo.tComEther(writeIndex_ether(i)).modelTypeIndex, bcode) Then
                                If BootEntryJob(tMyInfo.tComEther(writeIndex_ether(i)).ipAdr, portnumber) Then

                                    If Write_Ch_Plan_Ether(tAryEepRom(writeChKindIndex_ether(i)).tEepRom) Then
                                        If Mod_CommandEthernet.RebootJob() Then
                                            ' Ethernet outcomes are stored after the USB ones, at
                                            ' slot usbCnt + i.
                                            tResult(usbCnt + i).result = CInt(E_RESULT.SUCCESS)
                                            tResult(usbCnt + i).device = strDevice
                                        Else
                                            tResult(usbCnt + i).result = CInt(E_RESULT.ERR_RESET)
                                            tResult(usbCnt + i).device = strDevice
                                            Write_Job = E_WRITE_RET.NG
                                        End If
                                    Else
                                        tResult(usbCnt + i).result = CInt(E_RESULT.ERR_WRITE)
                                        tResult(usbCnt + i).device = strDevice
                                        Write_Job = E_WRITE_RET.NG
                                    End If
                                Else
                                    tResult(usbCnt + i).result = E_RESULT.ERR_RESET
                                    tResult(usbCnt + i).device = strDevice
                                    Write_Job = E_WRITE_RET.NG
                                End If
                            Else
                                tResult(usbCnt + i).result = CInt(E_RESULT.ERR_CON_CHECK)
                                tResult(usbCnt + i).device = strDevice
                                Write_Job = E_WRITE_RET.NG
                            End If

                        Else
                            tResult(usbCnt + i).result = CInt(E_RESULT.ERR_WRITE)
                            tResult(usbCnt + i).device = strDevice
                            Write_Job = E_WRITE_RET.NG
                        End If
                        '===== ReConfirm Target Model has comm error =====
                    Case E_DEST_CHECK.ERR_COMM_ERROR
                        tResult(usbCnt + i).result = E_RESULT.ERR_WRITE
                        tResult(usbCnt + i).device = strDevice
                        Write_Job = E_WRITE_RET.NG

                    Case E_DEST_CHECK.ERR_DEST_UNMATCH
                        tResult(usbCnt + i).result = E_RESULT.ERR_DEST_UNMATCH
                        tResult(usbCnt + i).device = strDevice
                        Write_Job = E_WRITE_RET.NG

                End Select
                'Disconnection

                If isConnected = True Then
                    Mod_Ethernet.DisconnectTarget()
                End If
            Next i
        End If

#End Region

        Exit Function

ErrTrap:
        ' An error ends the job as failed, with the port or connection it had open closed.
        Mod_SerialPort.CloseComPort()
        Mod_Ethernet.DisconnectTarget()
        ' Outcomes already stored in tResult keep their values. Slots for devices not yet reached
        ' keep the defaults given by the ReDim above.
        Write_Job = E_WRITE_RET.NG
        Exit Function
    End Function

#End Region

    '
    '【機能】customSetting wrote or not?
    '【引数】E_CH_PLAN_KIND_INDEX eChpIndex, E_MODEL_TYPE_INDEX eModelIndex
    '【戻値】True   Able to customSetting
    '        False  Unable to customSetting
    '【備考】
    '
    Public Function CheckCustomSettingAbleToWrite(eChpIndex As E_CH_PLAN_KIND_INDEX, eModelIndex As E_MODEL_TYPE_INDEX, bandCode As Byte) As Boolean
        ' The destination data is gathered first, then the model decides the test. DWR_S01D checks
        ' a band-code-dependent range of TV band entries, DWR_R02DN checks the three destinations
        ' of a combined kind, and other models use a location- and kind-specific set of entries.
        ' Any runtime error ends in False.
        On Error GoTo ErrTrap
        Dim localNum As Integer = CInt(IniFileData.location)

        '---- Chage Point - After 2018-12-12 ----
        Dim isWriteChanpalPlanAbleNG As Boolean = False
        Dim isWriteChanpalPlanAbleOK As Boolean = False

        Dim ret As Boolean = False
        ' These three slots describe the three destinations of a combined Japanese V3 kind. Slot k
        ' holds the destination index, custom type, TV band count and the V2 kind used for that
        ' slot's own check. Only the two V3 kinds in Japan fill them.
        Dim isAbleToChanpalPlan(2) As Boolean
        Dim eSimukeInd(2) As E_SIMUKE_INDEX
        Dim customTypeSimuke(2) As Byte
        Dim tvChannelNum(2) As Byte
        Dim bUnused(2) As Boolean

        Dim writeChKindBase(2) As E_CH_PLAN_KIND_INDEX
        Dim locVal As E_MAKE_BAND

        Dim loop1 As Integer
        Dim loop2 As Integer
        '------------------------------------

        Dim eSimukeIndex As E_SIMUKE_INDEX
        ' These hold the values of a single destination, used by the DWR_S01D branch and by the
        ' branch for other models.
        Dim customType As Byte
        Dim tvChannelLen As Byte
        Dim startIndex As Integer
        Dim endIndex As Integer
        Dim custom_ch_ind As Integer
        Dim groupNum As Integer


        Dim ret_unused As Boolean
        Dim ret_custom As Boolean

        '---- Chage Point - After 2018-12-12 ----
        Select Case localNum
            Case E_LOCATION.JAPAN
                Select Case eChpIndex
                    ' WL_WM_WH_V3 splits into WL, WM and WH, checked as WL_V2, WM_V2 and WH_V2.
                    ' WH_JB_J1_2G_V3 splits into WH, JAB and J1_2G.
                    Case E_CH_PLAN_KIND_INDEX.WL_WM_WH_V3
                        eSimukeInd(0) = E_SIMUKE_INDEX.WL
                        customTypeSimuke(0) = tMyInfo.tDest(CType(eSimukeInd(0), Integer)).tUpdate.customType
                        tvChannelNum(0) = CByte(tMyInfo.tDest(CType(eSimukeInd(0), Integer)).tUpdate.tCS_TVBand.Length)
                        writeChKindBase(0) = E_CH_PLAN_KIND_INDEX.WL_V2

                        eSimukeInd(1) = E_SIMUKE_INDEX.WM
                        customTypeSimuke(1) = tMyInfo.tDest(CType(eSimukeInd(1), Integer)).tUpdate.customType
                        tvChannelNum(1) = CByte(tMyInfo.tDest(CType(eSimukeInd(1), Integer)).tUpdate.tCS_TVBand.Length)
                        writeChKindBase(1) = E_CH_PLAN_KIND_INDEX.WM_V2

                        eSimukeInd(2) = E_SIMUKE_INDEX.WH
                        customTypeSimuke(2) = tMyInfo.tDest(CType(eSimukeInd(2), Integer)).tUpdate.customType
                        tvChannelNum(2) = CByte(tMyInfo.tDest(CType(eSimukeInd(2), Integer)).tUpdate.tCS_TVBand.Length)
                        writeChKindBase(2) = E_CH_PLAN_KIND_INDEX.WH_V2
                    Case E_CH_PLAN_KIND_INDEX.WH_JB_J1_2G_V3
                        eSimukeInd(0) = E_SIMUKE_INDEX.WH
                        customTypeSimuke(0) = tMyInfo.tDest(CInt(eSimukeInd(0))).tUpdate.customType
                        tvChannelNum(0) = CByte(tMyInfo.tDest(CType(eSimukeInd(0), Integer)).tUpdate.tCS_TVBand.Length)
                        writeChKindBase(0) = E_CH_PLAN_KIND_INDEX.WH_V2

                        eSimukeInd(1) = E_SIMUKE_INDEX.JAB
                        customTypeSimuke(1) = tMyInfo.tDest(CInt(eSimukeInd(1))).tUpdate.customType
                        tvChannelNum(1) = CByte(tMyInfo.tDest(CType(eSimukeInd(1), Integer)).tUpdate.tCS_TVBand.Length)
                        writeChKindBase(1) = E_CH_PLAN_KIND_INDEX.JB_V2

                        eSimukeInd(2) = E_SIMUKE_INDEX.J1_2G
                        customTypeSimuke(2) = tMyInfo.tDest(CInt(eSimukeInd(2))).tUpdate.customType
                        tvChannelNum(2) = CByte(tMyInfo.tDest(CType(eSimukeInd(2), Integer)).tUpdate.tCS_TVBand.Length)
                        writeChKindBase(2) = E_CH_PLAN_KIND_INDEX.J1_2G_V2
                    Case Else
                        ' Any other kind maps to one destination through
                        ' getSimukeIndexFromCHPlanKindIndex.
                        eSimukeIndex = getSimukeIndexFromCHPlanKindIndex(eChpIndex)
                        customType = tMyInfo.tDest(CInt(eSimukeIndex)).tUpdate.customType
                        tvChannelLen = CByte(tMyInfo.tDest(CType(eSimukeIndex, Integer)).tUpdate.tCS_TVBand.Length)
                End Select
            Case Else
                eSimukeIndex = getSimukeIndexFromCHPlanKindIndex(eChpIndex)
                customType = tMyInfo.tDest(CInt(eSimukeIndex)).tUpdate.customType
                tvChannelLen = CByte(tMyInfo.tDest(CType(eSimukeIndex, Integer)).tUpdate.tCS_TVBand.Length)
        End Select

        '---- Check to write custom setting by model type  and band code----  
        Select Case eModelIndex
            Case E_MODEL_TYPE_INDEX.DWR_S01D
                ' The band code selects an inclusive range of tCS_TVBand entries to inspect. For
                ' example, 26 gives entries 4..7, 18 gives 4..6 and 3 gives entry 4 only.
                Select Case bandCode
                    Case 25
                        startIndex = 0
                        endIndex = 3
                    Case 26
                        startIndex = 4
                        endIndex = 7
                    Case 27
                        startIndex = 8
                        endIndex = 11
                    Case 17
                        startIndex = 0
                        endIndex = 3
                    Case 18
                        startIndex = 4
                        endIndex = 6
                    Case 19
                        startIndex = 8
                        endIndex = 11
                    Case 20
                        startIndex = 0
                        endIndex = 3
                    Case 21
                        startIndex = 4
                        endIndex = 7
                    Case 22
                        startIndex = 8
                        endIndex = 9
                    Case 33
                        startIndex = 0
                        endIndex = 2
                    Case 35
                        startIndex = 5
                        endIndex = 7
                    Case 3
                        startIndex = 4
                        endIndex = 4
                    Case Else
                        startIndex = 0
                        endIndex = 0
                End Select

                ' The pair (0, 0) comes only from Case Else. An unlisted band code therefore makes
                ' the destination count as unused, and the check returns False.
                If startIndex = 0 And endIndex = 0 Then
                    ret_unused = True
                Else
                    ' The scan stops at the first entry with useFlag 1. For example, with band
                    ' code 22, entry 8 unused and entry 9 in use, ret_unused ends False.
                    For custom_ch_ind = startIndex To endIndex
                        If tMyInfo.tDest(CInt(eSimukeIndex)).tUpdate.tCS_TVBand(custom_ch_ind).useFlag = 1 Then
                            ret_unused = False
                            Exit For
                        Else
                            ret_unused = True
                        End If
                    Next custom_ch_ind
                End If

                ' The decision runs in this order: unused gives False; custom type 0 gives True
                ' without any group check; otherwise at least one of the first groupNum groups
                ' must be enabled, and subCheckCustomSettingAbleToWrite gives the final answer. If
                ' groupNum is 0, the group loop does not run, the NG flag stays False, and
                ' subCheckCustomSettingAbleToWrite decides.
                If ret_unused = True Then
                    ret_custom = False
                ElseIf customType = 0 Then
                    ret_custom = True
                Else
                    groupNum = GetAbleToWriteCustomGroupNum(eChpIndex)

                    For custom_ch_ind = 0 To groupNum - 1
                        If tMyInfo.tDest(CInt(eSimukeIndex)).tUpdate.tCS_GPCH(custom_ch_ind).gpEnabled = E_TF_FLAG._TRUE Then
                            isWriteChanpalPlanAbleNG = False
                            Exit For
                        Else
                            isWriteChanpalPlanAbleNG = True
                        End If
                    Next custom_ch_ind

                    If isWriteChanpalPlanAbleNG = True Then
                        ret_custom = False
                    Else
                        ret_custom = subCheckCustomSettingAbleToWrite(eChpIndex, eModelIndex, bandCode)
                        Return ret_custom
                    End If
                End If
            Case E_MODEL_TYPE_INDEX.DWR_R02DN

                ' locVal records whether the kind is one of the combined Japanese V3 kinds. Each
                ' of those kinds gives one band rule for the slots below.
                Select Case localNum
                    Case E_LOCATION.JAPAN
                        Select Case eChpIndex
                            Case E_CH_PLAN_KIND_INDEX.WL_WM_WH_V3
                                '二局目
                                locVal = E_MAKE_BAND.WL_WM_WH
                            Case E_CH_PLAN_KIND_INDEX.WH_JB_J1_2G_V3
                                '二局目
                                locVal = E_MAKE_BAND.WH_B_1_2G
                            Case Else
                                locVal = E_MAKE_BAND.OTHERS
                        End Select
                    Case Else
                        locVal = E_MAKE_BAND.OTHERS
                End Select

                ' Each of the three destination slots is judged separately. isAbleToChanpalPlan(k)
                ' becomes True when slot k could be written.
                For loop1 = 0 To 2
                    isWriteChanpalPlanAbleOK = False
                    bUnused(loop1) = False
                    'NG条件がヒットしたら、LOOP終了
                    '未使用
                    '使用(1)
                    If locVal = E_MAKE_BAND.WH_B_1_2G And loop1 = 1 Then
                        'B,J1,2G
                        'カスタム名   Null
                        If tMyInfo.tDest(CInt(eSimukeInd(loop1))).tUpdate.customName Is Nothing Then
                            isWriteChanpalPlanAbleOK = True
                        Else
                            '2GHz帯固定(5)
                            If tMyInfo.tDest(CInt(eSimukeInd(loop1))).tUpdate.tCS_TVBand(4).useFlag = 1 Then
                                isWriteChanpalPlanAbleOK = True
                            Else
                                bUnused(loop1) = True
                            End If
                        End If
                    Else
                        ' The other slots pass if there is no custom name or if any TV band entry
                        ' is in use. If tvChannelNum(k) is 0, the loop does not run and bUnused(k)
                        ' stays False.
                        For loop2 = 0 To tvChannelNum(loop1) - 1
                            'カスタム名   Null
                            If tMyInfo.tDest(CInt(eSimukeInd(loop1))).tUpdate.customName Is Nothing Then
                                isWriteChanpalPlanAbleOK = True
                                Exit For
                            End If

                            '使用(1)
                            If tMyInfo.tDest(CInt(eSimukeInd(loop1))).tUpdate.tCS_TVBand(loop2).useFlag = 1 Then
                                isWriteChanpalPlanAbleOK = True
                                Exit For
                            Else
                                bUnused(loop1) = True
                            End If
                        Next loop2
                    End If

                    'NG条件にhitした場合、以降のチェックはSKIP
                    If isWriteChanpalPlanAbleOK = True Then
                        ' A pass clears bUnused. bUnused therefore ends True only when the destination
                        ' has a custom name and none of the checked entries is in use.
                        bUnused(loop1) = False
                    End If

                    If bUnused(loop1) = True Then
                        isAbleToChanpalPlan(loop1) = False
                    Else
                        'カスタムタイプ(0)
                        '「書込み可」を生成し、LOOPを抜ける
                        If customTypeSimuke(loop1) = 0 Then
                            isAbleToChanpalPlan(loop1) = True
                            Exit For
                        Else
                            'カスタムグループNUM取得
                            groupNum = CUSTOM_GP_NUM

                            'CustomGroup Loop-Count 
                            isWriteChanpalPlanAbleOK = False

                            'グループチャンネル制限(3)
                            For loop2 = 0 To groupNum - 1
                                If tMyInfo.tDest(CInt(eSimukeInd(loop1))).tUpdate.tCS_GPCH(loop2).gpEnabled = E_TF_FLAG._TRUE Then
                                    isWriteChanpalPlanAbleOK = True
                                    Exit For
                                Else
                                    isWriteChanpalPlanAbleNG = True
                                End If
                            Next loop2

                            ' NG is set True by each disabled group found before the first enabled
                            ' one, and it is cleared here when an enabled group was found. So
                            ' after a non-empty group loop, NG is True only when none of the
                            ' CUSTOM_GP_NUM groups is enabled.
                            If isWriteChanpalPlanAbleOK = True Then
                                isWriteChanpalPlanAbleNG = False
                            End If

                            ' A slot that passes the group test is checked as its
                            ' single-destination V2 kind, under the DWR_R01D model, with the
                            ' device's band code.
                            If isWriteChanpalPlanAbleNG = True Then
                                isAbleToChanpalPlan(loop1) = False
                            Else
                                'Customチェック
                                'Argument=>(1)Index (2)bCode
                                isAbleToChanpalPlan(loop1) = subCheckCustomSettingAbleToWrite(writeChKindBase(loop1), E_MODEL_TYPE_INDEX.DWR_R01D, bandCode)
                            End If
                        End If
                    End If
                Next loop1

                ' The result is True if any slot is writable. For example, slots (False, True,
                ' False) give True.
                If isAbleToChanpalPlan(0) = False And _
                    isAbleToChanpalPlan(1) = False And _
                    isAbleToChanpalPlan(2) = False Then
                    ret_custom = False
                Else
                    ret_custom = True
                End If
            Case Else
                '---- Chage Point - After 2018-12-12 ----
                Select Case localNum
                    ' In Japan, JB_V1 and JB_V2 check only TV band entry 4, and J34B_V1 checks
                    ' entries from 2 upward. Every other case checks all entries.
                    Case E_LOCATION.JAPAN
                        Select Case eChpIndex
                            Case E_CH_PLAN_KIND_INDEX.JB_V1, E_CH_PLAN_KIND_INDEX.JB_V2
                                locVal = E_MAKE_BAND.JB
                            Case E_CH_PLAN_KIND_INDEX.J34B_V1
                                locVal = E_MAKE_BAND.J34B
                            Case Else
                                locVal = E_MAKE_BAND.OTHERS
                        End Select
                    Case Else
                        locVal = E_MAKE_BAND.OTHERS
                End Select

                '---- Unused check ----
                Select Case locVal
                    Case E_MAKE_BAND.JB
                        If tMyInfo.tDest(CInt(eSimukeIndex)).tUpdate.tCS_TVBand(4).useFlag = 1 Then
                            ret_unused = False
                        Else
                            ret_unused = True
                        End If

                    Case E_MAKE_BAND.J34B
                        ' ret_unused starts False. When J34B has at most 2 entries, or OTHERS has
                        ' none, the loop does not run and the destination is not treated as
                        ' unused.
                        For custom_ch_ind = 2 To tvChannelLen - 1
                            If tMyInfo.tDest(CInt(eSimukeIndex)).tUpdate.tCS_TVBand(custom_ch_ind).useFlag = 1 Then
                                ret_unused = False
                                Exit For
                            Else
                                ret_unused = True
                            End If
                        Next custom_ch_ind
                    Case E_MAKE_BAND.OTHERS
                        For custom_ch_ind = 0 To tvChannelLen - 1
                            If tMyInfo.tDest(CInt(eSimukeIndex)).tUpdate.tCS_TVBand(custom_ch_ind).useFlag = 1 Then
                                ret_unused = False
                                Exit For
                            Else
                                ret_unused = True
                            End If
                        Next custom_ch_ind
                End Select

                ' Same decision order as the DWR_S01D branch: unused, then custom type 0, then at
                ' least one enabled group, then subCheckCustomSettingAbleToWrite.
                If ret_unused = True Then
                    ret_custom = False
                ElseIf customType = 0 Then
                    ret_custom = True
                Else
                    groupNum = GetAbleToWriteCustomGroupNum(eChpIndex)
                    For custom_ch_ind = 0 To groupNum - 1
                        If tMyInfo.tDest(CInt(eSimukeIndex)).tUpdate.tCS_GPCH(custom_ch_ind).gpEnabled = E_TF_FLAG._TRUE Then
                            isWriteChanpalPlanAbleNG = False
                            Exit For
                        Else
                            isWriteChanpalPlanAbleNG = True
                        End If
                    Next custom_ch_ind
                    If isWriteChanpalPlanAbleNG = True Then
                        ret_custom = False
                    Else
                        ret_custom = subCheckCustomSettingAbleToWrite(eChpIndex, eModelIndex, bandCode)
                        Return ret_custom
                    End If
                End If
        End Select

        Return ret_custom

ErrTrap:
        ' Any runtime error, such as an index beyond tCS_TVBand or tCS_GPCH, returns False.
        ' Write_Job then records the device as ERR_CON_CHECK.
        Return False

    End Function

End Module
