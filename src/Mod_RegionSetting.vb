''' <summary>
''' Moves the region choice between IniFileData and Form_RegionSetting. Load_RegionSetting_Job
''' copies location and selLocDisp onto four radio buttons and CB_work, and Btn_OK_RegionSetting_Job
''' reads them back. At start-up it sizes tDest, reads the channel file, saves the INI file and
''' loads the channel-plan data before showing Form_Top. From the menu it saves only what changed
''' and restarts the process when the region differs. selLocDisp is stored inverted: 0 when CB_work
''' is checked, 1 when not.
''' </summary>
Module Mod_RegionSetting

    ''' <summary>
    ''' Declared without a return type, so True or False comes back as Object. An unlisted location
    ''' leaves every radio button as designed, and so does any selLocDisp other than 0 or 1 for the
    ''' check box.
    ''' </summary>
    Public Function Load_RegionSetting_Job()
        On Error GoTo L0

        With Form_RegionSetting
            'Initialize
            Select Case IniFileData.location
                Case E_LOCATION.TWN_4LD
                    .RadioButton1.Checked = True
                Case E_LOCATION.KOR_2LD
                    .RadioButton2.Checked = True
                Case E_LOCATION.CHN_3LD
                    .RadioButton3.Checked = True
                Case E_LOCATION.EUR_1LD
                    .RadioButton4.Checked = True
                Case Else
            End Select

            Select Case IniFileData.selLocDisp
                Case 0
                    .CB_work.Checked = True
                Case 1
                    .CB_work.Checked = False
            End Select
        End With

        Load_RegionSetting_Job = True
        Exit Function
L0:
        Load_RegionSetting_Job = False
    End Function

    ''' <summary>
    ''' RegionSettingEvent 1 (start-up) applies the choice at once and reloads in this process. 2
    ''' (Option menu) asks first and restarts on a region change. Returns False on any error; at
    ''' start (1) an error ends the program instead.
    ''' </summary>
    Public Function Btn_OK_RegionSetting_Job()
        Dim radio As RadioButton
        Dim retCheck As Short
        Dim bChangeLD As Boolean = False
        Dim bChangeMode As Boolean = False

        On Error GoTo L2

        With Form_RegionSetting
            Select Case RegionSettingEvent
                'Start-up, from Load_Main_Job
                Case EVT_REGION_SETTING_INIT
                    ' Each control in Panel1 is treated as a RadioButton, so any other control
                    ' type there raises an error and jumps to L2.
                    For Each radio In .Panel1.Controls 'Panel1: Group box name 
                        If (radio.Checked = True) Then
                            Select Case radio.Name
                                Case "RadioButton1"
                                    IniFileData.location = E_LOCATION.TWN_4LD
                                Case "RadioButton2"
                                    IniFileData.location = E_LOCATION.KOR_2LD
                                Case "RadioButton3"
                                    IniFileData.location = E_LOCATION.CHN_3LD
                                Case "RadioButton4"
                                    IniFileData.location = E_LOCATION.EUR_1LD
                            End Select
                        End If
                    Next

                    Select Case .CB_work.Checked
                        Case False
                            IniFileData.selLocDisp = 1
                        Case True
                            IniFileData.selLocDisp = 0
                    End Select

                    'Read channel plan
                    ReDim tMyInfo.tDest(LDNum_Table(IniFileData.location - 1) - 1)
                    ' tDest is sized from LDNum_Table before the channel file is read; a read
                    ' failure ends the program through L2.
                    If (ReadTVChannelFile() = False) Then
                        GoTo L2
                    End If

                    ' The INI file is written only after the channel file reads successfully.
                    Call WriteIniFile(IniFileData)
                    Call IsFileExsist()
                    Call Load_ChannelPlan_Job()
                    Call SetRemainEepPageNumForV1()
                    Call Init_Array_Size_BandAllFreq()
                    Call Init_Array_Size_UpdateData()
                    Form_Top.Visible = False
                    ' Show returns at once, so this function returns True while Form_Top stays
                    ' open.
                    Form_Top.Show()

                'Option menu, from Menu_RegionSetting_Job
                Case EVT_REGION_SETTING_MENU
                    Select Case .CB_work.Checked
                        Case False
                            If (IniFileData.selLocDisp <> 1) Then
                                bChangeMode = True
                            End If
                        Case True
                            If (IniFileData.selLocDisp <> 0) Then
                                bChangeMode = True
                            End If
                    End Select

                    For Each radio In .Panel1.Controls 'Panel1: Group box name 
                        If (radio.Checked = True) Then
                            Select Case radio.Name
                                Case "RadioButton1"
                                    If (IniFileData.location <> E_LOCATION.TWN_4LD) Then
                                        bChangeLD = True
                                    End If
                                Case "RadioButton2"
                                    If (IniFileData.location <> E_LOCATION.KOR_2LD) Then
                                        bChangeLD = True
                                    End If
                                Case "RadioButton3"
                                    If (IniFileData.location <> E_LOCATION.CHN_3LD) Then
                                        bChangeLD = True
                                    End If
                                Case "RadioButton4"
                                    If (IniFileData.location <> E_LOCATION.EUR_1LD) Then
                                        bChangeLD = True
                                    End If
                            End Select
                        End If
                    Next

                    ' With nothing changed, the function returns True without writing the INI
                    ' file.
                    If (bChangeMode = False And bChangeLD = False) Then
                        Exit Select
                    End If

                    ' A region change needs confirmation, and answering No discards the check-box
                    ' change as well.
                    If (bChangeLD = True) Then
                        retCheck = SubMsg(E_MSG_INDEX.REGION_SETTING, "", .Text)
                        Select Case retCheck
                            Case E_MSG_SELECTION.SELECTION_NO  'No
                                'Nothing
                            Case E_MSG_SELECTION.SELECTION_YES 'Yes
                                For Each radio In .Panel1.Controls 'Panel1: Group box name 
                                    If (radio.Checked = True) Then
                                        Select Case radio.Name
                                            Case "RadioButton1"
                                                IniFileData.location = E_LOCATION.TWN_4LD
                                            Case "RadioButton2"
                                                IniFileData.location = E_LOCATION.KOR_2LD
                                            Case "RadioButton3"
                                                IniFileData.location = E_LOCATION.CHN_3LD
                                            Case "RadioButton4"
                                                IniFileData.location = E_LOCATION.EUR_1LD
                                        End Select
                                    End If
                                Next

                                Select Case .CB_work.Checked
                                    Case False
                                        IniFileData.selLocDisp = 1
                                    Case True
                                        IniFileData.selLocDisp = 0
                                End Select

                                Call WriteIniFile(IniFileData)
                                Call Apl_Restart_Job()
                        End Select

                    Else
                        ' Only the display mode changed: it is saved with no restart.
                        Select Case .CB_work.Checked
                            Case False
                                IniFileData.selLocDisp = 1
                            Case True
                                IniFileData.selLocDisp = 0
                        End Select
                        Call WriteIniFile(IniFileData)
                    End If
            End Select
        End With
        Btn_OK_RegionSetting_Job = True
        Exit Function
