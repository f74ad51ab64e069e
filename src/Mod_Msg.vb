''' <summary>
''' Turns a message index into a message box and returns the button the user pressed. SubMsg picks
''' the text and a button and icon style for each E_MSG_INDEX case, then shows it with MsgBox under
''' the caller's title. Some texts depend on shared state or on the obj argument. The update
''' confirmation names the model from LD_Table, using the row from IniFileData.location and the
''' column saved in tMyInfo.tModelSetting.selectedIndex. The band-limit and debug messages read obj.
''' FROM_LANGUAGE hands text back unchanged, so it works as a single pass-through point for
''' user-facing strings.
''' </summary>
Module Mod_Msg

    ' =============================================================================
    ' @brief  Open sub form
    ' @param  [in] intMsg - 
    ' @param  [in] obj - 
    ' @param  [in] Title - 
    ' @retval result of QA
    Public Function SubMsg( _
            ByVal intMsg As E_MSG_INDEX, _
            ByVal obj As Object, _
            ByVal Title As String) As Short

        '=== Declare ===
        Dim strMsg As String
        ' Holds the MsgBoxStyle flags for the chosen case. Values combined with Or add an icon to
        ' a button set, so one value carries both.
        Dim TASK As MsgBoxStyle

        '=== Initialize ===
        strMsg = ""

        '=== Main ===
        ' message
        On Error GoTo ERR_HANDLE

        ' The OkCancel and YesNo cases are questions, and the caller reads the answer from the
        ' return value. Cases with OkOnly, Information or Critical alone only inform the user and
        ' give a single OK button.
        Select Case intMsg
            Case E_MSG_INDEX.VERSION
                strMsg = strMsg & "GUI Version: 1.02" & vbCrLf & vbCrLf
                strMsg = strMsg & "Date: 140605A" & vbCrLf & vbCrLf
                TASK = MsgBoxStyle.OkOnly

            Case E_MSG_INDEX.REGION_SETTING
                strMsg = strMsg & "It is necessary to restart the MELMELOR Custom setting tool" & vbCrLf
                strMsg = strMsg & "to reflect a change of region setting." & vbCrLf
                strMsg = strMsg & "Do you restart the MELMELOR Custom setting tool?"
                TASK = MsgBoxStyle.OkCancel Or MsgBoxStyle.Information

            Case E_MSG_INDEX.CG_CHANGE_BAND
                strMsg = strMsg & "When you change the setting of 'Band', the settings of 'Group', 'Channel' and 'Frequency' are cleared." & vbCrLf
                strMsg = strMsg & "Are you sure?" & vbCrLf
                TASK = MsgBoxStyle.OkCancel Or MsgBoxStyle.Information

            Case E_MSG_INDEX.CG_UPDATE
                ' The model name is taken with the same LD_Table indexing that filled Cmb_Model in
                ' the model setting form: the row is location minus 1, and the column is the combo
                ' index stored when OK was pressed there. So the text names the model the user
                ' picked. An index outside the table raises an error, which goes to ERR_HANDLE and
                ' no box is shown.
                strMsg = strMsg & "Your save file is registered as the setting for " & LD_Table(IniFileData.location - 1, tMyInfo.tModelSetting.selectedIndex) & "." & vbCrLf
                strMsg = strMsg & "Are you sure?" & vbCrLf
                TASK = MsgBoxStyle.OkCancel Or MsgBoxStyle.Information

            Case E_MSG_INDEX.OK_ERASE
                strMsg = strMsg & "Erasing custom settings is complete." & vbCrLf
                TASK = MsgBoxStyle.OkOnly

            Case E_MSG_INDEX.OK_WRITE
                strMsg = strMsg & "Writing custom settings is complete." & vbCrLf
                TASK = MsgBoxStyle.OkOnly

            Case E_MSG_INDEX.OK_READ_CUSTOM_NONE
                strMsg = strMsg & "This model is not customized." & vbCrLf
                ' Information has no button flag, so this shows only an OK button with an
                ' information icon.
                TASK = MsgBoxStyle.Information

            Case E_MSG_INDEX.ERR_INI_FILE
                strMsg = strMsg & "Error!! INI File or TV Channel File. " & vbCrLf
                TASK = MsgBoxStyle.Critical

            Case E_MSG_INDEX.ERR_SRC1
                strMsg = strMsg & "MELMELOR custom setting tool was not able to open this file. " & vbCrLf
                strMsg = strMsg & "A file may be broken. " & vbCrLf
                TASK = MsgBoxStyle.Critical

            Case E_MSG_INDEX.ERR_SRC2
                strMsg = strMsg & vbCrLf
                TASK = MsgBoxStyle.Critical

            Case E_MSG_INDEX.ERR_SRC3
                strMsg = strMsg & "Cannot open because it includes files for other region " & vbCrLf
                strMsg = strMsg & "in your selected file" & vbCrLf
                TASK = MsgBoxStyle.Critical

            Case E_MSG_INDEX.ERR_SRC4
                strMsg = strMsg & "Cannot open because it includes files for other model " & vbCrLf
                strMsg = strMsg & "in your selected file" & vbCrLf
                TASK = MsgBoxStyle.Critical

            Case E_MSG_INDEX.ERR_CRITICAL
                strMsg = strMsg & "Unexpected errors" & vbCrLf
                TASK = MsgBoxStyle.Critical

            Case E_MSG_INDEX.ERR_OPEN_NOT_CUSTOMIZED_FILE
                strMsg = strMsg & "Your selected file is not customized." & vbCrLf
                TASK = MsgBoxStyle.Information

            Case E_MSG_INDEX.ERR_READ
                strMsg = strMsg & "Error Read" & vbCrLf
                TASK = MsgBoxStyle.Critical

            Case E_MSG_INDEX.ERR_IPADDRESS_INPUT
                strMsg = strMsg & "IP Address error." & vbCrLf & vbCrLf
                strMsg = strMsg & "For IP Address(Field1), please specify a value between 1 and 223." & vbCrLf
                strMsg = strMsg & "For IP Address(Field2, Field3), please specify a value between 0 and 255." & vbCrLf
                strMsg = strMsg & "For IP Address(Field4), please specify a value between 1 and 254." & vbCrLf
                TASK = MsgBoxStyle.Critical

            Case E_MSG_INDEX.ERR_IPADDRESS_CONFLICT
                strMsg = strMsg & "Your specified IP address is already registered."
                TASK = MsgBoxStyle.Critical

            Case E_MSG_INDEX.ERR_DWR_NOT_DETECT
                strMsg = strMsg & "DWR with your specified IP address is not detected."
                TASK = MsgBoxStyle.Critical

            Case E_MSG_INDEX.ERR_NOT_SAVE_FILE1
                strMsg = strMsg & "Your edited file is not able to use as the Custom Setting." & vbCrLf
                strMsg = strMsg & "Please confirm the follow things." & vbCrLf & vbCrLf
                strMsg = strMsg & " - All of the setting of 'use' in 'Setting the use frequency band' are Unchecked." & vbCrLf & vbCrLf
                strMsg = strMsg & " - The setting of 'Custom type' is 'Custom GP Only', and, the setting of frequency is not set at all." & vbCrLf & vbCrLf
                strMsg = strMsg & " - The setting of 'Custom type' is 'Custom GP Only', and, by the setting of 'Setting the use frequency band'," & vbCrLf
                strMsg = strMsg & "   the Custom GP is not available all." & vbCrLf
                TASK = MsgBoxStyle.Critical

            Case E_MSG_INDEX.ERR_NOT_SAVE_FILE2
                strMsg = strMsg & "Your edited file is not customized." & vbCrLf
                TASK = MsgBoxStyle.Information

            Case E_MSG_INDEX.ERR_NOT_SAVE_FILE3
                ' obj is used late-bound here. It must expose maxCustomGroup and strBand,
                ' otherwise the member access fails and control goes to ERR_HANDLE. Trim strips
                ' the padding from the band name before it goes into the sentence.
                strMsg = strMsg & "MELMELOR Custom Setting Tool can only make " & CStr(obj.maxCustomGroup) & " custom groups in BAND:" & Trim(obj.strBand) & ". "
                strMsg = strMsg & "Please reduce the custom groups in this band."

            Case E_MSG_INDEX.ERR_NOT_CHANGE_SETTING
                ' This case assigns strMsg instead of appending. strMsg is still empty at this
                ' point, so the result is the same as appending.
                strMsg = "It is impossible to change this setting."
                TASK = MsgBoxStyle.Information

            Case E_MSG_INDEX.CONFIRM_SAVE
                strMsg = "Do you want to save the current setting as a new file?"
                TASK = MsgBoxStyle.YesNo Or MsgBoxStyle.Information

            Case E_MSG_INDEX.DEBUG
                strMsg = ""
                TASK = MsgBoxStyle.Information

            Case E_MSG_INDEX.DEBUG2
                ' obj is converted to a string implicitly, so the caller passes the text to show
                ' as the second argument.
                strMsg = obj
                TASK = MsgBoxStyle.Information

        End Select

        ' MsgBox returns a MsgBoxResult, which is narrowed into the Short result. Callers compare
        ' it with values such as MsgBoxResult.Ok or MsgBoxResult.Yes.
        SubMsg = MsgBox(strMsg, TASK, Title)
        Exit Function

' An error while building or showing the message lands here. SubMsg then returns 0, the default
' for Short, which matches no MsgBoxResult value, so a caller testing for Ok or Yes takes the
' negative path.
ERR_HANDLE:
    End Function

    ' =============================================================================
    ' @brief  Text in the user's language (this tool has one language: the text as given)
    ' @param  [in] str - text
    ' @retval text to show
    Public Function FROM_LANGUAGE(ByVal str As String) As String
        ' Returns the input as it stands, so callers can wrap every displayed string the same way.
        Return str
    End Function

End Module
