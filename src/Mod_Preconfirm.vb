''' <summary>
''' Decides whether writing custom groups to the chosen USB and Ethernet devices needs a
''' confirmation, and fills the confirmation form. IsShowConfirmDialog rebuilds the shared
''' tPreConfirm array with one row for each device whose check in CheckCustomGroupNumAbleToWrite
''' fails. Load_Preconfirm_Job then copies those rows into the form's grid, and the Yes and No
''' handlers record the answer in PreConfirmEvent. Load_Preconfirm_Job relies on IsShowConfirmDialog
''' having returned True, so that tPreConfirm holds at least one entry.
''' </summary>
Module Mod_Preconfirm

    ' =============================================================================
    ' @brief  Set grid with models that cannot take all custom groups
    ' @param  N/A
    ' @retval N/A
    Public Sub Load_Preconfirm_Job()
        '=== Declare ===
        Dim i As Integer
        Dim strLbl As String

        '=== Initialize ===
        '=== Main ===
        On Error GoTo ERR_HANDLE

        With Form_Preconfirm
            ' display label
            strLbl = "MELMELOR Custom Setting Tool cannot write"
            ' CUSTOM_GP_NUM is the group count shown to the user, with a space on each side.
            strLbl = strLbl & " " & CUSTOM_GP_NUM & " "
            strLbl = strLbl & "custom groups to the following models."
            strLbl = strLbl & "Do you want to continue?"
            .Lbl_Preconfirm.Text = strLbl

            ' clear table
            .DGV_Preconfirm.Rows.Clear()

            ' If tPreConfirm is Nothing, UBound raises an error, control goes to ERR_HANDLE and
            ' the grid stays empty. Because the grid was just cleared, Rows.Add appends row i, so
            ' Rows(i) below addresses the row added in this pass.
            For i = 0 To UBound(tPreConfirm)
                ' add row to the end of grid
                .DGV_Preconfirm.Rows.Add()

                ' Set model name
                .DGV_Preconfirm.Rows(i).Cells(0).Value = tPreConfirm(i).strModel

                ' Set group name
                .DGV_Preconfirm.Rows(i).Cells(1).Value = tPreConfirm(i).strGroup
            Next i

            ' UI para
            ' grid attribute
            Call Init_dgv_other_setting(.DGV_Preconfirm)

        End With

' Both normal completion and errors end here. An error part way through leaves the grid with the
' rows added so far and no message.
ERR_HANDLE:

    End Sub

    ''' <summary>
    ''' The handlers only set PreConfirmEvent. The code that shows the form reads that value after
    ''' the form closes.
    ''' </summary>
    Public Sub Click_Btn_Yes_Job()
        ' EVT_PRECONFIRM_YES means continue writing, EVT_PRECONFIRM_NO means stop.
        PreConfirmEvent = EVT_PRECONFIRM_YES
    End Sub

    Public Sub Click_Btn_No_Job()
        PreConfirmEvent = EVT_PRECONFIRM_NO
    End Sub

    ''' <summary>
    ''' There is no As clause, so the Boolean comes back as Object. wr_Usb and use_Usb are parallel
    ''' arrays: entry i of use_Usb indexes tMyInfo.tComUSB for the plan in wr_Usb(i). wr_Ether and
    ''' use_Ether pair up the same way with tComEther. Either pair may be Nothing, and that pair is
    ''' then skipped.
    ''' </summary>
    Public Function IsShowConfirmDialog( _
                    ByVal wr_Usb As E_CH_PLAN_KIND_INDEX(), _
                    ByVal use_Usb() As Integer, _
                    ByVal wr_Ether As E_CH_PLAN_KIND_INDEX(), _
                    ByVal use_Ether() As Integer _
                    )
        '=== Declare ===
        Dim NG_EN As Boolean
        ' Not reset between devices. Each row records its value as it is after that device's
        ' check.
        Dim enabledGpNum As Integer
        Dim i As Integer

        '=== Initialize ===
        NG_EN = False
        enabledGpNum = 0
        ' Cleared first so rows from an earlier call do not carry over. If no device fails, it
        ' stays Nothing.
        tPreConfirm = Nothing

        '=== Main ===
        ' all check
        If (wr_Usb IsNot Nothing) Then
            For i = 0 To UBound(wr_Usb)
                If (CheckCustomGroupNumAbleToWrite(wr_Usb(i), enabledGpNum) = False) Then
                    NG_EN = True

                    If (tPreConfirm Is Nothing) Then
                        ReDim tPreConfirm(0)
                        tPreConfirm(0).strModel = tMyInfo.tComUSB(use_Usb(i)).strModelKind & "(" & tMyInfo.tComUSB(use_Usb(i)).strCOMName & ")"
                        ' The group text uses enabledGpNum as it stands after the check. D2 pads to
                        ' two digits, so 6 gives "6(C01 - C06)" and 12 gives "12(C01 - C12)".
                        tPreConfirm(0).strGroup = enabledGpNum & "(C01 - C" & enabledGpNum.ToString("D2") & ")"
                    Else
                        ' Grows the array by one slot while keeping existing rows. USB failures
                        ' come first, then Ethernet failures, in input order.
                        ReDim Preserve tPreConfirm(UBound(tPreConfirm) + 1)
                        tPreConfirm(UBound(tPreConfirm)).strModel = tMyInfo.tComUSB(use_Usb(i)).strModelKind & "(" & tMyInfo.tComUSB(use_Usb(i)).strCOMName & ")"
                        tPreConfirm(UBound(tPreConfirm)).strGroup = enabledGpNum & "(C01 - C" & enabledGpNum.ToString("D2") & ")"
                    End If
                End If
            Next i
        End If

        If (wr_Ether IsNot Nothing) Then
            For i = 0 To UBound(wr_Ether)
                If (CheckCustomGroupNumAbleToWrite(wr_Ether(i), enabledGpNum) = False) Then
                    NG_EN = True

                    If (tPreConfirm Is Nothing) Then
                        ReDim tPreConfirm(0)
                        ' Ethernet rows are labelled with the device's IP address, where USB rows
                        ' use the COM name.
                        tPreConfirm(0).strModel = tMyInfo.tComEther(use_Ether(i)).strModelKind & "(" & tMyInfo.tComEther(use_Ether(i)).strIP & ")"
                        tPreConfirm(0).strGroup = enabledGpNum & "(C01 - C" & enabledGpNum.ToString("D2") & ")"
                    Else
                        ReDim Preserve tPreConfirm(UBound(tPreConfirm) + 1)
                        tPreConfirm(UBound(tPreConfirm)).strModel = tMyInfo.tComEther(use_Ether(i)).strModelKind & "(" & tMyInfo.tComEther(use_Ether(i)).strIP & ")"
                        tPreConfirm(UBound(tPreConfirm)).strGroup = enabledGpNum & "(C01 - C" & enabledGpNum.ToString("D2") & ")"
                    End If
                End If
            Next i
        End If

        ' True when at least one device failed its check, which is exactly when tPreConfirm is
        ' non-empty.
        Return NG_EN
    End Function

End Module
