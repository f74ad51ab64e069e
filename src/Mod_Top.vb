' Runs the tool's top window, where each button or menu handler calls a job function here. Most
' jobs set a shared event code and then open a modal form, and that code tells the form which task
' to run. Others act on one of up to five file slots, numbered DEST_INDEX_0 to DEST_INDEX_4, each
' holding one loaded .src file. At start-up, init_Disp_Top reloads the slot files remembered in
' IniFileData for the current location, shows only the slots that location uses and saves the ini
' data again. Reading or clearing a slot changes that slot's data, then its row on Form_Top, its
' tree view font and finally the Write/Erase button state. Each job function catches runtime
' errors with On Error and returns False instead of raising.
Partial Module Mod_Top

    ''' <summary>
    ''' Slot numbers shared by the whole module: the same value picks the destination label, file
    ''' name box, read and property buttons, and is the index passed to CheckSrcFile,
    ''' MakeUpdateDataFromByteArray and the other per-slot helpers.
    ''' </summary>
    Public Const DEST_INDEX_0 As Integer = 0
    Public Const DEST_INDEX_1 As Integer = 1
    Public Const DEST_INDEX_2 As Integer = 2
    Public Const DEST_INDEX_3 As Integer = 3
    Public Const DEST_INDEX_4 As Integer = 4
    ''' <summary>
    ''' The same slots named by destination, as the .src loader uses them.
    ''' </summary>
    Public Const DEST_INDEX_JB As Integer = DEST_INDEX_0
    Public Const DEST_INDEX_J34B As Integer = DEST_INDEX_1
    Public Const DEST_INDEX_JAB As Integer = DEST_INDEX_2
    Public Const DEST_INDEX_J34BR As Integer = DEST_INDEX_3
    Public Const DEST_INDEX_J43B As Integer = DEST_INDEX_4

    ''' <summary>
    ''' Per-entry enabled states that Update_Enabled_BtnWrite_and_BtnErase reduces to one button
    ''' state; it must already be allocated when that method runs, because UBound fails on an array
    ''' that was never dimensioned.
    ''' </summary>
    Private tDispTreeViewInfo() As T_DISP_TREEVIEW_INFO
    Private TreeViewParentIndex As Integer
    Public tResult() As T_RESULT_INFO
    Public tTreeView As T_TREEVIEW
    Public tNic() As T_NIC
    Public NicIndex As Integer
    Public GetDWRNum As Integer
    Public tPreConfirm() As T_PRECONFIRM

    Public Const DETECT_DEVICE_NUM As Integer = 5

    Public Const SEARCH_USB_MAX_VAL As Integer = 20
    Public Const SEARCH_ETHER_MAX_VAL As Integer = 80

    ''' <summary>
    ''' Builds the top window in a fixed order and only then makes it visible. If any step raises an
    ''' error, control jumps to Bye, the form stays hidden and False is returned.
    ''' </summary>
    Public Function Load_Top_Job() As Boolean
        On Error GoTo Bye

        ' Must run before InitOpenFileDialog, because this call sets Form_Top.Text, which is then
        ' passed as the dialog's title.
        init_Disp_Top()
        InitTimer()
        InitOpenFileDialog(Form_Top.Text)
        init_disp_treeView_Info()
        init_treeview_info()
        ' Mono gives a TextBox its own ContextMenu, which would hide the slots' ContextMenuStrip2.
        For Each txt In {Form_Top.Txt_FileName1, Form_Top.Txt_FileName2, Form_Top.Txt_FileName3, Form_Top.Txt_FileName4, Form_Top.Txt_FileName5}
            txt.ContextMenu = Nothing
        Next
        ' Shown last, so the user never sees a half-built window; any earlier failure skips this
        ' line.
        Form_Top.Visible = True

        Return True

Bye:
        Return False

    End Function

    ''' <summary>
    ''' RegionSettingEvent tells Form_RegionSetting that it was opened from the menu, so it must be
    ''' set before ShowDialog; the call blocks until that form closes.
    ''' </summary>
    Public Function Menu_RegionSetting_Job() As Boolean
        On Error GoTo Bye

        RegionSettingEvent = EVT_REGION_SETTING_MENU
        Form_RegionSetting.ShowDialog()
        Return True

Bye:
        Return False

    End Function

    Public Function Menu_GUIVersion_Job() As Boolean
        On Error GoTo Bye

        ' Shows the version message through the shared SubMsg helper, with "Version" as its
        ' caption.
        SubMsg(E_MSG_INDEX.VERSION, "", "Version")
        Return True

Bye:
        Return False
    End Function

    ''' <summary>
    ''' Search, Erase and Write share one pattern: ProgressEvent selects the task Form_ProgressBar
    ''' runs while it is shown modally, so it must be assigned before ShowDialog, and TopMost keeps
    ''' the progress window above the top form.
    ''' </summary>
    Public Function Btn_Search_Top_Job() As Boolean
        On Error GoTo Bye

        ProgressEvent = EVT_PROGRESS_SEARCH
        Form_ProgressBar.TopMost = True
        Form_ProgressBar.ShowDialog()
        Return True

