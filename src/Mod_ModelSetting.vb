Module Mod_ModelSetting

    ''' <summary>
    ''' Fills the model list, then shows the form. Returns False if either step raises an error,
    ''' including one raised inside init_Disp_ModelSetting, which has no handler of its own.
    ''' </summary>
    Public Function Load_ModelSetting_Job() As Boolean
        On Error GoTo ERR_HANDLE

        Call init_Disp_ModelSetting()
        Form_ModelSetting.Visible = True

        Load_ModelSetting_Job = True
        Exit Function

ERR_HANDLE:
        Load_ModelSetting_Job = False

    End Function

    Public Sub Btn_OK_ModelSetting_Job()
        '=== Declare ===
        '=== Initialize ===
        CustomSettingEvent = EVT_CUSTOM_SETTING_NEW

        CustomGP_DispState = STS_DISP_CG_SETTING_CREATE_NEW
        ' SubMsg's CG_UPDATE message reads the model name from LD_Table with this index, so it
        ' must be stored before that message can appear.
        tMyInfo.tModelSetting.selectedIndex = Form_ModelSetting.Cmb_Model.SelectedIndex

        '=== Main ===
        Form_CustomSetting.Visible = False
        ' ShowDialog cannot open a form that is already visible, hence the hide first. This call
        ' blocks until Form_CustomSetting closes.
        Form_CustomSetting.ShowDialog()
    End Sub

    Public Sub Btn_Cancel_ModelSetting_Job()
        ' This form is closed at Form_ModelSetting.
        ' So Form_CustomSetting close is here.
        Form_CustomSetting.Close()

    End Sub

    ' =============================================================================
    ' @brief  Set combobox with model list
    ' @param  N/A
    ' @retval N/A
    Private Sub init_Disp_ModelSetting()
        '=== Declare ===
        Dim cnt As Integer
        Dim i As Integer
        Dim j As Integer

        '=== Initialize ===
        cnt = 0

        ' model list
        j = IniFileData.location - 1

        '=== Main ===
        ' count cnt
        With Form_ModelSetting

            ' count available cnt
            For i = 0 To LD_Table.Length \ 4 - 1
                ' Only the first cnt columns are listed below, so the row's model names must sit
                ' packed from column 0 with blanks only after them. The loop bound takes LD_Table
                ' as having four rows.
                If LD_Table(j, i) <> "" Then
                    cnt = cnt + 1
                End If
            Next i

            .Cmb_Model.Items.Clear()
            For i = 0 To cnt - 1
                .Cmb_Model.Items.Add(LD_Table(j, i))
            Next i

            ' With no model for the region the list is empty, and index 0 raises an error that
            ' Load_ModelSetting_Job turns into False.
            .Cmb_Model.SelectedIndex = 0

        End With
    End Sub
End Module
