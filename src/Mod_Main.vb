' Builds the channel tables for one configured location from two files in the application folder,
' then opens either the region dialog or the main window. Load_Main_Job runs the steps in order.
' ReadIniFile fills IniFileData, whose location every later step reads. ReadTVChannelFile sizes
' and fills each destination's tTVChannel. WriteIniFile and IsFileExsist write the settings back
' in a fixed key order and blank source paths whose files are gone. The array subs must follow
' that order: make_Band_All_Freq counts channels in tBand_Group_Ch, which must already be loaded,
' and Init_Array_Size_UpdateData sizes its buffers from the filled tTVChannel.
Imports System.IO

''' <summary>
''' Startup sequence. Reads MELMELOR_CST.ini and TV_Channel_Table.csv from the application folder, builds
''' the per-destination channel tables and opens the first window.
''' </summary>
Module Mod_Main

    '######################################################################################
    '##
    '##  Function Name   : Load_Main_Job
    '##
    '##  Category        : Initialize
    '##
    '##  Summary         : 初期処理
    '##
    '##  Discription     :
    '##
    '##  Return          :
    '##
    '##  Remark          :
    '##
    '##  History         : 2010.11.09
    '##                    2010.11.29 'Form_Top.Show --> Form_RegionSetting.ShowDialog
    '##                                   'Form_RegionSetting呼び出し後に、Form_Top.Show 呼び出し
    '######################################################################################
    Public Sub Load_Main_Job()

        ' Any run-time error here, or one that a called routine does not handle itself, jumps to
        ' CatchSub. CatchSub shows the settings-file message and ends the process, so a bad
        ' channel file is reported under that same message.
        On Error GoTo CatchSub

        ' tMyInfo is set up first because every later step, including the resize just below,
        ' writes into it.
        Call tMyInfo.Initialize()

        ' A bound of NUM_CUSTOM_GP gives NUM_CUSTOM_GP + 1 entries, one per custom group index
        ' from 0 to NUM_CUSTOM_GP. Init_Array_Size_UpdateData loops over the same range.
        ReDim tMyInfo.tUiInfo.backAllCustomChannel_ValueChange(NUM_CUSTOM_GP)

        '------------------------------------------------------------------------------
        '   iniファイル読み込み
        '------------------------------------------------------------------------------
        If ReadIniFile() = False Then GoTo CatchSub

        ' Only 0 and 1 reach this point. A value of 1 opens the region dialog modally; once it
        ' closes, this sub returns if its OK opened the main window and ends the program otherwise.
        ' A value of 0 loads the tables and opens the main window directly.
        If IniFileData.selLocDisp = 1 Then
            '------------------------------------------------------------------------------
            '   Region Setting 表示
            '------------------------------------------------------------------------------
            RegionSettingEvent = EVT_REGION_SETTING_INIT
            Form_RegionSetting.ShowDialog()
            If Form_Top.Visible = False Then End
        Else
            '------------------------------------------------------------------------------
            '   Region Setting 無表示は Main 表示へ   '2010.11.11
            '------------------------------------------------------------------------------
            ReDim tMyInfo.tDest(LDNum_Table(IniFileData.location - 1) - 1)

            '------------------------------------------------------------------------------
            '   TVチャンネルファイルの読み込み
            '------------------------------------------------------------------------------
            If ReadTVChannelFile() = False Then GoTo CatchSub

            '------------------------------------------------------------------------------
            '   iniファイルに書き込み
            '------------------------------------------------------------------------------
            Call WriteIniFile(IniFileData)

            '------------------------------------------------------------------------------
            '   指定のファイルが存在するか調べる
            '------------------------------------------------------------------------------
            Call IsFileExsist()

            '------------------------------------------------------------------------------
            '   バンドチャンネル、各機能に必要なデータ格納
            '------------------------------------------------------------------------------
            Call Load_ChannelPlan_Job()

            '------------------------------------------------------------------------------
            '   V1に対してEEPROM残容量処理(コストダウンのため)
            '------------------------------------------------------------------------------
            Call SetRemainEepPageNumForV1()

            '------------------------------------------------------------------------------
            '   バンドデータのサイズ合わせ
            '------------------------------------------------------------------------------
            Call Init_Array_Size_BandAllFreq()

            '------------------------------------------------------------------------------
            '   アプデートデータの配列サイズ初期化
            '------------------------------------------------------------------------------
            Call Init_Array_Size_UpdateData()

            ' By this point every table the main window reads has been built. tDest was sized from
            ' LDNum_Table before ReadTVChannelFile resized each tTVChannel inside it. The band
            ' groups were loaded before Init_Array_Size_BandAllFreq counted their channels, and
            ' tTVChannel was filled before Init_Array_Size_UpdateData sized tCS_TVBand from it.
            Form_Top.Visible = False                     '2010.11.29'2010.11.09
            ' ShowDialog raises an error on a form that is already visible, which is why Form_Top
            ' is hidden on the line above. The call returns only when the main window closes, and
            ' the sub then exits through the normal path.
            Form_Top.ShowDialog()                        '2010.11.29'2010.11.09
        End If

        ' Keeps the normal path from falling through into the error handler below.
        Exit Sub