Bye:
        Return False

    End Function

    Public Function Btn_Add_Top_Job() As Boolean
        On Error GoTo Bye

        ' ShowDialog throws if the form is already visible, so the form is hidden first to make
        ' sure it can always open modally.
        Form_AddNewDevice.Visible = False
        Form_AddNewDevice.ShowDialog()

        Return True

Bye:
        Return False

    End Function

    Public Function Btn_New_Top_Job() As Boolean
        On Error GoTo Bye

        ' Hidden first for the same reason as in Btn_Add_Top_Job: ShowDialog cannot open a form
        ' that is already visible.
        Form_ModelSetting.Visible = False
        Form_ModelSetting.ShowDialog()

        Return True

Bye:
        Return False

    End Function

    ''' <summary>
    ''' Lets the user load a .src file into one slot. The file must read, pass CheckSrcFile for that
    ''' slot and be customized before the slot changes. Any rejection shows a message and leaves the
    ''' slot as it was. The result is True whenever no runtime error happened, including cancel,
    ''' read failure and a rejected file.
    ''' </summary>
    Public Function Btn_Read_Top_Job(ByVal index As Integer) As Boolean
        On Error GoTo Bye
        Dim locationIndex As Integer
        Dim SrcFileStream() As Byte
        Dim fRet As Boolean
        Dim eRet As E_RESULT

        ' IniFileData.location is treated as 1-based, so subtracting one gives the row index used
        ' by Add_Remove_Asterisk; for example, location 1 becomes row 0.
        locationIndex = IniFileData.location - 1
        SrcFileStream = Nothing

        With Form_Top
            ' A cancelled dialog skips all work, and the method still returns True.
            If (.OpenFileDialog1.ShowDialog() = DialogResult.OK) Then
                fRet = ReadSrcFile(SrcFileStream, .OpenFileDialog1.FileName)
                ' When ReadSrcFile fails, nothing is shown here and the slot keeps its old data.
                If (fRet = True) Then
                    eRet = CheckSrcFile(index, SrcFileStream)
                    Select Case (eRet)
                        Case E_RESULT.OK
                            ' A file that passes CheckSrcFile can still be refused here, with its
                            ' own "not customized" message.
                            fRet = IsSrcFileCustomized(index, SrcFileStream)
                            If (fRet = True) Then
                                ' The slot's data is rebuilt first, then its row and tree view
                                ' font are redrawn, and the Write/Erase and write-info enablement
                                ' is recomputed last so it reflects the new contents.
                                Add_Remove_Asterisk(locationIndex, index, SrcFileStream)
                                MakeUpdateDataFromByteArray(index, SrcFileStream)
                                Update_Disp_Top(index, .OpenFileDialog1.FileName)
                                Update_TreeViewFont_For_ReadAndSave(.TreeView1, index)
                                Update_Enabled_BtnWrite_and_BtnErase()
                                Update_Enabled_Write_and_Erase_Info()
                            Else
                                SubMsg(E_MSG_INDEX.ERR_OPEN_NOT_CUSTOMIZED_FILE, "", .Text)
                            End If
                        Case E_RESULT.ERR1
                            SubMsg(E_MSG_INDEX.ERR_SRC1, "", .Text)
                        Case E_RESULT.ERR2
                            SubMsg(E_MSG_INDEX.ERR_SRC2, "", .Text)
                        Case E_RESULT.ERR3
                            SubMsg(E_MSG_INDEX.ERR_SRC3, "", .Text)
                        Case E_RESULT.ERR4
                            SubMsg(E_MSG_INDEX.ERR_SRC4, "", .Text)
                        Case E_RESULT.ERR_CRITICAL
                            SubMsg(E_MSG_INDEX.ERR_CRITICAL, "", .Text)
                        ' Any other result from CheckSrcFile gives no message and leaves the slot
                        ' unchanged.
                        Case Else
                    End Select
                End If
            End If
        End With
        Return True

