''' <summary>
''' Event wiring for the custom-setting dialog: most handlers pass straight to *_Job routines, while
''' the rest track combo box edits in three grids against backup values in tMyInfo.tUiInfo. For the
''' DG_TV_CH guard band columns and the DG_Band columns, EditingControlShowing records which cell is
''' being edited in shared tUiInfo fields and attaches a SelectedIndexChanged handler to the combo
''' box editor. CellEndEdit detaches that handler, so it must follow each EditingControlShowing.
''' Each pick is checked by a job routine and is either stored in the backup array or undone.
''' DG_Band and DG_CG scroll together, and leaving the form offers to save when
''' IsChangeCustomSetting reports changes.
''' </summary>
Public Class Form_CustomSetting
    ''' <summary>
    ''' Holds the DG_Band combo editor only between EditingControlShowing and CellEndEdit; Nothing
    ''' means no handler is attached, so CellEndEdit can detach without duplicating or missing one.
    ''' </summary>
    Dim dgv_bandCB As DataGridViewComboBoxEditingControl = Nothing
    ''' <summary>
    ''' Same role as dgv_bandCB for the DG_TV_CH guard band editor.
    ''' </summary>
    Dim dgv_guardBandCB As DataGridViewComboBoxEditingControl = Nothing


    Private Sub Form_CustomSetting_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Load_CustomSetting_Job()
    End Sub
    Private Sub Btn_Setting_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Setting.Click
        Btn_Setting_CustomSetting_Job()
    End Sub
    Private Sub Btn_SaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_SaveAs.Click
        Btn_SaveAs_CustomSetting_Job()
    End Sub
    Private Sub Btn_Close_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Close.Click
        Btn_Close_CustomSetting_Job()
    End Sub

    ''' <summary>
    ''' The Yes branch saves before the form closes, any other answer closes without saving, and
    ''' e.Cancel is never set, so closing always goes ahead.
    ''' </summary>
    Private Sub Form_CustomSetting_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Dim res As Integer = 0

        If IsChangeCustomSetting() = True Then
            res = SubMsg(E_MSG_INDEX.CONFIRM_SAVE, "", "MELMELOR Custom Setting Tool")
            Select Case res
                Case MsgBoxResult.Yes
                    '--------------------------------------
                    'if res = 6, then save it
                    '--------------------------------------
                    Btn_SaveAs_CustomSetting_Job()

                Case MsgBoxResult.No
                    '--------------------------------------
                    'Don't save it
                    'if res = 7, then don't save it
                    '--------------------------------------
                    Exit Select
                Case Else
                    Exit Select
            End Select
        End If

    End Sub


    ''' <summary>
    ''' Only shows a message for certain cells in certain modes; the click itself and any edit that
    ''' follows are not blocked here.
    ''' </summary>
    Private Sub DG_TV_CH_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG_TV_CH.CellClick
        Dim location As Integer
        Dim modeIndex As Integer

        location = IniFileData.location
        modeIndex = tMyInfo.tModelSetting.selectedIndex

        ' Each test parses as (CustomGP_DispState = value) = True, so the block runs when the
        ' state is any one of these three display types.
        If (CustomGP_DispState = D_CUSTOM_DISP_TYPE.D_TYPE_CUSTOMGP_ADD_PRESETGP = True) Or _
           (CustomGP_DispState = D_CUSTOM_DISP_TYPE.D_TYPE_CUSTOMGP_ONLY = True) Or _
           (CustomGP_DispState = D_CUSTOM_DISP_TYPE.D_TYPE_EDIT_CUSTOMGP_ONLY = True) Then            'Case CustomGP of JC and Baseband

            Select Case location
                Case D_LOCATION_VALUE.D_LOCATION_BASEBAND
                    ' Baseband with mode index 1: only column 0, row 7 gets the message.
                    If (modeIndex = 1 And e.ColumnIndex = 0 And e.RowIndex = 7) Then
                        SubMsg(E_MSG_INDEX.ERR_NOT_CHANGE_SETTING, "", "Setting the use frequency band")
                    End If

                Case D_LOCATION_VALUE.D_LOCATION_JC
                    ' JC with mode index 3: column 0, rows 3 and 4 get the message.
                    If (modeIndex = 3) Then
                        If (e.ColumnIndex = 0 And (e.RowIndex = 3 Or e.RowIndex = 4)) Then
                            SubMsg(E_MSG_INDEX.ERR_NOT_CHANGE_SETTING, "", "Setting the use frequency band")
                        End If
                    End If

                Case Else
                    'Do nothing
            End Select

        End If
    End Sub

    ''' <summary>
    ''' The grid reuses its editing control, so the target column is identified anew from the header
    ''' text on every edit.
    ''' </summary>
    Private Sub DG_TV_CH_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DG_TV_CH.EditingControlShowing
        Dim isTargetColumn As Boolean = False

        If TypeOf e.Control Is DataGridViewComboBoxEditingControl Then
            Dim dgv As DataGridView = CType(sender, DataGridView)
            Dim headerText As String = dgv.CurrentCell.OwningColumn.HeaderText

            If (headerText = "Guard band(Lower)") Then
                isTargetColumn = True
                ' Stores a fixed code, 1 for lower and 2 for upper, rather than the grid column
                ' index; dgv_guardBandCB_SelectedIndexChanged switches on this code.
                tMyInfo.tUiInfo.dgv_guardBand_selectedColumnIndex = 1
                tMyInfo.tUiInfo.dgv_guardBand_selectedRowIndex = dgv.CurrentCell.OwningRow.Index
            ElseIf (headerText = "Guard band(Upper)") Then
                isTargetColumn = True
                tMyInfo.tUiInfo.dgv_guardBand_selectedColumnIndex = 2
                tMyInfo.tUiInfo.dgv_guardBand_selectedRowIndex = dgv.CurrentCell.OwningRow.Index

            End If

            If isTargetColumn Then
                dgv_guardBandCB = CType(e.Control, DataGridViewComboBoxEditingControl)
                ' One handler per editing session; DG_TV_CH_CellEndEdit removes it and clears the
                ' field.
                AddHandler dgv_guardBandCB.SelectedIndexChanged, AddressOf dgv_guardBandCB_SelectedIndexChanged
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads the column code and row saved by DG_TV_CH_EditingControlShowing and compares the pick
    ''' against backGuardBandL or backGuardBandU. DG_TV_CH_CellEndEdit_Job reads the pick from
    ''' dgv_guardBand_selectedGuardBandIndex and returns whether it was accepted. If it was, the
    ''' backup takes the pick; if not, the combo box is set back to the backup. That reset raises
    ''' this event again, and the equality check at the top then exits, which stops the recursion.
    ''' </summary>
    Private Sub dgv_guardBandCB_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim isChanged As Boolean
        Dim cb As DataGridViewComboBoxEditingControl = CType(sender, DataGridViewComboBoxEditingControl)
        Dim column As Integer = tMyInfo.tUiInfo.dgv_guardBand_selectedColumnIndex
        Dim row As Integer = tMyInfo.tUiInfo.dgv_guardBand_selectedRowIndex

        Select Case column
            Case 1
                ' If the pick equals the stored lower guard band index, nothing changed and the
                ' job is not run.
                If dgv_guardBandCB.SelectedIndex = tMyInfo.tUiInfo.backGuardBandL(row) Then Exit Sub

                tMyInfo.tUiInfo.dgv_guardBand_selectedGuardBandIndex = dgv_guardBandCB.SelectedIndex

                isChanged = DG_TV_CH_CellEndEdit_Job(column, row)
                If isChanged = True Then
                    tMyInfo.tUiInfo.backGuardBandL(row) = tMyInfo.tUiInfo.dgv_guardBand_selectedGuardBandIndex
                Else
                    dgv_guardBandCB.SelectedIndex = tMyInfo.tUiInfo.backGuardBandL(row)
                End If

            Case 2
                ' Same equality exit for the upper guard band backup.
                If dgv_guardBandCB.SelectedIndex = tMyInfo.tUiInfo.backGuardBandU(row) Then Exit Sub

                tMyInfo.tUiInfo.dgv_guardBand_selectedGuardBandIndex = dgv_guardBandCB.SelectedIndex

                isChanged = DG_TV_CH_CellEndEdit_Job(column, row)
                If isChanged = True Then
                    tMyInfo.tUiInfo.backGuardBandU(row) = tMyInfo.tUiInfo.dgv_guardBand_selectedGuardBandIndex
                Else
                    dgv_guardBandCB.SelectedIndex = tMyInfo.tUiInfo.backGuardBandU(row)
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Detaching here keeps a reused editing control from firing the guard band handler while some
    ''' other column is edited.
    ''' </summary>
    Private Sub DG_TV_CH_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG_TV_CH.CellEndEdit
        If Not (dgv_guardBandCB Is Nothing) Then
            RemoveHandler dgv_guardBandCB.SelectedIndexChanged, AddressOf dgv_guardBandCB_SelectedIndexChanged
            dgv_guardBandCB = Nothing
        End If
    End Sub


    ''' <summary>
    ''' e is passed ByVal, so the reassignment stays local; only changes the job makes to the
    ''' KeyPressEventArgs object itself, such as Handled, reach the text box.
    ''' </summary>
    Private Sub Txt_Custom_Name_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Txt_Custom_Name.KeyPress
        e = Txt_Custom_Name_KeyPress_Job(e)
    End Sub


    ''' <summary>
    ''' Having a handler attached, even an empty one, stops the grid from showing its default error
    ''' dialog for invalid cell values, so such errors are silently dropped.
    ''' </summary>
    Private Sub DG_TV_CH_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DG_TV_CH.DataError

    End Sub

    Private Sub DG_Band_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DG_Band.DataError

    End Sub

    Private Sub DG_CG_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DG_CG.DataError

    End Sub
    ''' <summary>
    ''' Mirrors DG_TV_CH_CellEndEdit for the band combo editor.
    ''' </summary>
    Private Sub DG_Band_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DG_Band.CellEndEdit
        If Not (dgv_bandCB Is Nothing) Then
            RemoveHandler dgv_bandCB.SelectedIndexChanged, AddressOf dgv_bandCB_SelectedIndexChanged
            dgv_bandCB = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Group columns are found by header text: "C" followed by a number in characters 2–3. For
    ''' example "C05" gives 5, which is within 1..CUSTOM_GP_NUM and is stored zero-based as 4. A
    ''' header that starts with C but has no number there makes CInt throw.
    ''' </summary>
    Private Sub DG_Band_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles DG_Band.EditingControlShowing
        Dim isTargetColumn As Boolean = False
        Dim columnIndex As Integer
        Dim headerText As String = ""

        If TypeOf e.Control Is DataGridViewComboBoxEditingControl Then
            Dim dgv As DataGridView = CType(sender, DataGridView)
            headerText = dgv.CurrentCell.OwningColumn.HeaderText

            If (Mid(headerText, 1, 1) = "C") Then
                columnIndex = CInt(Mid(headerText, 2, 2))

                If (columnIndex > 0 And columnIndex <= CUSTOM_GP_NUM) Then
                    isTargetColumn = True
                    tMyInfo.tUiInfo.dgv_band_selectedColumnIndex = columnIndex - 1
                End If
            End If

            If isTargetColumn Then
                dgv_bandCB = CType(e.Control, DataGridViewComboBoxEditingControl)
                AddHandler dgv_bandCB.SelectedIndexChanged, AddressOf dgv_bandCB_SelectedIndexChanged
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same accept-or-revert pattern as the guard band handler, keyed by the zero-based column
    ''' saved in dgv_band_selectedColumnIndex and checked by DG_Band_CellEndEdit_Job; resetting to
    ''' backBandIndex re-enters here and exits at the equality check.
    ''' </summary>
    Private Sub dgv_bandCB_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim isChanged As Boolean
        Dim cb As DataGridViewComboBoxEditingControl = CType(sender, DataGridViewComboBoxEditingControl)
        Dim column As Integer = tMyInfo.tUiInfo.dgv_band_selectedColumnIndex

        If dgv_bandCB.SelectedIndex = tMyInfo.tUiInfo.backBandIndex(column) Then Exit Sub

        tMyInfo.tUiInfo.dgv_band_selectedBandIndex = dgv_bandCB.SelectedIndex

        isChanged = DG_Band_CellEndEdit_Job(column)
        If isChanged = True Then
            tMyInfo.tUiInfo.backBandIndex(column) = tMyInfo.tUiInfo.dgv_band_selectedBandIndex
        Else
            dgv_bandCB.SelectedIndex = tMyInfo.tUiInfo.backBandIndex(column)
        End If

    End Sub

    ''' <summary>
    ''' The changed column is read from e.ColumnIndex, but the change test always uses column 0, the
    ''' Use check box.
    ''' </summary>
    Private Sub DG_TV_CH_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG_TV_CH.CellValueChanged
        Dim tempNum As Integer
        Dim modeIndex As Integer = tMyInfo.tModelSetting.selectedIndex
        Dim boundaryFreq As Integer
        Dim upDownIndex As Integer
        Dim guardBandStep As Integer = IniFileData.guardBandStep

        ' Row -1 is the column header row.
        If (e.RowIndex = -1) Then Exit Sub

        ' Parses as (backup = edited value) = True, so it exits when the check state matches the
        ' backup. Updating the backup right after makes a repeat event for the same state exit
        ' here.
        If (tMyInfo.tUiInfo.backUseCheckBox(e.RowIndex) = DG_TV_CH.Rows(e.RowIndex).Cells(0).EditedFormattedValue = True) Then Exit Sub

        tMyInfo.tUiInfo.backUseCheckBox(e.RowIndex) = DG_TV_CH.Rows(e.RowIndex).Cells(0).EditedFormattedValue
        tempNum = e.ColumnIndex

        Select Case tempNum
            Case 0          'Use
                ' Unchecking Use blanks both value cells in the row.
                If (DG_TV_CH.Rows(e.RowIndex).Cells(0).EditedFormattedValue = False) Then
                    DG_TV_CH.Rows(e.RowIndex).Cells(D_INDEX_DOWN_VALUE).Value = ""
                    DG_TV_CH.Rows(e.RowIndex).Cells(D_INDEX_UP_VALUE).Value = "" 'Clear cells

                Else
                    ' Integer division: for example, with guardBandStep 10 and basicGuardBand 5
                    ' the factor is 2, so a cell 1 value of 3 gives boundaryFreq 6. Cell 2 gives
                    ' the upper value the same way.
                    boundaryFreq = DG_TV_CH.Rows(e.RowIndex).Cells(1).Value * (IniFileData.guardBandStep \ IniFileData.basicGuardBand)
                    upDownIndex = D_INDEX_DOWN  'down
                    Set_Frequency_Val_and_Font(DG_TV_CH, e.RowIndex, D_INDEX_DOWN_VALUE, upDownIndex, modeIndex, guardBandStep, boundaryFreq)

                    boundaryFreq = DG_TV_CH.Rows(e.RowIndex).Cells(2).Value * (IniFileData.guardBandStep \ IniFileData.basicGuardBand)
                    upDownIndex = D_INDEX_UP
                    Set_Frequency_Val_and_Font(DG_TV_CH, e.RowIndex, D_INDEX_UP_VALUE, upDownIndex, modeIndex, guardBandStep, boundaryFreq)

                End If
        End Select

    End Sub

    ''' <summary>
    ''' Both branches commit any dirty cell at once, so a check box click raises CellValueChanged
    ''' right away instead of when focus leaves the cell.
    ''' </summary>
    Private Sub DG_TV_CH_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG_TV_CH.CurrentCellDirtyStateChanged
        If DG_TV_CH.CurrentCellAddress.X = 0 AndAlso DG_TV_CH.IsCurrentCellDirty = True Then
            DG_TV_CH.CommitEdit(DataGridViewDataErrorContexts.Commit)
        ElseIf DG_TV_CH.IsCurrentCellDirty = True Then
            DG_TV_CH.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' Marks a group column as edited, for DG_CG_CellEndEdit to use; column -1 is the row header.
    ''' </summary>
    Private Sub DG_CG_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG_CG.CellValueChanged
        Dim tempNum As Integer

        tempNum = e.ColumnIndex

        If tempNum = -1 Then Exit Sub
        ' Changes made while CustomSettingEvent is not D_ENABLE leave no mark.
        If CustomSettingEvent <> D_CUSTOM_EVENT_TYPE.D_ENABLE Then Exit Sub

        ' The flag array is indexed 0..NUM_CUSTOM_GP inclusive, matching the clearing loop in
        ' DG_CG_CellEndEdit.
        If (tempNum <= NUM_CUSTOM_GP) Then
            tMyInfo.tUiInfo.backAllCustomChannel_ValueChange(tempNum) = True
        End If

    End Sub

    ''' <summary>
    ''' Unlocks channel rows one at a time as they are filled. For example, with 4 channels selected
    ''' and freqNum 2, filling row 1 while row 2 is empty makes row 2 editable and raises freqNum to
    ''' 3. Editing the last row (chIndex 3) never unlocks a further row.
    ''' </summary>
    Private Sub DG_CG_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG_CG.CellEndEdit
        Dim freqIndex, chIndex As Integer
        Dim tempChannel As Integer
        Dim i As Integer
        ' The channel count comes from the selected combo item, so that item must convert to an
        ' Integer.
        tempChannel = CInt(Cmb_CH_Num.SelectedItem)

        freqIndex = e.ColumnIndex
        chIndex = e.RowIndex
        If (freqIndex <= NUM_CUSTOM_GP) And (chIndex <= tempChannel - 1) Then
            If tMyInfo.tUiInfo.backAllCustomChannel_ValueChange(freqIndex) = True Then
                ' The flag is cleared before the checks, so each value change unlocks at most one
                ' row.
                tMyInfo.tUiInfo.backAllCustomChannel_ValueChange(freqIndex) = False

                If tMyInfo.tCustomSetting.tCG(freqIndex).freqNum < tempChannel Then
                    If chIndex < tempChannel - 1 Then
                        If DG_CG.Rows(chIndex).Cells(freqIndex).Value IsNot Nothing Then
                            ' An empty cell holds Nothing; a filled one holds a list index (Integer).
                            If DG_CG.Rows(chIndex + 1).Cells(freqIndex).Value Is Nothing Then
                                DG_CG.Rows(chIndex + 1).Cells(freqIndex).ReadOnly = False
                                tMyInfo.tCustomSetting.tCG(freqIndex).freqNum = tMyInfo.tCustomSetting.tCG(freqIndex).freqNum + 1
                            End If
                        End If
                    End If
                End If
            Else
                ' If the edited column was not flagged, every flag is reset so an earlier flag
                ' cannot carry over to a later edit.
                For i = 0 To NUM_CUSTOM_GP
                    tMyInfo.tUiInfo.backAllCustomChannel_ValueChange(i) = False
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' The two grids share column layout; copying the offset keeps their columns lined up, and the
    ''' other grid's handler copies it back.
    ''' </summary>
    Private Sub DG_Band_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles DG_Band.Scroll
        DG_CG.HorizontalScrollingOffset = DG_Band.HorizontalScrollingOffset
    End Sub
    Private Sub DG_CG_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles DG_CG.Scroll
        DG_Band.HorizontalScrollingOffset = DG_CG.HorizontalScrollingOffset
    End Sub
    ''' <summary>
    ''' Treats the combo box index as the column index in both grids, bringing that group column
    ''' into view in each.
    ''' </summary>
    Private Sub Cmb_GP_Index_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmb_GP_Index.SelectedIndexChanged
        DG_CG.FirstDisplayedScrollingColumnIndex = Cmb_GP_Index.SelectedIndex
        DG_Band.FirstDisplayedScrollingColumnIndex = Cmb_GP_Index.SelectedIndex
    End Sub

    ''' <summary>
    ''' Commits the pick at once so the value is stored before the cell is left.
    ''' </summary>
    Private Sub DG_Band_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG_Band.CurrentCellDirtyStateChanged
        If DG_Band.IsCurrentCellDirty Then
            DG_Band.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub


    Private Sub DG_CG_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG_CG.CurrentCellDirtyStateChanged
        If DG_CG.IsCurrentCellDirty Then
            DG_CG.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
    ''' <summary>
    ''' The rectangles are drawn anew on every paint of the form.
    ''' </summary>
    Private Sub Form_CustomSetting_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        DrawRectangle_CustomSetting()
    End Sub


    Private Sub Cmb_CH_Num_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmb_CH_Num.SelectedIndexChanged
        ' Channel count changes are ignored while no custom group display is selected.
        If CustomGP_DispState = D_CUSTOM_DISP_TYPE.D_TYPE_NO_SELECT Then
            Exit Sub
        End If

        Job_Cmb_CH_Num_SelectedIndexChanged(Cmb_CH_Num.SelectedIndex)

    End Sub

End Class
