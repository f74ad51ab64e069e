''' <summary>
''' Runs a dialog where the Add, Add All, Remove and Remove All buttons change the contents of the
''' DGV_Custom grid, five radio buttons pick a band, and OK or Cancel ends the session. Each event
''' handler passes its work to a matching *_Job routine, so this class mostly decides when those
''' routines may run. The shared field SettingCustomGP_DispState gates the combo box and radio
''' handlers. INVALID suppresses them, READY lets them act, and IGNORE_1CH swallows the events
''' raised while the radios are put back to tMyInfo.tSettingCustomGroup.tmpBandIndex after the user
''' declines a band change. The five radio handlers are identical apart from the radio, control
''' index and band they use.
''' </summary>
Public Class Form_SettingCustomGroup

    ''' <summary>
    ''' Disposing on close means a closed instance cannot be shown again, so each showing of this
    ''' dialog needs a new form object.
    ''' </summary>
    Private Sub Form_SettingCustomGroup_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' All initial filling of the controls is left to Load_SettingCustomGroup_Job; this handler
    ''' sets no state of its own.
    ''' </summary>
    Private Sub Form_SettingCustomGroup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Load_SettingCustomGroup_Job()
    End Sub

    ''' <summary>
    ''' The four list buttons each hand off to their own job routine, with no checks made in this
    ''' class.
    ''' </summary>
    Private Sub Btn_AddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_AddAll.Click
        Call Btn_AddAll_SettingCustomGroup_Job()
    End Sub

    Private Sub Btn_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Add.Click
        Call Btn_Add_SettingCustomGroup_Job()
    End Sub

    Private Sub Btn_Remove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Remove.Click
        Call Btn_Remove_SettingCustomGroup_Job()
    End Sub

    Private Sub Btn_RemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_RemoveAll.Click
        Call Btn_RemoveAll_SettingCustomGroup_Job()
    End Sub

    ''' <summary>
    ''' The OK job runs before Close, so whatever it stores is complete before FormClosing disposes
    ''' the form.
    ''' </summary>
    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        Call Btn_OK_SettingCustomGroup_Job()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel skips the OK job and only closes, which still disposes the form through FormClosing.
    ''' </summary>
    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Combo changes are dropped only in the INVALID state; both READY and IGNORE_1CH let the job
    ''' run.
    ''' </summary>
    Private Sub Cmb_GP_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmb_GP.SelectedIndexChanged
        If SettingCustomGP_DispState <> SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_INVALID Then
            Call Cmb_GP_selectedIndex_Changed_Job()
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the radio being unchecked and for the one being checked. That
    ''' is why the READY branch tests Checked and acts only for the newly checked radio.
    ''' </summary>
    Private Sub Radio1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio1.CheckedChanged
        Select Case SettingCustomGP_DispState
            ' In the INVALID state the event is discarded without touching the grid or the stored
            ' band.
            Case SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_INVALID
                Exit Sub

            Case SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_READY
                If Radio1.Checked = True Then
                    ' When the first grid cell is empty the band switches without a prompt.
                    ' Otherwise SubMsg shows the CG_CHANGE_BAND message and the switch waits for
                    ' the answer.
                    If DGV_Custom(0, 0).Value = "" Then
                        Call Radio_CheckedChanged_Job(E_DISP_CG_CTRL_INDEX.RADIO_1)
                    Else
                        Select Case SubMsg(E_MSG_INDEX.CG_CHANGE_BAND, "", Me.Text)
                            Case E_MSG_BTN.E_MSG_BTN_YES
                                Call Radio_CheckedChanged_Job(E_DISP_CG_CTRL_INDEX.RADIO_1)
                            ' Declining sets IGNORE_1CH before the radios are reset. Any
                            ' CheckedChanged events raised while SetRadioFromBandIndex restores
                            ' the stored band therefore reach neither the job nor a second prompt.
                            Case E_MSG_BTN.E_MSG_BTN_NO
                                SettingCustomGP_DispState = SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_IGNORE_1CH
                                Call SetRadioFromBandIndex(tMyInfo.tSettingCustomGroup.tmpBandIndex)
                        End Select
                    End If
                End If
                Exit Sub

            ' While ignoring, every radio event exits. Only the handler whose band equals
            ' tmpBandIndex returns the state to READY. For example, with tmpBandIndex = BAND1,
            ' only Radio1's event re-arms the handlers, and it does so whether that event came
            ' from checking or unchecking.
            Case SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_IGNORE_1CH
                If tMyInfo.tSettingCustomGroup.tmpBandIndex = E_BAND.BAND1 Then
                    SettingCustomGP_DispState = SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_READY
                End If
                Exit Sub

        End Select
    End Sub

    ''' <summary>
    ''' Same flow as Radio1_CheckedChanged, passing RADIO_2 to the job and re-arming on BAND2.
    ''' </summary>
    Private Sub Radio2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio2.CheckedChanged
        Select Case SettingCustomGP_DispState
            Case SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_INVALID
                Exit Sub

            Case SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_READY
                If Radio2.Checked = True Then
                    If DGV_Custom(0, 0).Value = "" Then
                        Call Radio_CheckedChanged_Job(E_DISP_CG_CTRL_INDEX.RADIO_2)
                    Else
                        Select Case SubMsg(E_MSG_INDEX.CG_CHANGE_BAND, "", Me.Text)
                            Case E_MSG_BTN.E_MSG_BTN_YES
                                Call Radio_CheckedChanged_Job(E_DISP_CG_CTRL_INDEX.RADIO_2)
                            Case E_MSG_BTN.E_MSG_BTN_NO
                                SettingCustomGP_DispState = SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_IGNORE_1CH
                                Call SetRadioFromBandIndex(tMyInfo.tSettingCustomGroup.tmpBandIndex)
                        End Select
                    End If
                End If
                Exit Sub

            Case SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_IGNORE_1CH
                If tMyInfo.tSettingCustomGroup.tmpBandIndex = E_BAND.BAND2 Then
                    SettingCustomGP_DispState = SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_READY
                End If
                Exit Sub

        End Select
    End Sub

    ''' <summary>
    ''' Same flow as Radio1_CheckedChanged, passing RADIO_3 to the job and re-arming on BAND3.
    ''' </summary>
    Private Sub Radio3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio3.CheckedChanged
        Select Case SettingCustomGP_DispState
            Case SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_INVALID
                Exit Sub

            Case SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_READY
                If Radio3.Checked = True Then
                    If DGV_Custom(0, 0).Value = "" Then
                        Call Radio_CheckedChanged_Job(E_DISP_CG_CTRL_INDEX.RADIO_3)
                    Else
                        Select Case SubMsg(E_MSG_INDEX.CG_CHANGE_BAND, "", Me.Text)
                            Case E_MSG_BTN.E_MSG_BTN_YES
                                Call Radio_CheckedChanged_Job(E_DISP_CG_CTRL_INDEX.RADIO_3)
                            Case E_MSG_BTN.E_MSG_BTN_NO
                                SettingCustomGP_DispState = SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_IGNORE_1CH
                                Call SetRadioFromBandIndex(tMyInfo.tSettingCustomGroup.tmpBandIndex)
                        End Select
                    End If
                End If
                Exit Sub

            Case SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_IGNORE_1CH
                If tMyInfo.tSettingCustomGroup.tmpBandIndex = E_BAND.BAND3 Then
                    SettingCustomGP_DispState = SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_READY
                End If
                Exit Sub

        End Select
    End Sub

    ''' <summary>
    ''' Same flow as Radio1_CheckedChanged, passing RADIO_4 to the job and re-arming on BAND4.
    ''' </summary>
    Private Sub Radio4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio4.CheckedChanged
        Select Case SettingCustomGP_DispState
            Case SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_INVALID
                Exit Sub

            Case SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_READY
                If Radio4.Checked = True Then
                    If DGV_Custom(0, 0).Value = "" Then
                        Call Radio_CheckedChanged_Job(E_DISP_CG_CTRL_INDEX.RADIO_4)
                    Else
                        Select Case SubMsg(E_MSG_INDEX.CG_CHANGE_BAND, "", Me.Text)
                            Case E_MSG_BTN.E_MSG_BTN_YES
                                Call Radio_CheckedChanged_Job(E_DISP_CG_CTRL_INDEX.RADIO_4)
                            Case E_MSG_BTN.E_MSG_BTN_NO
                                SettingCustomGP_DispState = SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_IGNORE_1CH
                                Call SetRadioFromBandIndex(tMyInfo.tSettingCustomGroup.tmpBandIndex)
                        End Select
                    End If
                End If
                Exit Sub

            Case SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_IGNORE_1CH
                If tMyInfo.tSettingCustomGroup.tmpBandIndex = E_BAND.BAND4 Then
                    SettingCustomGP_DispState = SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_READY
                End If
                Exit Sub

        End Select
    End Sub

    ''' <summary>
    ''' Same flow as Radio1_CheckedChanged, passing RADIO_5 to the job and re-arming on BAND5.
    ''' </summary>
    Private Sub Radio5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio5.CheckedChanged
        Select Case SettingCustomGP_DispState
            Case SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_INVALID
                Exit Sub

            Case SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_READY
                If Radio5.Checked = True Then
                    If DGV_Custom(0, 0).Value = "" Then
                        Call Radio_CheckedChanged_Job(E_DISP_CG_CTRL_INDEX.RADIO_5)
                    Else
                        Select Case SubMsg(E_MSG_INDEX.CG_CHANGE_BAND, "", Me.Text)
                            Case E_MSG_BTN.E_MSG_BTN_YES
                                Call Radio_CheckedChanged_Job(E_DISP_CG_CTRL_INDEX.RADIO_5)
                            Case E_MSG_BTN.E_MSG_BTN_NO
                                SettingCustomGP_DispState = SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_IGNORE_1CH
                                Call SetRadioFromBandIndex(tMyInfo.tSettingCustomGroup.tmpBandIndex)
                        End Select
                    End If
                End If
                Exit Sub

            Case SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_IGNORE_1CH
                If tMyInfo.tSettingCustomGroup.tmpBandIndex = E_BAND.BAND5 Then
                    SettingCustomGP_DispState = SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_READY
                End If
                Exit Sub

        End Select
    End Sub

    ''' <summary>
    ''' The rectangle is drawn on every Paint event, because anything drawn outside Paint is lost
    ''' the next time the form repaints.
    ''' </summary>
    Private Sub Form_SettingCustomGroup_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Call DrawRectangle_SettingCustomGroup()
    End Sub

End Class