CatchSub:
        ' Reached from a False result of either reader or from any trapped error. The message
        ' index is the settings-file one in every case, and End then stops the program.
        Call SubMsg(E_MSG_INDEX.ERR_INI_FILE, "", Form_Top.Text)
        End
    End Sub

    '######################################################################################
    '##
    '##  Function Name   : ReadIniFile
    '##
    '##  Category        :
    '##
    '##  Summary         : iniファイル読み込み
    '##
    '##  Discription     :
    '##
    '##  Return          : Boolean
    '##
    '##  Remark          :
    '##
    '##  History         : 08/01/2008
    '######################################################################################
    Function ReadIniFile() As Boolean

        Dim sr As IO.StreamReader                           'INI file
        Dim tmpString As String                             '一時用文字列
        Dim tmpCHList As String                             'CHリスト
        Dim tmpKind As String                               '読み込み用
        Dim iniIndex As Integer                             'INIパラメーターのインデックス
        Dim tData As T_INI_FILE                             'テンポラリ格納

        ' Any error, including a value that CByte or CInt cannot convert, goes to CatchFunction
        ' and returns False. IniFileData keeps its previous contents in that case, because it is
        ' replaced only after both checks pass.
        On Error GoTo CatchFunction

        '============================================================
        '   初期化
        '============================================================
        sr = New IO.StreamReader(My.Application.Info.DirectoryPath & "\MELMELOR_CST.ini")
        ReadIniFile = False
        ' A key that is absent from the file keeps whatever value InitData gives tData.
        tData.InitData()                                    'INITデータ一時作業用クリア

        '============================================================
        '   データを読み込む
        '============================================================
        While sr.Peek > -1
            ' Each line is tested against every name in IniFileItem. A line matches when it
            ' contains the name followed by "=" anywhere in it, and a key that appears twice takes
            ' the value from its later line.
            tmpString = sr.ReadLine()
            '------------------------------------------------------------
            '   各項目をチェック
            '------------------------------------------------------------
            For iniIndex = 0 To UBound(IniFileItem)
                '------------------------------------------------------------
                '要素があった
                '------------------------------------------------------------
                If InStr(tmpString, IniFileItem(iniIndex) & "=") <> 0 Then

                    ' Only the names handled below are stored. A name in IniFileItem that has no
                    ' case here is matched and then ignored.
                    Select Case IniFileItem(iniIndex)
                        Case "Location"
                            ' Replace strips the key text and CByte parses the rest, so
                            ' "Location=2" gives 2. A non-number or a value outside 0 to 255
                            ' raises an error, and the whole read then fails.
                            tData.location = CByte(tmpString.Replace("Location=", ""))
                        Case "LocationDispFlag"                   '2010.11.11
                            tData.selLocDisp = CByte(tmpString.Replace("LocationDispFlag=", ""))   '2010.11.11
                        Case "Loc1src1"
                            ' Source paths are kept as the raw text after the key, with no
                            ' trimming. IsFileExsist later tests them with File.Exists.
                            tData.loc1src1 = tmpString.Replace("Loc1src1=", "")
                        Case "Loc1src2"
                            tData.loc1src2 = tmpString.Replace("Loc1src2=", "")
                        Case "Loc1src3"
                            tData.loc1src3 = tmpString.Replace("Loc1src3=", "")
                        Case "Loc1src4"
                            tData.loc1src4 = tmpString.Replace("Loc1src4=", "")
                        Case "Loc1src5"
                            tData.loc1src5 = tmpString.Replace("Loc1src5=", "")
                        Case "Loc2src1"
                            tData.loc2src1 = tmpString.Replace("Loc2src1=", "")
                        Case "Loc2src2"
                            tData.loc2src2 = tmpString.Replace("Loc2src2=", "")
                        Case "Loc2src3"
                            tData.loc2src3 = tmpString.Replace("Loc2src3=", "")
                        Case "Loc3src1"
                            tData.loc3src1 = tmpString.Replace("Loc3src1=", "")
                        Case "Loc3src2"
                            tData.loc3src2 = tmpString.Replace("Loc3src2=", "")
                        Case "Loc3src3"
                            tData.loc3src3 = tmpString.Replace("Loc3src3=", "")
                        Case "Loc3src4"
                            tData.loc3src4 = tmpString.Replace("Loc3src4=", "")
                        Case "Loc4src1"
                            tData.loc4src1 = tmpString.Replace("Loc4src1=", "")

                        Case "BasicGuardBand"
                            ' The guard band values are parsed with CInt and stored without any
                            ' range check in this function.
                            tData.basicGuardBand = CInt(tmpString.Replace("BasicGuardBand=", ""))
                        Case "GuardBandStep"
                            tData.guardBandStep = CInt(tmpString.Replace("GuardBandStep=", ""))
                        Case "GuardBandStepNum"
                            tData.guardBandStepNum = CInt(tmpString.Replace("GuardBandStepNum=", ""))

                        Case "AddReceiverNum"
                            tData.addReceiverNum = CInt(tmpString.Replace("AddReceiverNum=", ""))
                            ' This pre-sizes the list from the count, but the AddReceiverKind line
                            ' replaces the array with whatever Split returns. The final length
                            ' therefore follows the comma count, not this number: AddReceiverNum=3
                            ' with "A,B" leaves two entries. If the count line came after the list
                            ' line, this ReDim would wipe the list, which is why WriteIniFile
                            ' writes the count first.
                            ReDim tData.addReceiverKind(tData.addReceiverNum - 1)
                        Case "AddReceiverKind"
                            tmpKind = tmpString.Replace("AddReceiverKind=", "")
                            ' Trim removes spaces only at the two ends, so a space after a comma
                            ' stays part of the next item.
                            tmpKind = Trim(tmpKind)                                                    '2010.07.27
                            tData.addReceiverKind = Split(tmpKind, ",")

                        Case "CustomCHListNum"
                            tData.customCHListNum = CInt(tmpString.Replace("CustomCHListNum=", ""))
                            ' As with the receiver list, the Split on the CustomCHList line
                            ' decides the final size of customCHList.
                            ReDim tData.customCHList(tData.customCHListNum - 1)
                        Case "CustomCHList"
                            tmpCHList = tmpString.Replace("CustomCHList=", "")
                            tmpCHList = Trim(tmpCHList)                                                '2010.07.27
                            tData.customCHList = Split(tmpCHList, ",")

                    End Select
                End If
            Next
        End While

        '============================================================
        '   パラメーターチェック
        '============================================================
        If tData.location <= 0 Or tData.location > MAX_LOCATION Then GoTo CatchFunction

        '------------------------------------------------------------
        '   2010.11.11
        '   LocationDispFlag 値不正ならば、Region表示
        '------------------------------------------------------------
        If tData.selLocDisp > MAX_SEL_LOC_DISP Then      '0:Region表示、1:Region無表示
            ' A location outside 1 to MAX_LOCATION, or a display flag above MAX_SEL_LOC_DISP,
            ' fails the read, and Load_Main_Job then ends the program.
            GoTo CatchFunction
        End If

        ' True is set only after both checks above have passed.
        ReadIniFile = True
        '============================================================
        '   退避
        '============================================================
        ReDim IniFileData.addReceiverKind(tData.addReceiverNum - 1)
        ' IniFileData is replaced as a whole only here, so a failed read never leaves half-parsed
        ' values in it.
        IniFileData = tData

        '============================================================
        '   ファイルCLOSE
        '============================================================

        sr.Close()
        sr = Nothing
        Exit Function