Bye:
        Return False

    End Function

    ''' <summary>
    ''' Opens Form_CustomSetting in its file-read mode for the chosen slot. The event code, display
    ''' state and tMyInfo.tModelSetting.selectedIndex are shared values the form reads, so all three
    ''' must be set before ShowDialog.
    ''' </summary>
    Public Function Btn_Property_Top_Job(ByVal index As Integer) As Boolean
        On Error GoTo Bye

        CustomSettingEvent = EVT_CUSTOM_SETTING_FILE_READ
        CustomGP_DispState = STS_DISP_CG_SETTING_FILE_READ
        tMyInfo.tModelSetting.selectedIndex = index
        ' Hidden first, because ShowDialog cannot open an already visible form.
        Form_CustomSetting.Visible = False
        Form_CustomSetting.ShowDialog()

        Return True

Bye:
        Return False

    End Function

    Public Function Btn_Erase_Top_Job() As Boolean
        On Error GoTo Bye

        ' ProgressEvent must be set before ShowDialog; it is the only thing that makes this
        ' progress run an erase rather than a search or write.
        ProgressEvent = EVT_PROGRESS_ERASE
        Form_ProgressBar.TopMost = True
        Form_ProgressBar.ShowDialog()
        Return True

Bye:
        Return False

    End Function

    Public Function Btn_Write_Top_Job() As Boolean
        On Error GoTo Bye

        ' Same pattern as erase, with the write event selected before the modal progress form
        ' opens.
        ProgressEvent = EVT_PROGRESS_WRITE
        Form_ProgressBar.TopMost = True
        Form_ProgressBar.ShowDialog()
        Return True

Bye:
        Return False

    End Function

    Public Function Btn_Exit_Top_Job() As Boolean
        On Error GoTo Bye

        ' Closing the top form goes through the form's normal close path; this job only asks for
        ' it.
        Form_Top.Close()
        Return True

Bye:
        Return False

    End Function

    Public Function ContextMenuStrip1_Click_Job() As Boolean
        On Error GoTo Bye

        ' The model-property task also runs through Form_ProgressBar. Here the form is hidden
        ' before ShowDialog instead of being made TopMost.
        ProgressEvent = EVT_PROGRESS_MODEL_PROPERTY
        Form_ProgressBar.Visible = False
        Form_ProgressBar.ShowDialog()
        Return True

Bye:
        Return False

    End Function

    ''' <summary>
    ''' Empties one slot, undoing Btn_Read_Top_Job: it drops the slot's data and row text, refreshes
    ''' its tree view font and button state, and finally disables that slot's property button. If an
    ''' error occurs, control falls through Bye to End Function, which returns False, the Boolean
    ''' default.
    ''' </summary>
    Public Function ContextMenuStrip2_Click_Job(ByVal destIndex As Integer) As Boolean
        On Error GoTo Bye
        Dim selectedIndex As Integer

        ' Same 1-based to 0-based conversion as in Btn_Read_Top_Job, giving the row passed to
        ' Remove_Asterisk.
        selectedIndex = IniFileData.location - 1

        With Form_Top
            Remove_Asterisk(selectedIndex, destIndex)
            DeleteUpdateData(destIndex)
            Clear_Disp_Top(destIndex)
            Update_TreeViewFont_For_ReadAndSave(.TreeView1, destIndex)
            ' Recomputed after the data is deleted, so clearing the last loaded slot can turn the
            ' Write and Erase buttons off.
            Update_Enabled_BtnWrite_and_BtnErase()
            Update_Enabled_Write_and_Erase_Info()
            ChangeToDisabledForPropertyButton(destIndex)
        End With
        Return True

Bye:
    End Function

    ''' <summary>
    ''' Sets up the top window at start-up. For each slot of the current location, it tries to
    ''' reload the file path stored in IniFileData. A file that reads and passes CheckSrcFile is
    ''' loaded into the slot, its file name goes in the text box and its full path in the tooltip. A
    ''' file that reads but fails the check has its stored path cleared. Each slot's property button
    ''' is enabled only if a path is still stored.
    ''' </summary>
    Private Sub init_Disp_Top()
        Dim ret As E_RESULT
        Dim selectedIndex As Integer
        Dim filename As String
        Dim strFileName As String
        Dim SrcFileStream() As Byte

        ' Row index into LD_Table, one less than the location value; for example, location 2 uses
        ' row 1.
        selectedIndex = IniFileData.location - 1
        SrcFileStream = Nothing

        With Form_Top
            ' Only the title text depends on KibanType; KIBAN_SEISANSHISAKU and any unlisted value
            ' get the same title.
            Select Case (KibanType)
                Case KIBAN_GENRI
                    .Text = "MELMELOR Custom setting tool for 原理試作基板"
                Case KIBAN_SEISANSHISAKU
                    .Text = "MELMELOR Custom setting tool"
                Case Else
                    .Text = "MELMELOR Custom setting tool"
            End Select

            ' Write and Erase start disabled; this method does not enable them.
            .Btn_Erase.Enabled = False
            .Btn_Write.Enabled = False

            ' Each location shows a different number of slots: JAPAN five, USA three, EUROPE four
            ' and CHINA one, and the rest are hidden. A location value matching none of these
            ' cases changes no slot and does not save the ini data.
            Select Case (IniFileData.location)
                Case E_LOCATION.JAPAN
                    ' The label text comes from LD_Table, with the location row first and the slot
                    ' number second.
                    .Lbl_Dest1.Text = LD_Table(selectedIndex, DEST_INDEX_0)
                    If (IniFileData.loc1src1 <> "") Then
                        ' Unlike Btn_Read_Top_Job, this reload path does not call
                        ' IsSrcFileCustomized; a file only has to read and pass CheckSrcFile.
                        If (ReadSrcFile(SrcFileStream, IniFileData.loc1src1) = True) Then
                            ret = CheckSrcFile(DEST_INDEX_0, SrcFileStream)
                            If (ret = E_RESULT.OK) Then
                                Add_Remove_Asterisk(selectedIndex, DEST_INDEX_0, SrcFileStream)
                                MakeUpdateDataFromByteArray(DEST_INDEX_0, SrcFileStream)
                                filename = IniFileData.loc1src1
                                ' The text box shows only the file name, and the tooltip keeps the
                                ' full path for the user.
                                strFileName = System.IO.Path.GetFileName(filename)
                                .Txt_FileName1.Text = strFileName
                                .ToolTip1.SetToolTip(.Txt_FileName1, filename)
                            Else
                                ' Clearing the stored path stops this file from being retried on
                                ' the next start, and it disables the property button below.
                                IniFileData.loc1src1 = ""
                            End If
                        End If
                    End If
                    .Lbl_Dest1.Visible = True
                    .Txt_FileName1.Visible = True
                    .Btn_Read1.Visible = True
                    .Btn_Property1.Visible = True
                    ' The stored path, after any clearing above, decides whether the property
                    ' button is usable.
                    If (IniFileData.loc1src1 = "") Then
                        .Btn_Property1.Enabled = False
                    Else
                        .Btn_Property1.Enabled = True
                    End If

                    .Lbl_Dest2.Text = LD_Table(selectedIndex, DEST_INDEX_1)
                    If (IniFileData.loc1src2 <> "") Then
                        If (ReadSrcFile(SrcFileStream, IniFileData.loc1src2) = True) Then
                            ret = CheckSrcFile(DEST_INDEX_1, SrcFileStream)
                            If (ret = E_RESULT.OK) Then
                                Add_Remove_Asterisk(selectedIndex, DEST_INDEX_1, SrcFileStream)
                                MakeUpdateDataFromByteArray(DEST_INDEX_1, SrcFileStream)
                                filename = IniFileData.loc1src2
                                strFileName = System.IO.Path.GetFileName(filename)
                                .Txt_FileName2.Text = strFileName
                                .ToolTip1.SetToolTip(.Txt_FileName2, filename)
                            Else
                                IniFileData.loc1src2 = ""
                            End If
                        End If
                    End If
                    .Lbl_Dest2.Visible = True
                    .Txt_FileName2.Visible = True
                    .Btn_Read2.Visible = True
                    .Btn_Property2.Visible = True
                    If (IniFileData.loc1src2 = "") Then
                        .Btn_Property2.Enabled = False
                    Else
                        .Btn_Property2.Enabled = True
                    End If

                    .Lbl_Dest3.Text = LD_Table(selectedIndex, DEST_INDEX_2)
                    If (IniFileData.loc1src3 <> "") Then
                        If (ReadSrcFile(SrcFileStream, IniFileData.loc1src3) = True) Then
                            ret = CheckSrcFile(DEST_INDEX_2, SrcFileStream)
                            If (ret = E_RESULT.OK) Then
                                Add_Remove_Asterisk(selectedIndex, DEST_INDEX_2, SrcFileStream)
                                MakeUpdateDataFromByteArray(DEST_INDEX_2, SrcFileStream)
                                filename = IniFileData.loc1src3
                                strFileName = System.IO.Path.GetFileName(filename)
                                .Txt_FileName3.Text = strFileName
                                .ToolTip1.SetToolTip(.Txt_FileName3, filename)
                            Else
                                IniFileData.loc1src3 = ""
                            End If
                        End If
                    End If
                    .Lbl_Dest3.Visible = True
                    .Txt_FileName3.Visible = True
                    .Btn_Read3.Visible = True
                    .Btn_Property3.Visible = True
                    If (IniFileData.loc1src3 = "") Then
                        .Btn_Property3.Enabled = False
                    Else
                        .Btn_Property3.Enabled = True
                    End If

                    .Lbl_Dest4.Text = LD_Table(selectedIndex, DEST_INDEX_3)
                    If (IniFileData.loc1src4 <> "") Then
                        If (ReadSrcFile(SrcFileStream, IniFileData.loc1src4) = True) Then
                            ret = CheckSrcFile(DEST_INDEX_3, SrcFileStream)
                            If (ret = E_RESULT.OK) Then
                                Add_Remove_Asterisk(selectedIndex, DEST_INDEX_3, SrcFileStream)
                                MakeUpdateDataFromByteArray(DEST_INDEX_3, SrcFileStream)
                                filename = IniFileData.loc1src4
                                strFileName = System.IO.Path.GetFileName(filename)
                                .Txt_FileName4.Text = strFileName
                                .ToolTip1.SetToolTip(.Txt_FileName4, filename)
                            Else
                                IniFileData.loc1src4 = ""
                            End If
                        End If
                    End If
                    .Lbl_Dest4.Visible = True
                    .Txt_FileName4.Visible = True
                    .Btn_Read4.Visible = True
                    .Btn_Property4.Visible = True
                    If (IniFileData.loc1src4 = "") Then
                        .Btn_Property4.Enabled = False
                    Else
                        .Btn_Property4.Enabled = True
                    End If

                    .Lbl_Dest5.Text = LD_Table(selectedIndex, DEST_INDEX_4)
                    If (IniFileData.loc1src5 <> "") Then
                        If (ReadSrcFile(SrcFileStream, IniFileData.loc1src5) = True) Then
                            ret = CheckSrcFile(DEST_INDEX_4, SrcFileStream)
                            If (ret = E_RESULT.OK) Then
                                Add_Remove_Asterisk(selectedIndex, DEST_INDEX_4, SrcFileStream)
                                MakeUpdateDataFromByteArray(DEST_INDEX_4, SrcFileStream)
                                filename = IniFileData.loc1src5
                                strFileName = System.IO.Path.GetFileName(filename)
                                .Txt_FileName5.Text = strFileName
                                .ToolTip1.SetToolTip(.Txt_FileName5, filename)
                            Else
                                IniFileData.loc1src5 = ""
                            End If
                        End If
                    End If
                    .Lbl_Dest5.Visible = True
                    .Txt_FileName5.Visible = True
                    .Btn_Read5.Visible = True
                    .Btn_Property5.Visible = True
                    If (IniFileData.loc1src5 = "") Then
                        .Btn_Property5.Enabled = False
                    Else
                        .Btn_Property5.Enabled = True
                    End If

                    ' Saves IniFileData so that any paths cleared above are kept; each location
                    ' case ends with this call.
                    WriteIniFile(IniFileData)
                ' USA uses slots 1 to 3, read from the loc2 fields, and hides slots 4 and 5.
                Case E_LOCATION.USA
                    .Lbl_Dest1.Text = LD_Table(selectedIndex, DEST_INDEX_0)
                    If (IniFileData.loc2src1 <> "") Then
                        If (ReadSrcFile(SrcFileStream, IniFileData.loc2src1) = True) Then
                            ret = CheckSrcFile(DEST_INDEX_0, SrcFileStream)
                            If (ret = E_RESULT.OK) Then
                                Add_Remove_Asterisk(selectedIndex, DEST_INDEX_0, SrcFileStream)
                                MakeUpdateDataFromByteArray(DEST_INDEX_0, SrcFileStream)
                                filename = IniFileData.loc2src1
                                strFileName = System.IO.Path.GetFileName(filename)
                                .Txt_FileName1.Text = strFileName
                                .ToolTip1.SetToolTip(.Txt_FileName1, filename)
                            Else
                                IniFileData.loc2src1 = ""
                            End If
                        End If
                    End If
                    .Lbl_Dest1.Visible = True
                    .Txt_FileName1.Visible = True
                    .Btn_Read1.Visible = True
                    .Btn_Property1.Visible = True
                    If (IniFileData.loc2src1 = "") Then
                        .Btn_Property1.Enabled = False
                    Else
                        .Btn_Property1.Enabled = True
                    End If

                    .Lbl_Dest2.Text = LD_Table(selectedIndex, DEST_INDEX_1)
                    If (IniFileData.loc2src2 <> "") Then
                        If (ReadSrcFile(SrcFileStream, IniFileData.loc2src2) = True) Then
                            ret = CheckSrcFile(DEST_INDEX_1, SrcFileStream)
                            If (ret = E_RESULT.OK) Then
                                Add_Remove_Asterisk(selectedIndex, DEST_INDEX_1, SrcFileStream)
                                MakeUpdateDataFromByteArray(DEST_INDEX_1, SrcFileStream)
                                filename = IniFileData.loc2src2
                                strFileName = System.IO.Path.GetFileName(filename)
                                .Txt_FileName2.Text = strFileName
                                .ToolTip1.SetToolTip(.Txt_FileName2, filename)
                            Else
                                IniFileData.loc2src2 = ""
                            End If
                        End If
                    End If
                    .Lbl_Dest2.Visible = True
                    .Txt_FileName2.Visible = True
                    .Btn_Read2.Visible = True
                    .Btn_Property2.Visible = True
                    If (IniFileData.loc2src2 = "") Then
                        .Btn_Property2.Enabled = False
                    Else
                        .Btn_Property2.Enabled = True
                    End If

                    .Lbl_Dest3.Text = LD_Table(selectedIndex, DEST_INDEX_2)
                    If (IniFileData.loc2src3 <> "") Then
                        If (ReadSrcFile(SrcFileStream, IniFileData.loc2src3) = True) Then
                            ret = CheckSrcFile(DEST_INDEX_2, SrcFileStream)
                            If (ret = E_RESULT.OK) Then
                                Add_Remove_Asterisk(selectedIndex, DEST_INDEX_2, SrcFileStream)
                                MakeUpdateDataFromByteArray(DEST_INDEX_2, SrcFileStream)
                                filename = IniFileData.loc2src3
                                strFileName = System.IO.Path.GetFileName(filename)
                                .Txt_FileName3.Text = strFileName
                                .ToolTip1.SetToolTip(.Txt_FileName3, filename)
                            Else
                                IniFileData.loc2src3 = ""
                            End If
                        End If
                    End If
                    .Lbl_Dest3.Visible = True
                    .Txt_FileName3.Visible = True
                    .Btn_Read3.Visible = True
                    .Btn_Property3.Visible = True
                    If (IniFileData.loc2src3 = "") Then
                        .Btn_Property3.Enabled = False
                    Else
                        .Btn_Property3.Enabled = True
                    End If

                    ' Hidden slots are never loaded, so their controls keep whatever text they
                    ' already had.
                    .Lbl_Dest4.Visible = False
                    .Txt_FileName4.Visible = False
                    .Btn_Read4.Visible = False
                    .Btn_Property4.Visible = False

                    .Lbl_Dest5.Visible = False
                    .Txt_FileName5.Visible = False
                    .Btn_Read5.Visible = False
                    .Btn_Property5.Visible = False
                    WriteIniFile(IniFileData)
                ' EUROPE uses slots 1 to 4, read from the loc3 fields, and hides slot 5.
                Case E_LOCATION.EUROPE
                    .Lbl_Dest1.Text = LD_Table(selectedIndex, DEST_INDEX_0)
                    If (IniFileData.loc3src1 <> "") Then
                        If (ReadSrcFile(SrcFileStream, IniFileData.loc3src1) = True) Then
                            ret = CheckSrcFile(DEST_INDEX_0, SrcFileStream)
                            If (ret = E_RESULT.OK) Then
                                Add_Remove_Asterisk(selectedIndex, DEST_INDEX_0, SrcFileStream)
                                MakeUpdateDataFromByteArray(DEST_INDEX_0, SrcFileStream)
                                filename = IniFileData.loc3src1
                                strFileName = System.IO.Path.GetFileName(filename)
                                .Txt_FileName1.Text = strFileName
                                .ToolTip1.SetToolTip(.Txt_FileName1, filename)
                            Else
                                IniFileData.loc3src1 = ""
                            End If
                        End If
                    End If
                    .Lbl_Dest1.Visible = True
                    .Txt_FileName1.Visible = True
                    .Btn_Read1.Visible = True
                    .Btn_Property1.Visible = True
                    If (IniFileData.loc3src1 = "") Then
                        .Btn_Property1.Enabled = False
                    Else
                        .Btn_Property1.Enabled = True
                    End If

                    .Lbl_Dest2.Text = LD_Table(selectedIndex, DEST_INDEX_1)
                    If (IniFileData.loc3src2 <> "") Then
                        If (ReadSrcFile(SrcFileStream, IniFileData.loc3src2) = True) Then
                            ret = CheckSrcFile(DEST_INDEX_1, SrcFileStream)
                            If (ret = E_RESULT.OK) Then
                                Add_Remove_Asterisk(selectedIndex, DEST_INDEX_1, SrcFileStream)
                                MakeUpdateDataFromByteArray(DEST_INDEX_1, SrcFileStream)
                                filename = IniFileData.loc3src2
                                strFileName = System.IO.Path.GetFileName(filename)
                                .Txt_FileName2.Text = strFileName
                                .ToolTip1.SetToolTip(.Txt_FileName2, filename)
                            Else
                                IniFileData.loc3src2 = ""
                            End If
                        End If
                    End If
                    .Lbl_Dest2.Visible = True
                    .Txt_FileName2.Visible = True
                    .Btn_Read2.Visible = True
                    .Btn_Property2.Visible = True
                    If (IniFileData.loc3src2 = "") Then
                        .Btn_Property2.Enabled = False
                    Else
                        .Btn_Property2.Enabled = True
                    End If

                    .Lbl_Dest3.Text = LD_Table(selectedIndex, DEST_INDEX_2)
                    If (IniFileData.loc3src3 <> "") Then
                        If (ReadSrcFile(SrcFileStream, IniFileData.loc3src3) = True) Then
                            ret = CheckSrcFile(DEST_INDEX_2, SrcFileStream)
                            If (ret = E_RESULT.OK) Then
                                Add_Remove_Asterisk(selectedIndex, DEST_INDEX_2, SrcFileStream)
                                MakeUpdateDataFromByteArray(DEST_INDEX_2, SrcFileStream)
                                filename = IniFileData.loc3src3
                                strFileName = System.IO.Path.GetFileName(filename)
                                .Txt_FileName3.Text = strFileName
                                .ToolTip1.SetToolTip(.Txt_FileName3, filename)
                            Else
                                IniFileData.loc3src3 = ""
                            End If
                        End If
                    End If
                    .Lbl_Dest3.Visible = True
                    .Txt_FileName3.Visible = True
                    .Btn_Read3.Visible = True
                    .Btn_Property3.Visible = True
                    If (IniFileData.loc3src3 = "") Then
                        .Btn_Property3.Enabled = False
                    Else
                        .Btn_Property3.Enabled = True
                    End If

                    .Lbl_Dest4.Text = LD_Table(selectedIndex, DEST_INDEX_3)
                    If (IniFileData.loc3src4 <> "") Then
                        If (ReadSrcFile(SrcFileStream, IniFileData.loc3src4) = True) Then
                            ret = CheckSrcFile(DEST_INDEX_3, SrcFileStream)
                            If (ret = E_RESULT.OK) Then
                                Add_Remove_Asterisk(selectedIndex, DEST_INDEX_3, SrcFileStream)
                                MakeUpdateDataFromByteArray(DEST_INDEX_3, SrcFileStream)
                                filename = IniFileData.loc3src4
                                strFileName = System.IO.Path.GetFileName(filename)
                                .Txt_FileName4.Text = strFileName
                                .ToolTip1.SetToolTip(.Txt_FileName4, filename)
                            Else
                                IniFileData.loc3src4 = ""
                            End If
                        End If
                    End If
                    .Lbl_Dest4.Visible = True
                    .Txt_FileName4.Visible = True
                    .Btn_Read4.Visible = True
                    .Btn_Property4.Visible = True
                    If (IniFileData.loc3src4 = "") Then
                        .Btn_Property4.Enabled = False
                    Else
                        .Btn_Property4.Enabled = True
                    End If

                    .Lbl_Dest5.Visible = False
                    .Txt_FileName5.Visible = False
                    .Btn_Read5.Visible = False
                    .Btn_Property5.Visible = False
                    WriteIniFile(IniFileData)
                ' CHINA uses slot 1 only, read from loc4src1, and hides slots 2 to 5.
                Case E_LOCATION.CHINA
                    .Lbl_Dest1.Text = LD_Table(selectedIndex, DEST_INDEX_0)
                    If (IniFileData.loc4src1 <> "") Then
                        If (ReadSrcFile(SrcFileStream, IniFileData.loc4src1) = True) Then
                            ret = CheckSrcFile(DEST_INDEX_0, SrcFileStream)
                            If (ret = E_RESULT.OK) Then
                                Add_Remove_Asterisk(selectedIndex, DEST_INDEX_0, SrcFileStream)
                                MakeUpdateDataFromByteArray(DEST_INDEX_0, SrcFileStream)
                                filename = IniFileData.loc4src1
                                strFileName = System.IO.Path.GetFileName(filename)
                                .Txt_FileName1.Text = strFileName
                                .ToolTip1.SetToolTip(.Txt_FileName1, filename)
                            Else
                                IniFileData.loc4src1 = ""
                            End If
                        End If
                    End If
                    .Lbl_Dest1.Visible = True
                    .Txt_FileName1.Visible = True
                    .Btn_Read1.Visible = True
                    .Btn_Property1.Visible = True
                    If (IniFileData.loc4src1 = "") Then
                        .Btn_Property1.Enabled = False
                    Else
                        .Btn_Property1.Enabled = True
                    End If

                    .Lbl_Dest2.Visible = False
                    .Txt_FileName2.Visible = False
                    .Btn_Read2.Visible = False
                    .Btn_Property2.Visible = False

                    .Lbl_Dest3.Visible = False
                    .Txt_FileName3.Visible = False
                    .Btn_Read3.Visible = False
                    .Btn_Property3.Visible = False

                    .Lbl_Dest4.Visible = False
                    .Txt_FileName4.Visible = False
                    .Btn_Read4.Visible = False
                    .Btn_Property4.Visible = False

                    .Lbl_Dest5.Visible = False
                    .Txt_FileName5.Visible = False
                    .Btn_Read5.Visible = False
                    .Btn_Property5.Visible = False
                    WriteIniFile(IniFileData)
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Folds every entry's enabled value into one level: any entry equal to 2 gives 2, otherwise
    ''' any entry equal to 1 gives 1, otherwise 0. For example, {0, 1, 0} gives 1, so Erase is on
    ''' and Write is off, while {1, 2, 0} gives 2 and turns both on. Values other than 1 and 2 count
    ''' as 0.
    ''' </summary>
    Public Sub Update_Enabled_BtnWrite_and_BtnErase()
        Dim i As Integer
        Dim ub As Integer
        Dim retVal As Integer

        retVal = 0
        ub = UBound(tDispTreeViewInfo)

        For i = 0 To ub
            ' Nothing outranks 2, so the scan can stop at the first one.
            If (tDispTreeViewInfo(i).enabled = 2) Then
                retVal = 2
                Exit For
            Else
                If (tDispTreeViewInfo(i).enabled = 1) Then
                    retVal = 1
                End If
            End If
        Next

        With Form_Top
            ' retVal can only be 0, 1 or 2, so these three cases cover every outcome.
            Select Case (retVal)
                Case 0
                    .Btn_Erase.Enabled = False
                    .Btn_Write.Enabled = False
                Case 1
                    .Btn_Erase.Enabled = True
                    .Btn_Write.Enabled = False
                Case 2
                    .Btn_Erase.Enabled = True
                    .Btn_Write.Enabled = True
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Maps a slot number to its property button and disables it. An index outside 0 to 4 matches
    ''' no case and changes nothing.
    ''' </summary>
    Public Sub ChangeToDisabledForPropertyButton(ByVal destIndex As Integer)
        With Form_Top
            Select Case (destIndex)
                Case DEST_INDEX_0
                    .Btn_Property1.Enabled = False
                Case DEST_INDEX_1
                    .Btn_Property2.Enabled = False
                Case DEST_INDEX_2
                    .Btn_Property3.Enabled = False
                Case DEST_INDEX_3
                    .Btn_Property4.Enabled = False
                Case DEST_INDEX_4
                    .Btn_Property5.Enabled = False
            End Select
        End With
    End Sub

End Module