L2:
        ' At start there is no main window to go back to: end with Load_Main_Job's INI file message.
        If RegionSettingEvent = EVT_REGION_SETTING_INIT Then
            Call SubMsg(E_MSG_INDEX.ERR_INI_FILE, "", Form_Top.Text)
            End
        End If
        Btn_OK_RegionSetting_Job = False
    End Function

    Public Function Btn_Cancel_RegionSetting_Job()
        On Error GoTo L0

        ' Nothing here can fail, so True is always returned and no setting changes.
        Btn_Cancel_RegionSetting_Job = True
        Exit Function
L0:
        Btn_Cancel_RegionSetting_Job = False
    End Function

    ''' <summary>
    ''' Starts a second copy of this executable and closes this one only after the new copy is idle
    ''' for input; if WaitForInputIdle returns False, both keep running. Finally releases the
    ''' Process handle without stopping the child. If Start raises, procss stays Nothing and the
    ''' error goes back to the caller's handler, which returns False.
    ''' </summary>
    Private Sub Apl_Restart_Job()

        Dim procss As System.Diagnostics.Process = Nothing

        Try
            '=== Restart application ===
            procss = System.Diagnostics.Process.Start(Application.ExecutablePath)
            If (procss.WaitForInputIdle()) Then
                'Close current Tool
                Call Form_Main.Close()
                Call System.Windows.Forms.Application.Exit()
            End If
        Finally
            If Not (procss Is Nothing) Then
                Try
                    procss.Close()
                Finally
                    procss.Dispose()
                End Try
            End If
        End Try
    End Sub
End Module