' The handler closes the reader too, so a failed parse does not leave the settings file open.
CatchFunction:
        '============================================================
        '   ファイルCLOSE
        '============================================================
        sr.Close()
        sr = Nothing
        ReadIniFile = False
    End Function

    '######################################################################################
    '##
    '##  Function Name   : WriteIniFile
    '##
    '##  Category        :
    '##
    '##  Summary         : iniファイル書き込み
    '##
    '##  Discription     : WriteLineすると改行コードがCR+LF(￢)になるので注意
    '##
    '##  Return          : Boolean
    '##
    '##  Remark          :
    '##
    '##  History         : 08/01/2008
    '######################################################################################
    Function WriteIniFile(ByRef pIniData As T_INI_FILE) As Boolean

        Dim i As Integer
        Dim sw As IO.StreamWriter                           'INI file
        Dim tmpString1 As String                            '一時用文字列

        ' On any error the writer is closed and False is returned. Load_Main_Job and IsFileExsist
        ' do not look at the result.
        On Error GoTo CatchFunction

        '============================================================
        '   初期化
        '============================================================
        sw = New IO.StreamWriter(My.Application.Info.DirectoryPath & "\MELMELOR_CST.ini")
        ' Opening the writer has already emptied the existing file. The new content is built as
        ' one string and written with a single Write, with each line ended by an explicit vbCrLf.
        WriteIniFile = False

        '============================================================
        '   書き込み文字列生成
        '============================================================
        'Location情報
        tmpString1 = "Location=" & pIniData.location & vbCrLf

        '------------------------------------------------------------
        '   表示フラグ情報
        '------------------------------------------------------------
        tmpString1 = tmpString1 & "LocationDispFlag=" & pIniData.selLocDisp & vbCrLf  '2010.11.11

        'ソースファイル情報(LOC1SRC1-LOC4SRC1)
        tmpString1 = tmpString1 & "Loc1src1=" & pIniData.loc1src1 & vbCrLf
        tmpString1 = tmpString1 & "Loc1src2=" & pIniData.loc1src2 & vbCrLf
        tmpString1 = tmpString1 & "Loc1src3=" & pIniData.loc1src3 & vbCrLf
        tmpString1 = tmpString1 & "Loc1src4=" & pIniData.loc1src4 & vbCrLf
        tmpString1 = tmpString1 & "Loc1src5=" & pIniData.loc1src5 & vbCrLf

        tmpString1 = tmpString1 & "Loc2src1=" & pIniData.loc2src1 & vbCrLf
        tmpString1 = tmpString1 & "Loc2src2=" & pIniData.loc2src2 & vbCrLf
        tmpString1 = tmpString1 & "Loc2src3=" & pIniData.loc2src3 & vbCrLf

        tmpString1 = tmpString1 & "Loc3src1=" & pIniData.loc3src1 & vbCrLf
        tmpString1 = tmpString1 & "Loc3src2=" & pIniData.loc3src2 & vbCrLf
        tmpString1 = tmpString1 & "Loc3src3=" & pIniData.loc3src3 & vbCrLf
        tmpString1 = tmpString1 & "Loc3src4=" & pIniData.loc3src4 & vbCrLf

        tmpString1 = tmpString1 & "Loc4src1=" & pIniData.loc4src1 & vbCrLf

        'ガードバンド等情報
        tmpString1 = tmpString1 & "BasicGuardBand=" & pIniData.basicGuardBand & vbCrLf
        tmpString1 = tmpString1 & "GuardBandStep=" & pIniData.guardBandStep & vbCrLf
        tmpString1 = tmpString1 & "GuardBandStepNum=" & pIniData.guardBandStepNum & vbCrLf

        '拡張受信機種リスト
        tmpString1 = tmpString1 & "AddReceiverNum=" & pIniData.addReceiverNum & vbCrLf
        ' The count goes out before the list because ReadIniFile re-sizes the array when it reads
        ' the count line. Items are joined with commas and the last one ends the line, so items A,
        ' B and C give "AddReceiverKind=A,B,C".
        tmpString1 = tmpString1 & "AddReceiverKind="
        ' The count written above is the stored field; it is not recomputed from the array length.
        For i = 0 To UBound(pIniData.addReceiverKind)
            '改行
            If i = UBound(pIniData.addReceiverKind) Then
                tmpString1 = tmpString1 & pIniData.addReceiverKind(i) & vbCrLf
            Else
                tmpString1 = tmpString1 & pIniData.addReceiverKind(i) & ","
            End If
        Next

        'カスタムチャンネルリスト
        tmpString1 = tmpString1 & "CustomCHListNum=" & pIniData.customCHListNum & vbCrLf
        ' Custom channel entries are joined the same way, and ReadIniFile splits them back on the
        ' commas. An item that contains a comma would therefore come back as two items.
        tmpString1 = tmpString1 & "CustomCHList="

        For i = 0 To UBound(pIniData.customCHList)
            '改行
            If i = UBound(pIniData.customCHList) Then
                tmpString1 = tmpString1 & pIniData.customCHList(i) & vbCrLf
            Else
                tmpString1 = tmpString1 & pIniData.customCHList(i) & ","
            End If
        Next

        '============================================================
        '   書き込み
        '============================================================
        sw.Write(tmpString1)

        '============================================================
        '   ファイルCLOSE
        '============================================================
        sw.Close()
        ' True is set only after Close has flushed the file. A failure while flushing goes to the
        ' handler instead.
        WriteIniFile = True
        sw = Nothing
        Exit Function

