''' <summary>
''' Fills and shows Form_Result after an erase, read, write, search or add-device operation, with
''' the shared ResultEvent choosing the title and message set. GetErrorData supplies an error mask;
''' each flagged kind gets the next free label and grid on the form. registerResult then lists the
''' tResult devices whose result code equals that kind. The form is shown and ResultEvent is reset
''' to EVT_RESULT_NONE, so each event is displayed once. Btn_OK_Result_Job closes the form.
''' </summary>
Module Mod_Result


    '------------------------------------------------------------------------------
    '   definition constant 
    '------------------------------------------------------------------------------
    Public Const MAX_RESULT_KIND As Integer = 4         'max result kind


    '------------------------------------------------------------------------------
    '   definition customize command
    '------------------------------------------------------------------------------
    Const STR_TITLE_ERASE_RESULT As String = "Erase"
    ''' <summary>
    ''' Within each group the message number minus one is the index in ErrMsg and the error mask bit
    ''' that shows it, e.g. ERASE_ERR_MSG3 belongs to bit 2.
    ''' </summary>
    Const ERASE_ERR_MSG1 As String = "The process of erasing the custom setting is failed." & vbNewLine _
                                   & "Please erase the custom setting again by using MELMELOR Custom setting tool."
    Const ERASE_ERR_MSG2 As String = "The process of erasing the custom setting is failed." & vbNewLine _
                                   & "After you have updated by using MELMELOR Updater, please erase the custom setting by using MELMELOR Custom setting tool."
    Const ERASE_ERR_MSG3 As String = "The following models did not Erase. Because the destination when you searched is different from the model's destination." _
                                   & "After you click Search button, please click Erase button."
    Const STR_TITLE_WRITE_RESULT As String = "Write"
    Const WRITE_ERR_MSG1 As String = "The process of writing the custom setting is failed." & vbNewLine _
                                   & "Please write the custom setting again by using MELMELOR Custom setting tool."
    Const WRITE_ERR_MSG2 As String = "The process of writing the custom setting is failed." & vbNewLine _
                                   & "After you have updated by using MELMELOR Updater, please write the custom setting by using MELMELOR Custom setting tool."
    Const WRITE_ERR_MSG3 As String = "You will not be able to use by writing a custom setting for the following models. Therefore, MELMELOR Custom Setting Tool did not write a custom setting for the following models."
    Const WRITE_ERR_MSG4 As String = "The following models did not Write. Because the destination when you searched is different from the model's destination." _
                                   & "After you click Search button, please click Write button."
    Const STR_TITLE_READ_RESULT As String = "Read"
    Const READ_ERR_MSG1 As String = "The process of reading the custom setting is failed." & vbNewLine _
                                  & "Please read the custom setting again by using MELMELOR Custom setting tool."
    Const READ_ERR_MSG2 As String = "The process of reading the custom setting is failed." & vbNewLine _
                                  & "After you have updated by using MELMELOR Updater, please read the custom setting by using MELMELOR Custom setting tool."
    Const READ_ERR_MSG3 As String = "The following models did not Read. Because the destination when you searched is different from the model's destination." _
                                  & "After you click Search button, please click Read button."
    Const STR_TITLE_SEARCH_RESULT As String = "Search"
    Const SEARCH_ERR_MSG1 As String = "MELMELOR Custom Setting Tool has detected the following old version models.It is not able to use their models. Please update the latest version by using MELMELOR Updater."
    Const STR_TITLE_ADD_DEVICE_RESULT As String = "Add a new device"
    Const ADD_DEVICE_ERR_MSG1 As String = "MELMELOR Custom Setting Tool has detected the following old version models.It is not able to use their models. Please update the latest version by using MELMELOR Updater."

    '------------------------------------------------------------------------------
    '   load result form
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    ' function name :   Load_Result_Job
    ' return        :   True : OK, False : NG
    '------------------------------------------------------------------------------
    Public Function Load_Result_Job() As Boolean

        ' Returns False only when an error is raised; a ResultEvent that matches no case leaves
        ' the form untouched and still returns True.
        On Error GoTo errLoad_Result_Job

        Dim bitError As Byte
        Dim errKindNum As Integer
        Dim i As Integer

        ' ErrMsg(i) and ErrKindMapping(i) belong to mask bit i. ErrNow counts panels used so far,
        ' so shown messages are packed from panel 0 upward with no gaps.
        Dim ErrMsg(MAX_RESULT_KIND - 1) As String
        Dim ErrKindMapping(MAX_RESULT_KIND - 1) As Integer
        Dim ErrNow As Integer = 0

        bitError = 0
        errKindNum = 0

        '--- get error information
        bitError = GetErrorData()
        errKindNum = GetErrorKindNum(bitError)

        With Form_Result

            ' The three branches follow one pattern and differ in title and in how many message
            ' kinds they define: erase and read three, write four, search and add-device one.
            Select Case ResultEvent

                Case EVT_RESULT_ERASE, EVT_RESULT_READ
                    '------------------------------------------------------------------------------
                    '   case erase or read
                    '------------------------------------------------------------------------------
                    Select Case ResultEvent
                        Case EVT_RESULT_ERASE
                            .Text = STR_TITLE_ERASE_RESULT
                        Case EVT_RESULT_READ
                            .Text = STR_TITLE_READ_RESULT
                    End Select

                    Select Case ResultEvent
                        Case EVT_RESULT_ERASE
                            ErrMsg(0) = ERASE_ERR_MSG1
                            ErrMsg(1) = ERASE_ERR_MSG2
                            ErrMsg(2) = ERASE_ERR_MSG3

                            ' Kinds are numbered from 1, so mask bit i lists the tResult entries
                            ' whose result is i + 1.
                            ErrKindMapping(0) = 1
                            ErrKindMapping(1) = 2
                            ErrKindMapping(2) = 3

                        Case EVT_RESULT_READ
                            ErrMsg(0) = READ_ERR_MSG1
                            ErrMsg(1) = READ_ERR_MSG2
                            ErrMsg(2) = READ_ERR_MSG3

                            ErrKindMapping(0) = 1
                            ErrKindMapping(1) = 2
                            ErrKindMapping(2) = 3
                    End Select

                    '=== initialize result datagridview
                    For i = 0 To MAX_RESULT_KIND - 1
                        ' Grids are emptied first because registerResult fills from row 0 and
                        ' expects no rows already present.
                        .DGV_Results(i).Rows.Clear()
                    Next

                    '=== check err datagridview 
                    For i = 0 To MAX_RESULT_KIND - 1
                        ' Example: with the flags for bits 0 and 2 set, panel 0 shows ErrMsg(0)
                        ' with kind-1 devices and panel 1 shows ErrMsg(2) with kind-3 devices;
                        ' panels 2 and 3 are hidden by the next loop.
                        If ((bitError And Bit8Value(i)) <> 0) Then
                            .Lbl_Results(ErrNow).Text = ErrMsg(i)
                            .Lbl_Results(ErrNow).Visible = True
                            .DGV_Results(ErrNow).Visible = True
                            registerResult(ErrKindMapping(i), .DGV_Results(ErrNow))
                            ErrNow = ErrNow + 1
                        End If
                    Next

                    ' Hides the panels not used this time, which may still hold text from an
                    ' earlier display.
                    For i = ErrNow To MAX_RESULT_KIND - 1
                        .Lbl_Results(i).Text = ""
                        .Lbl_Results(i).Visible = False
                        .DGV_Results(i).Visible = False
                    Next

                    '=== import table
                    For i = 0 To MAX_RESULT_KIND - 1
                        ' Init_dgv_other_setting runs on all four grids, hidden or not, after
                        ' their rows are added.
                        Init_dgv_other_setting(.DGV_Results(i))
                    Next

                    ' The form is shown before ResultEvent is cleared; once cleared, a repeat call
                    ' matches no branch and changes nothing until a new event is set.
                    Form_Result.Visible = True

                    '=== reset ResultEvent
                    ResultEvent = EVT_RESULT_NONE

                Case EVT_RESULT_WRITE
                    '------------------------------------------------------------------------------
                    '   case write
                    '------------------------------------------------------------------------------
                    .Text = STR_TITLE_WRITE_RESULT

                    ' Write is the only event with a fourth message, so all four mask bits can
                    ' produce a panel here.
                    ErrMsg(0) = WRITE_ERR_MSG1
                    ErrMsg(1) = WRITE_ERR_MSG2
                    ErrMsg(2) = WRITE_ERR_MSG3
                    ErrMsg(3) = WRITE_ERR_MSG4

                    ErrKindMapping(0) = 1
                    ErrKindMapping(1) = 2
                    ErrKindMapping(2) = 3
                    ErrKindMapping(3) = 4

                    '=== initialize result datagridview
                    For i = 0 To MAX_RESULT_KIND - 1
                        .DGV_Results(i).Rows.Clear()
                    Next

                    '=== check err datagridview 
                    For i = 0 To MAX_RESULT_KIND - 1
                        If ((bitError And Bit8Value(i)) <> 0) Then
                            .Lbl_Results(ErrNow).Text = ErrMsg(i)
                            .Lbl_Results(ErrNow).Visible = True
                            .DGV_Results(ErrNow).Visible = True
                            registerResult(ErrKindMapping(i), .DGV_Results(ErrNow))
                            ErrNow = ErrNow + 1
                        End If
                    Next

                    For i = ErrNow To MAX_RESULT_KIND - 1
                        .Lbl_Results(i).Text = ""
                        .Lbl_Results(i).Visible = False
                        .DGV_Results(i).Visible = False
                    Next

                    '=== import table
                    For i = 0 To MAX_RESULT_KIND - 1
                        Init_dgv_other_setting(.DGV_Results(i))
                    Next

                    Form_Result.Visible = True

                    '=== reset ResultEvent
                    ResultEvent = EVT_RESULT_NONE

                ' Search and add-device set only message 0 with kind 1.
                Case EVT_RESULT_SEARCH, EVT_RESULT_ADD_DEVICE
                    '------------------------------------------------------------------------------
                    '   case search or add a new device
                    '------------------------------------------------------------------------------
                    Select Case ResultEvent
                        Case EVT_RESULT_SEARCH
                            .Text = STR_TITLE_SEARCH_RESULT
                        Case EVT_RESULT_ADD_DEVICE
                            .Text = STR_TITLE_ADD_DEVICE_RESULT
                    End Select

                    Select Case ResultEvent
                        Case EVT_RESULT_SEARCH
                            ErrMsg(0) = SEARCH_ERR_MSG1
                            ErrKindMapping(0) = 1
                        Case EVT_RESULT_ADD_DEVICE
                            ErrMsg(0) = ADD_DEVICE_ERR_MSG1
                            ErrKindMapping(0) = 1
                    End Select

                    '=== initialize result datagridview
                    For i = 0 To MAX_RESULT_KIND - 1
                        .DGV_Results(i).Rows.Clear()
                    Next

                    '=== check err datagridview 
                    For i = 0 To MAX_RESULT_KIND - 1
                        If ((bitError And Bit8Value(i)) <> 0) Then
                            .Lbl_Results(ErrNow).Text = ErrMsg(i)
                            .Lbl_Results(ErrNow).Visible = True
                            .DGV_Results(ErrNow).Visible = True
                            registerResult(ErrKindMapping(i), .DGV_Results(ErrNow))
                            ErrNow = ErrNow + 1
                        End If
                    Next

                    For i = ErrNow To MAX_RESULT_KIND - 1
                        .Lbl_Results(i).Text = ""
                        .Lbl_Results(i).Visible = False
                        .DGV_Results(i).Visible = False
                    Next

                    '=== import table
                    For i = 0 To MAX_RESULT_KIND - 1
                        Init_dgv_other_setting(.DGV_Results(i))
                    Next

                    Form_Result.Visible = True

                    '=== reset ResultEvent
                    ResultEvent = EVT_RESULT_NONE

            End Select

        End With

        Load_Result_Job = True
        Exit Function

errLoad_Result_Job:
        Load_Result_Job = False
    End Function

    '------------------------------------------------------------------------------
    ' function name :   registerResult
    '------------------------------------------------------------------------------
    Private Sub registerResult(ByVal compResult As Integer, ByRef pObj As Object)
        ' Puts into the first column of pObj the device of every tResult entry whose result equals
        ' compResult, in tResult order. A first pass adds one row per match and a second pass
        ' fills them by position from row 0. Example: results 1, 3, 1 with compResult 1 add two
        ' rows holding the devices of entries 0 and 2. pObj is late-bound, so it only needs Rows
        ' with Add and indexed Cells.
        Dim i As Integer
        Dim Now_Row As Integer = 0

        '=== register result to datagridview
        For i = 0 To UBound(tResult)
            If tResult(i).result = compResult Then
                pObj.Rows.Add()
            End If
        Next i
        For i = 0 To UBound(tResult)
            If tResult(i).result = compResult Then
                pObj.Rows(Now_Row).Cells(0).Value = tResult(i).device
                Now_Row = Now_Row + 1
            End If
        Next i
    End Sub

    '------------------------------------------------------------------------------
    '   push button on form result
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    ' function name :   Btn_OK_Result_Job
    ' return        :   True : OK, False : NG
    '------------------------------------------------------------------------------
    Public Function Btn_OK_Result_Job() As Boolean

        ' Returns False only if closing the form raises an error.
        On Error GoTo errBtn_OK_Result_Job

        '=== Close Form
        Form_Result.Close()

        Btn_OK_Result_Job = True
        Exit Function

errBtn_OK_Result_Job:
        Btn_OK_Result_Job = False

    End Function

End Module