CatchFunction:
        '============================================================
        '   ファイルCLOSE
        '============================================================
        sw.Close()
        sw = Nothing
        WriteIniFile = False
    End Function

    '######################################################################################
    '##
    '##  Function Name   : ReadTVChannelFile
    '##
    '##  Category        :
    '##
    '##  Summary         : TVチャンネルファイル読み込み
    '##
    '##  Discription     :
    '##
    '##  Return          : Boolean
    '##
    '##  Remark          :
    '##
    '##  History         : 06/26/2009
    '######################################################################################
    Function ReadTVChannelFile() As Boolean

        Dim j As Integer                                    'ループ変数
        Dim srName As IO.StreamReader                       'TVチャンネル名ファイル
        Dim srFreq As IO.StreamReader                       '周波数ファイル
        Dim tmpString As String                             'ファイル読み込み文字列
        Dim tmpSplit() As String                            ',で分けた文字列格納用
        Dim maxArraySize() As Integer                       '格納する配列のサイズ
        Dim maxCH As Integer                                '全てのデスティネーションを見た時の最大チャンネル数
        ' Column 2 of a matched row, used as the destination slot in maxArraySize.
        Dim tmpLinCode As Integer                           '既に発売済みのLocationのローカルコードに置き換えた変数
        ' Column 3 of a row, which is the channel's index within its destination's tTVChannel.
        Dim tmpCount As Integer                             'チャンネル数用変数
        Dim tmpName As String                               '名前用変数
        Dim tmpIndex As Integer                             'インデックス用変数
        Dim tmpStartFreq As Integer                         '開始周波数用スクラッチパッド
        Dim tmpEndFreq As Integer                           '終了周波数用スクラッチパッド

        On Error GoTo CatchFunction

        '============================================================
        '   初期
        '============================================================
        srName = New IO.StreamReader(My.Application.Info.DirectoryPath & "\TV_Channel_Table.csv")
        ' Two readers over the same file give two passes. srName finds the highest channel index
        ' for each destination before any array is resized, and srFreq then fills the entries.
        srFreq = New IO.StreamReader(My.Application.Info.DirectoryPath & "\TV_Channel_Table.csv")
        ReadTVChannelFile = False
        ' One size slot per column of LDCode_Table. Length \ 4 treats the table as four rows, one
        ' per location, so a 4 x 5 table gives slots 0 to 4.
        ReDim maxArraySize(LDCode_Table.Length \ 4 - 1)
        ' This is the zero-based row of LDCode_Table and LDNum_Table for the configured location:
        ' Location=1 uses row 0.
        tmpIndex = IniFileData.location - 1

        '============================================================
        '   それぞれのデスティネーション毎のtTVChannelをリサイズ
        '============================================================
        tmpString = srName.ReadLine()       '1行目は飛ばす。noheaderを使わないため
        ' Peek returns -1 at the end of the stream, so the loop reads through to the last line.
        While srName.Peek > -1
            tmpString = srName.ReadLine()
            ' Column layout: 0 location, 1 local code, 2 destination slot, 3 channel index, 4
            ' display flag, 5 name, 6 start frequency, 7 end frequency. This pass reads only the
            ' first four columns.
            tmpSplit = Split(tmpString, ",")
            'そのロケーションかどうか
            If CInt(tmpSplit(0)) = IniFileData.location Then
                'ローカルコード比較
                For j = 0 To LDCode_Table.Length \ 4 - 1
                    '同じローカルコードがあった
                    If CInt(tmpSplit(1)) = LDCode_Table(tmpIndex, j) Then
                        '暫定ローカルコードに差し替え
                        tmpLinCode = CInt(tmpSplit(2))
                        'dispFlagあるいはstartFreqあるいはendFreqいずれかの要素数が満たしているかをチェック
                        tmpCount = CInt(tmpSplit(3))
                        ' Keeps the largest channel index seen for each slot. For example, rows
                        ' with indexes 0 to 62 in slot 1 leave maxArraySize(1) = 62, and the
                        ' resize below then gives tTVChannel bounds 0 to 62, which is 63 entries.
                        ' A slot number past the end of maxArraySize raises an error and the read
                        ' fails.
                        If maxArraySize(tmpLinCode) < tmpCount Then
                            maxArraySize(tmpLinCode) = tmpCount
                        End If
                        'maxCHより大きい場合更新
                        If maxCH < tmpLinCode Then
                            maxCH = tmpLinCode
                        End If
                    End If
                Next
            End If
        End While

        '============================================================
        'それぞれのデスティネーション毎のチャンネル数が決まったので配列サイズ拡張
        '============================================================
        Select Case tmpIndex + 1
            ' Both cases resize the same way. The count of destinations comes from LDNum_Table,
            ' the same table Load_Main_Job used to size tDest, and Preserve keeps any entries
            ' already in tTVChannel.
            Case E_LOCATION.JAPAN
                '全てのデスティネーションの名前等設定用配列を確保
                For j = 0 To LDNum_Table(tmpIndex) - 1
                    ' Slot j of maxArraySize sizes destination j. The fill pass below, however,
                    ' writes to the destination whose position j in LDCode_Table matched the row's
                    ' local code. Column 2 of each row must therefore equal that position, or an
                    ' index can fall outside the array and fail the read.
                    ReDim Preserve tMyInfo.tDest(j).tTVChannel(maxArraySize(j))
                Next
            Case E_LOCATION.USA, E_LOCATION.EUROPE, E_LOCATION.CHINA
                '全てのロケーションの名前等設定用配列を確保

                'StackOverFlow対策
                For j = 0 To LDNum_Table(tmpIndex) - 1
                    ReDim Preserve tMyInfo.tDest(j).tTVChannel(maxArraySize(j))
                Next
        End Select

        '============================================================
        'dispFlagあるいはstartFreqあるいはendFreqいずれかの要素数が満たしているかをチェック
        'それぞれのデスティネーション毎のdispFlagあるいはstartFreqあるいはendFreqをリサイズ
        '============================================================

        'CH名
        tmpString = srFreq.ReadLine()       '1行目は飛ばす。noheader

        '各機能に必要な初期設定格納
        While srFreq.Peek > -1
            tmpString = srFreq.ReadLine()
            ' This uses the same filter as the first pass, but every matching row now needs all
            ' eight columns. A shorter row raises an error and the function returns False.
            tmpSplit = Split(tmpString, ",")
            'そのロケーションかどうか
            If CInt(tmpSplit(0)) = IniFileData.location Then
                'ローカルコード比較
                For j = 0 To LDCode_Table.Length \ 4 - 1
                    '同じローカルコードがあった
                    If CInt(tmpSplit(1)) = LDCode_Table(tmpIndex, j) Then
                        'テレビチャンネル名
                        tmpName = tmpSplit(5)
                        'ローカルコードに対する情報格納
                        tmpLinCode = CInt(tmpSplit(2))
                        ' Column 3 is the index written in tTVChannel. A second row with the same
                        ' index for a destination overwrites the first, and an index the file
                        ' never names keeps whatever the entry held before.
                        tmpCount = CInt(tmpSplit(3))
                        tmpStartFreq = CInt(tmpSplit(6))
                        ' Both frequencies are stored as parsed, without comparing them to each
                        ' other.
                        tmpEndFreq = CInt(tmpSplit(7))

                        '名前
                        tMyInfo.tDest(j).tTVChannel(tmpCount).name = tmpName
                        '表示フラグ
                        If CInt(tmpSplit(4)) <> 0 Then        '0以外を全て表示
                            ' Any non-zero flag, such as 1 or 2, marks the channel as shown; only
                            ' 0 hides it.
                            tMyInfo.tDest(j).tTVChannel(tmpCount).dispFlag = True
                        Else
                            tMyInfo.tDest(j).tTVChannel(tmpCount).dispFlag = False
                        End If
                        '開始周波数
                        tMyInfo.tDest(j).tTVChannel(tmpCount).startFreq = tmpStartFreq
                        '終了周波数
                        tMyInfo.tDest(j).tTVChannel(tmpCount).endFreq = tmpEndFreq
                    End If
                Next
            End If
        End While

        ' Success is set before closing, so an error from Close still reaches the handler and
        ' turns the result back to False.
        ReadTVChannelFile = True

        '============================================================
        '   ファイルCLOSE
        '============================================================
        srName.Close()
        srFreq.Close()

        srName = Nothing
        srFreq = Nothing
        Exit Function

' Both readers are closed in the handler as well. The caller treats False like a settings-file
' failure and ends the program.
CatchFunction:
        '============================================================
        '   ファイルCLOSE
        '============================================================
        srName.Close()
        srFreq.Close()
        srName = Nothing
        srFreq = Nothing
        ReadTVChannelFile = False
    End Function

    '######################################################################################
    '##
    '##  Function Name   : IsFileExsist
    '##
    '##  Category        :
    '##
    '##  Summary         : 指定のファイルが存在するかを調べ、無ければINIファイル情報を消去
    '##
    '##  Discription     :
    '##
    '##  Return          : Boolean
    '##
    '##  Remark          :
    '##
    '##  History         : 04/15/2010
    '######################################################################################
    Function IsFileExsist() As Boolean

        ' Set when any path is blanked, so the file is rewritten at most once per call.
        Dim changeFlag1 As Boolean                          '変更した場合、書き込む必要が有る
        Dim changeFlag2 As Boolean                          'リージョンの変更処理を行っていない

        ' An error goes to CatchFunction and makes the result False. Load_Main_Job does not check
        ' the result.
        On Error GoTo CatchFunction

        '============================================================
        '   初期
        '============================================================
        changeFlag1 = False
        changeFlag2 = False

        ' Only the source paths of the current location are checked; the EUROPE case, for example,
        ' looks only at loc3src1 to loc3src4. Paths stored for the other locations are not tested.
        Select Case IniFileData.location
            Case E_LOCATION.JAPAN
                ' An empty path is left alone. A non-empty path that File.Exists cannot find is
                ' blanked; a relative path is looked up from the current directory.
                If IniFileData.loc1src1 <> "" Then
                    If File.Exists(IniFileData.loc1src1) = False Then
                        IniFileData.loc1src1 = ""
                        changeFlag1 = True
                    End If
                End If
                If IniFileData.loc1src2 <> "" Then
                    If File.Exists(IniFileData.loc1src2) = False Then
                        IniFileData.loc1src2 = ""
                        changeFlag1 = True
                    End If
                End If
                If IniFileData.loc1src3 <> "" Then
                    If File.Exists(IniFileData.loc1src3) = False Then
                        IniFileData.loc1src3 = ""
                        changeFlag1 = True
                    End If
                End If
                If IniFileData.loc1src4 <> "" Then
                    If File.Exists(IniFileData.loc1src4) = False Then
                        IniFileData.loc1src4 = ""
                        changeFlag1 = True
                    End If
                End If
                If IniFileData.loc1src5 <> "" Then
                    If File.Exists(IniFileData.loc1src5) = False Then
                        IniFileData.loc1src5 = ""
                        changeFlag1 = True
                    End If
                End If
                ' The file is saved only when something was blanked. WriteIniFile writes every key
                ' again from IniFileData, so the other locations' paths are written back
                ' unchanged.
                If changeFlag1 Then
                    Call WriteIniFile(IniFileData)
                End If

            Case E_LOCATION.USA
                If IniFileData.loc2src1 <> "" Then
                    If File.Exists(IniFileData.loc2src1) = False Then
                        IniFileData.loc2src1 = ""
                        changeFlag1 = True
                    End If
                End If
                If IniFileData.loc2src2 <> "" Then
                    If File.Exists(IniFileData.loc2src2) = False Then
                        IniFileData.loc2src2 = ""
                        changeFlag1 = True
                    End If
                End If
                If IniFileData.loc2src3 <> "" Then
                    If File.Exists(IniFileData.loc2src3) = False Then
                        IniFileData.loc2src3 = ""
                        changeFlag1 = True
                    End If
                End If

                If changeFlag1 Then
                    Call WriteIniFile(IniFileData)
                End If

            Case E_LOCATION.EUROPE
                If IniFileData.loc3src1 <> "" Then
                    If File.Exists(IniFileData.loc3src1) = False Then
                        IniFileData.loc3src1 = ""
                        changeFlag1 = True
                    End If
                End If
                If IniFileData.loc3src2 <> "" Then
                    If File.Exists(IniFileData.loc3src2) = False Then
                        IniFileData.loc3src2 = ""
                        changeFlag1 = True
                    End If
                End If
                If IniFileData.loc3src3 <> "" Then
                    If File.Exists(IniFileData.loc3src3) = False Then
                        IniFileData.loc3src3 = ""
                        changeFlag1 = True
                    End If
                End If
                If IniFileData.loc3src4 <> "" Then
                    If File.Exists(IniFileData.loc3src4) = False Then
                        IniFileData.loc3src4 = ""
                        changeFlag1 = True
                    End If
                End If
                If changeFlag1 Then
                    Call WriteIniFile(IniFileData)
                End If

            Case E_LOCATION.CHINA
                If IniFileData.loc4src1 <> "" Then
                    If File.Exists(IniFileData.loc4src1) = False Then
                        IniFileData.loc4src1 = ""
                        changeFlag1 = True
                    End If
                End If
                If changeFlag1 Then
                    Call WriteIniFile(IniFileData)
                End If
        End Select

        ' True is returned whether or not anything was cleared; it means only that no error
        ' occurred.
        IsFileExsist = True
        Exit Function

CatchFunction:
        IsFileExsist = False
    End Function

    '######################################################################################
    '##
    '##  Function Name   : Init_Array_Size_BandAllFreq
    '##
    '##  Category        :
    '##
    '##  Summary         : 配列サイズ合わせ
    '##
    '##  Discription     :
    '##
    '##  Return          :
    '##
    '##  Remark          : 機種NAM及びロケーション固有の内容により定数を調整する
    '##
    '##  History         : 11/09/2010
    '######################################################################################
    Sub Init_Array_Size_BandAllFreq()

        Dim s, bi As Integer

        ' The handler is empty. Any error, including one raised inside make_Band_All_Freq (which
        ' has no handler of its own), ends this sub silently and leaves the buffers filled only as
        ' far as the work got.
        On Error GoTo CatchSub

        'まず一通り領域を確保する
        For s = 0 To UBound(tMyInfo.tDest)
            For bi = 0 To UBound(tMyInfo.tDest(s).tBand_Group_Ch)
                ' ReDim without Preserve gives each destination a fresh tBandAllFreq with one slot
                ' per entry of tBand_Group_Ch, clearing anything it held. The bound does not
                ' depend on bi, so every pass of the inner loop produces the same array.
                ReDim tMyInfo.tDest(s).tBandAllFreq(UBound(tMyInfo.tDest(s).tBand_Group_Ch))
            Next
        Next

        'チャンネルサイズに合わせて領域を再構築する
        Call make_Band_All_Freq()

        Exit Sub
CatchSub:
    End Sub

    '######################################################################################
    '##
    '##  Function Name   : Init_Array_Size_UpdateData
    '##
    '##  Category        :
    '##
    '##  Summary         : アプデートデータの配列サイズ初期化
    '##
    '##  Discription     :
    '##
    '##  Return          :
    '##
    '##  Remark          :
    '##
    '##  History         : 11/09/2010 新規作成
    '######################################################################################
    Sub Init_Array_Size_UpdateData()

        Dim gp, j As Integer
        ' The empty handler silently stops the remaining work at the first error.
        On Error GoTo CatchSub

        For j = 0 To UBound(tMyInfo.tDest)

            Call tMyInfo.tDest(j).tUpdate.Initialize()

            ' Runs NUM_CUSTOM_GP + 1 times, for indexes 0 to NUM_CUSTOM_GP, and passes the same
            ' argument of 24 for every custom group.
            For gp = 0 To NUM_CUSTOM_GP
                Call tMyInfo.tDest(j).tUpdate.tCS_GPCH(gp).Initialize(24)
            Next
        Next

        ' This loop starts only after every destination's tUpdate has been initialized. It sizes
        ' tCS_TVBand to the bounds of that destination's tTVChannel, so channels 0 to 62 give 63
        ' entries.
        For j = 0 To UBound(tMyInfo.tDest)
            ReDim tMyInfo.tDest(j).tUpdate.tCS_TVBand(UBound(tMyInfo.tDest(j).tTVChannel))
        Next

        Exit Sub
CatchSub:
    End Sub

    '######################################################################################
    '##
    '##  Function Name   : Make_Band_All_Freq
    '##
    '##  Category        :
    '##
    '##  Summary         : tCs_CsOverwriteのband_numとtGp(t_Ch(領域を確保している部分))の確保した領域サイズを一致させる
    '##
    '##  Discription     :
    '##
    '##  Return          :
    '##
    '##  Remark          : 機種 NAM 及びロケーション固有の内容により定数を調整する
    '##
    '##  History         : 02/16/2011
    '######################################################################################
    Private Sub make_Band_All_Freq()

        ' The total channel count of the groups taken for one band, which is the exact length
        ' given to both output buffers.
        Dim Ch As Integer                                      'チャンネル数合計
        Dim startGp As Integer                                 '先頭グループ番号
        Dim mGp As Integer                                     'メモリーグループサイズ
        Dim i, j, k As Integer

        ' For each band, startGp is the index of the first tGp group taken and mGp is the number
        ' of consecutive groups; for example, 19 and 4 take groups 19 to 22. Their channels are
        ' counted, the buffers are sized to the total, and then they are filled in group order.
        ' Location 5 matches no case, and location 4 fills destination 0 only.
        Select Case IniFileData.location
            ' In the JAPAN case, destinations 0 to 4 each have a fixed group range. A destination
            ' above 4 is left with the bare band slots made by Init_Array_Size_BandAllFreq and
            ' gets no buffers.
            Case E_LOCATION.JAPAN
                ' Destination
                For j = 0 To UBound(tMyInfo.tDest)
                    Select Case j
                            ' Port A, Port B
                        Case 0, 1
                            For i = 0 To UBound(tMyInfo.tDest(j).tBand_Group_Ch)
                                Ch = 0
                                startGp = 19
                                mGp = 4
                                ' A band with fewer groups than this range raises an error. The
                                ' handler in Init_Array_Size_BandAllFreq then stops every band not
                                ' yet done.
                                For k = startGp To startGp + mGp - 1
                                    ' Length counts every element of a group's tCh. Groups of 10,
                                    ' 12, 8 and 6 channels give Ch = 36, and buffers with bounds 0
                                    ' to 35.
                                    Ch = Ch + tMyInfo.tDest(j).tBand_Group_Ch(i).tGp(k).tCh.Length
                                Next k
                                ' ReDim without Preserve makes fresh buffers. A total of 0 gives
                                ' ReDim(-1), an empty array, and set_band_all_freq then writes
                                ' nothing into it.
                                ReDim tMyInfo.tDest(j).tBandAllFreq(i).intFreq(Ch - 1)
                                ReDim tMyInfo.tDest(j).tBandAllFreq(i).strFreq(Ch - 1)
                                '予約コマンド領域格納
                                Call set_band_all_freq(j, i, k, startGp, mGp)
                            Next i

                            ' Port C
                        Case 2
                            For i = 0 To UBound(tMyInfo.tDest(j).tBand_Group_Ch)
                                Ch = 0
                                ' Every band but the last takes groups 19 to 22; the last band
                                ' takes group 15 alone.
                                If i < UBound(tMyInfo.tDest(j).tBand_Group_Ch) Then
                                    startGp = 19
                                    mGp = 4
                                    For k = startGp To startGp + mGp - 1
                                        Ch = Ch + tMyInfo.tDest(j).tBand_Group_Ch(i).tGp(k).tCh.Length
                                    Next k
                                    ReDim tMyInfo.tDest(j).tBandAllFreq(i).intFreq(Ch - 1)
                                    ReDim tMyInfo.tDest(j).tBandAllFreq(i).strFreq(Ch - 1)
                                    '予約コマンド領域格納
                                    Call set_band_all_freq(j, i, k, startGp, mGp)
                                Else
                                    startGp = 15
                                    mGp = 1
                                    For k = startGp To startGp + mGp - 1
                                        Ch = Ch + tMyInfo.tDest(j).tBand_Group_Ch(i).tGp(k).tCh.Length
                                    Next k
                                    ReDim tMyInfo.tDest(j).tBandAllFreq(i).intFreq(Ch - 1)
                                    ReDim tMyInfo.tDest(j).tBandAllFreq(i).strFreq(Ch - 1)
                                    '予約コマンド領域格納
                                    Call set_band_all_freq(j, i, k, startGp, mGp)
                                End If
                            Next i

                            ' Port D
                        Case 3
                            For i = 0 To UBound(tMyInfo.tDest(j).tBand_Group_Ch)
                                Ch = 0
                                ' Port D reads group 0 only, for every band.
                                startGp = 0
                                mGp = 1
                                For k = startGp To startGp + mGp - 1
                                    Ch = Ch + tMyInfo.tDest(j).tBand_Group_Ch(i).tGp(k).tCh.Length
                                Next k
                                ReDim tMyInfo.tDest(j).tBandAllFreq(i).intFreq(Ch - 1)
                                ReDim tMyInfo.tDest(j).tBandAllFreq(i).strFreq(Ch - 1)
                                '予約コマンド領域格納
                                Call set_band_all_freq(j, i, k, startGp, mGp)
                            Next i

                            ' Port E
                        Case 4
                            For i = 0 To UBound(tMyInfo.tDest(j).tBand_Group_Ch)
                                Ch = 0
                                ' Port E reads group 15 only, for every band.
                                startGp = 15
                                mGp = 1
                                For k = startGp To startGp + mGp - 1
                                    Ch = Ch + tMyInfo.tDest(j).tBand_Group_Ch(i).tGp(k).tCh.Length
                                Next k
                                ReDim tMyInfo.tDest(j).tBandAllFreq(i).intFreq(Ch - 1)
                                ReDim tMyInfo.tDest(j).tBandAllFreq(i).strFreq(Ch - 1)
                                '予約コマンド領域格納
                                Call set_band_all_freq(j, i, k, startGp, mGp)
                            Next i
                    End Select
                Next j

            Case E_LOCATION.USA
                For j = 0 To UBound(tMyInfo.tDest)

                    Select Case j
                        Case 0
                            For i = 0 To UBound(tMyInfo.tDest(j).tBand_Group_Ch)
                                Ch = 0
                                ' Destination 0 here uses the same groups, 19 to 22, as ports A
                                ' and B in the JAPAN case.
                                startGp = 19
                                mGp = 4
                                For k = startGp To startGp + mGp - 1
                                    Ch = Ch + tMyInfo.tDest(j).tBand_Group_Ch(i).tGp(k).tCh.Length
                                Next k
                                ReDim tMyInfo.tDest(j).tBandAllFreq(i).intFreq(Ch - 1)
                                ReDim tMyInfo.tDest(j).tBandAllFreq(i).strFreq(Ch - 1)
                                '予約コマンド領域格納
                                Call set_band_all_freq(j, i, k, startGp, mGp)
                            Next i

                        Case 1
                            For i = 0 To UBound(tMyInfo.tDest(j).tBand_Group_Ch)
                                Ch = 0
                                ' Band 1 takes groups 15 to 17; band 0 and every band after 1 take
                                ' 19 to 22.
                                If i = 1 Then
                                    startGp = 15
                                    mGp = 3
                                Else
                                    startGp = 19
                                    mGp = 4
                                End If
                                For k = startGp To startGp + mGp - 1
                                    Ch = Ch + tMyInfo.tDest(j).tBand_Group_Ch(i).tGp(k).tCh.Length
                                Next k
                                ReDim tMyInfo.tDest(j).tBandAllFreq(i).intFreq(Ch - 1)
                                ReDim tMyInfo.tDest(j).tBandAllFreq(i).strFreq(Ch - 1)
                                '予約コマンド領域格納
                                Call set_band_all_freq(j, i, k, startGp, mGp)
                            Next i

                        Case 2
                            For i = 0 To UBound(tMyInfo.tDest(j).tBand_Group_Ch)
                                Ch = 0
                                ' The last band takes groups 10 and 11; the others take 19 to 22.
                                If i = UBound(tMyInfo.tDest(j).tBand_Group_Ch) Then
                                    startGp = 10
                                    mGp = 2
                                Else
                                    startGp = 19
                                    mGp = 4
                                End If
                                For k = startGp To startGp + mGp - 1
                                    Ch = Ch + tMyInfo.tDest(j).tBand_Group_Ch(i).tGp(k).tCh.Length
                                Next k
                                ReDim tMyInfo.tDest(j).tBandAllFreq(i).intFreq(Ch - 1)
                                ReDim tMyInfo.tDest(j).tBandAllFreq(i).strFreq(Ch - 1)
                                '予約コマンド領域格納
                                Call set_band_all_freq(j, i, k, startGp, mGp)
                            Next i
                    End Select
                Next j

            Case E_LOCATION.EUROPE
                For j = 0 To UBound(tMyInfo.tDest)

                    Select Case j
                        Case 0
                            For i = 0 To UBound(tMyInfo.tDest(j).tBand_Group_Ch)
                                Ch = 0
                                ' Band 1 takes groups 7 and 8; every other band takes 15 to 17.
                                If i = 1 Then
                                    startGp = 7
                                    mGp = 2
                                Else
                                    startGp = 15
                                    mGp = 3
                                End If
                                For k = startGp To startGp + mGp - 1
                                    Ch = Ch + tMyInfo.tDest(j).tBand_Group_Ch(i).tGp(k).tCh.Length
                                Next k
                                ReDim tMyInfo.tDest(j).tBandAllFreq(i).intFreq(Ch - 1)
                                ReDim tMyInfo.tDest(j).tBandAllFreq(i).strFreq(Ch - 1)
                                '予約コマンド領域格納
                                Call set_band_all_freq(j, i, k, startGp, mGp)
                            Next i

                        ' Destinations 1 to 3 take groups 15 to 17 for every band. A fifth or
                        ' later destination gets no buffers.
                        Case 1, 2, 3
                            For i = 0 To UBound(tMyInfo.tDest(j).tBand_Group_Ch)
                                Ch = 0
                                startGp = 15
                                mGp = 3
                                For k = startGp To startGp + mGp - 1
                                    Ch = Ch + tMyInfo.tDest(j).tBand_Group_Ch(i).tGp(k).tCh.Length
                                Next k
                                ReDim tMyInfo.tDest(j).tBandAllFreq(i).intFreq(Ch - 1)
                                ReDim tMyInfo.tDest(j).tBandAllFreq(i).strFreq(Ch - 1)
                                '予約コマンド領域格納
                                Call set_band_all_freq(j, i, k, startGp, mGp)
                            Next i
                    End Select
                Next j

            Case E_LOCATION.CHINA
                For j = 0 To UBound(tMyInfo.tDest)
                    Select Case j
                        Case 0
                            For i = 0 To UBound(tMyInfo.tDest(j).tBand_Group_Ch)
                                Ch = 0
                                ' The last band takes group 7 alone; the others take 15 to 17.
                                ' When tBand_Group_Ch has only one entry, that entry is the last
                                ' one and so takes group 7.
                                If i = UBound(tMyInfo.tDest(j).tBand_Group_Ch) Then
                                    startGp = 7
                                    mGp = 1
                                Else
                                    startGp = 15
                                    mGp = 3
                                End If
                                For k = startGp To startGp + mGp - 1
                                    Ch = Ch + tMyInfo.tDest(j).tBand_Group_Ch(i).tGp(k).tCh.Length
                                Next k
                                ReDim tMyInfo.tDest(j).tBandAllFreq(i).intFreq(Ch - 1)
                                ReDim tMyInfo.tDest(j).tBandAllFreq(i).strFreq(Ch - 1)
                                '予約コマンド領域格納
                                Call set_band_all_freq(j, i, k, startGp, mGp)
                            Next i
                    End Select

                Next j
        End Select
    End Sub

    '######################################################################################
    '##
    '##  Function Name   : set_band_all_freq
    '##
    '##  Category        :
    '##
    '##  Summary         :
    '##
    '##  Discription     : 簡易版改善
    '##
    '##  Return          :
    '##
    '##  Remark          :
    '##
    '##  History         : 03/16/2011
    '######################################################################################
    'V2用
    Private Sub set_band_all_freq(ByVal sIndex As Integer, ByVal bIndex As Integer, ByVal gIndex As Integer, ByVal startGP As Integer, ByVal gpSize As Integer)
        ' The upper bound of the current group's tCh, one less than its channel count.
        Dim chSizeGP As Integer    'GPそれぞれのチャンネルサイズ
        Dim i, shiftCh As Integer
        ' The write offset into the band buffers; it grows by each group's channel count.
        shiftCh = 0

        ' The handler is empty, so a failure ends the copy and leaves the rest of both buffers at
        ' their default values.
        On Error GoTo vbCatchSub

        '###############################################################################################################################################################################
        ' グループの数だけループする
        ' 各グループが持つチャンネルの数だけループする
        ' グループの所持しているチャンネルをコマンドバッファに格納する
        '###############################################################################################################################################################################
        For gIndex = startGP To startGP + gpSize - 1
            chSizeGP = UBound(tMyInfo.tDest(sIndex).tBand_Group_Ch(bIndex).tGp(gIndex).tCh)
            For i = 0 To chSizeGP
                ' CUShort raises an error for a value below 0 or above 65535, and that error stops
                ' the copy through the empty handler.
                tMyInfo.tDest(sIndex).tBandAllFreq(bIndex).intFreq(i + shiftCh) = CUShort(tMyInfo.tDest(sIndex).tBand_Group_Ch(bIndex).tGp(gIndex).tCh(i).intFreq)
                tMyInfo.tDest(sIndex).tBandAllFreq(bIndex).strFreq(i + shiftCh) = tMyInfo.tDest(sIndex).tBand_Group_Ch(bIndex).tGp(gIndex).tCh(i).strFreq

            Next i
            ' For example, with groups of 3 and 2 channels, the first group fills 0 to 2 and
            ' shiftCh becomes 0 + 2 + 1 = 3. The second group then fills 3 to 4, ending exactly at
            ' the bound of 4 (Ch - 1) that make_Band_All_Freq allocated.
            shiftCh = shiftCh + chSizeGP + 1
        Next gIndex

        Exit Sub

vbCatchSub:

    End Sub

End Module
