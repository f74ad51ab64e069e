''' <summary>
''' Builds, stores, validates and loads binary channel-setting files with the src extension. Each
''' file holds a 256-byte header, one 3-byte record per TV band, one record per custom group (use
''' flag, band code, then two bytes per channel slot) and a 4-byte big-endian byte-sum checksum.
''' MakeSrcData fills a byte array from late-bound UI controls, WriteSrcFile and ReadSrcFile move
''' such an array to and from disk, and CheckSrcFile tests its header fields and checksum against
''' IniFileData and the model tables. MakeUpdateDataFromByteArray copies the array's fields into
''' tMyInfo.tDest(...).tUpdate and recomputes EEPROM group limits, and DeleteUpdateData clears those
''' fields and limits again. The other functions read the same fixed offsets to judge customization,
''' writability and per-band group counts, so a layout change must reach each of them.
''' </summary>
Module Mod_SrcFile

    ''' <summary>
    ''' Used both in the dialog filter text and as the dialogs' default extension, so changing it
    ''' changes which files the dialogs list.
    ''' </summary>
    Public Const STR_EXTENSION_NAME As String = "src"

    ''' <summary>
    ''' The header is filled byte by byte up to FILE_DATA_TOP_ADDRESS, which has the same value, so
    ''' both constants must change together.
    ''' </summary>
    Private Const FILE_HEADER_SIZE As Integer = 256
    ''' <summary>
    ''' Holds a 32-bit byte sum of everything before it, stored high byte first.
    ''' </summary>
    Private Const FILE_FOOTER_SIZE As Integer = 4
    ''' <summary>
    ''' MakeUpdateDataFromByteArray adds 16 to this offset to find the 8-byte custom name.
    ''' </summary>
    Private Const FILE_HEADER_TOP_ADDRESS As Integer = 0
    Private Const FILE_DATA_TOP_ADDRESS As Integer = &H100
    ''' <summary>
    ''' Each TV band record is use flag, lower guard value and upper guard value, in that order.
    ''' </summary>
    Private Const FILE_TV_BAND_ITEM_SIZE As Integer = 3
    ''' <summary>
    ''' MakeUpdateDataFromByteArray uses this both for the flag-and-band-code pair that starts a
    ''' group record and for the width of one little-endian frequency slot.
    ''' </summary>
    Private Const FILE_CG_CH_ITEM_SIZE As Integer = 2
    ''' <summary>
    ''' The name occupies header bytes 16 to 23, padded with spaces when shorter.
    ''' </summary>
    Private Const FILE_CUSTOM_NAME_SIZE As Integer = 8

    ''' <summary>
    ''' Written to header bytes 0 and 1 by MakeSrcData.
    ''' </summary>
    Private Const FILE_HEAD_FILE_VER_UPPER As Byte = 1
    Private Const FILE_HEAD_FILE_VER_LOWER As Byte = 0
    ''' <summary>
    ''' CheckSrcFile rejects an upper version above this value, and an upper version equal to it
    ''' with any lower version other than FILE_MAX_FILE_VERSION_LOWER.
    ''' </summary>
    Private Const FILE_MAX_FILE_VERSION_UPPER As Byte = 1
    Private Const FILE_MAX_FILE_VERSION_LOWER As Byte = 0
    Private Const FILE_MIN_LOCATION As Byte = 1
    ''' <summary>
    ''' CheckSrcFile accepts location byte 32 only in the range 1 to this value.
    ''' </summary>
    Private Const FILE_MAX_LOCATION As Byte = 4
    ''' <summary>
    ''' Upper limit for header byte 2; MakeSrcData writes 0, 1 or, if the flag computation fails,
    ''' &amp;HFF there.
    ''' </summary>
    Private Const FILE_MAX_CUSTOM_FLAG As Byte = 1
    Private Const FILE_MAX_CUSTOM_TYPE As Byte = 1


    ''' <summary>
    ''' Lays out a complete src image in pBytAry from the form controls passed as Object, so every
    ''' property and Item access is late-bound and resolved at run time. The order matters: header,
    ''' TV band records, group records, then the custom flag (which reads the finished body), then
    ''' the checksum (which must include that flag). Any runtime error, such as a missing grid row,
    ''' a non-numeric cell or a value above 255 for a byte, jumps to the handler and returns False,
    ''' leaving the array partly filled.
    ''' </summary>
    Public Function MakeSrcData(ByRef pBytAry() As Byte, ByVal modelIndex As Integer, ByVal obj_Cmb_CH_Num As Object, _
                                ByVal obj_Txt_Custom_Name As Object, _
                                ByVal obj_Cmb_Custom_Type As Object, _
                                ByVal obj_DG_TV_CH As Object, _
                                ByVal obj_DG_Band As Object, _
                                ByVal obj_DG_CG As Object) As Boolean

        Dim intIndex As Integer
        Dim intGPIndex As Integer
        Dim intCHIndex As Integer
        Dim intFreqIndex As Integer
        ' Converts the one-based location to a zero-based row of LDCode_Table; location 1 reads
        ' row 0.
        Dim intLocIndex As Integer = IniFileData.location - 1
        Dim strCustomName As String
        Dim strCustomNameOne As String
        Dim strFreq As String
        Dim intNum As Integer
        Dim booRet As Boolean
        Dim uintCheckSum As UInteger
        Dim ushortFreq As UInt16
        Dim intCheckSumAdr As Integer
        Dim usFreq As UInt16
        Dim bIndex As Integer
        Dim chBand1 As Integer
        Dim chBand2 As Integer
        Dim chBand3 As Integer

        On Error GoTo ERR_MakeSrcData

        ' The selected combo item is the number of channel slots per group, converted from Object
        ' to Integer; it sets both the record size and byte 37.
        Dim intCustomChNum As Integer = obj_Cmb_CH_Num.SelectedItem
        ' The band count comes from the model's channel table, not from the grid, so the TV grid
        ' must have at least this many rows outside the single-row case below.
        Dim intNumOfTVBand As Integer = tMyInfo.tDest(modelIndex).tTVChannel.Length
        Dim intCustomGpNum As Integer = CH_NUM_MAX_CUSTOM_GP

        '塊でファイル内サイズが固定になる
        Dim HeaderSize As Integer = FILE_HEADER_SIZE
        ' Three bytes per band; for example 8 bands take 24 bytes.
        Dim TVSize As Integer = FILE_TV_BAND_ITEM_SIZE * intNumOfTVBand
        ' Group area: CH_NUM_MAX_CUSTOM_GP records, each a use flag, a band code and two bytes per
        ' slot, where the slot count is the combo box value. Example: 16 slots give 2 + 32 = 34
        ' bytes per record, so 12 records take 408 bytes. The group loop below writes groups 0 to
        ' NUM_CUSTOM_GP, which is CH_NUM_MAX_CUSTOM_GP - 1, so the footer lands at the array end.
        Dim CGSize As Integer = intCustomGpNum * (2 + 2 * intCustomChNum)
        Dim DLMSize As Integer = TVSize + CGSize
        Dim FooterSize As Integer = FILE_FOOTER_SIZE

        ' With 8 bands, 16 slots and the 408-byte group area, the total is 256 + 24 + 408 + 4 =
        ' 692 bytes, indexed 0 to 691.
        Dim intTotalSize As Integer = HeaderSize + DLMSize + FooterSize

        ' Preserve keeps any earlier contents up to the new size, but the header loop below
        ' rewrites all 256 header bytes.
        ReDim Preserve pBytAry(intTotalSize - 1)

        ' Every header byte is assigned by offset; bytes 17 to 23 are written during the pass for
        ' byte 16, so their own passes do nothing.
        For intIndex = 0 To FILE_DATA_TOP_ADDRESS - 1

            Select Case intIndex
                Case 0
                    pBytAry(intIndex) = FILE_HEAD_FILE_VER_UPPER
                Case 1
                    pBytAry(intIndex) = FILE_HEAD_FILE_VER_LOWER
                Case 2
                    ' Placeholder for the custom flag, overwritten near the end by makeCustomFlag
                    ' once the body exists.
                    pBytAry(intIndex) = 0

                Case 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15
                    ' Bytes 3 to 15 are filled with &HFF.
                    pBytAry(intIndex) = &HFF

                Case 16, 17, 18, 19, 20, 21, 22, 23
                    '１番目のみでOK
                    If intIndex = 16 Then
                        ' Takes one character at a time with Mid, which returns an empty string
                        ' past the end, so a short name is padded with &H20; "AB" becomes 41 42 20
                        ' 20 20 20 20 20. A character whose Asc code does not fit a byte raises an
                        ' error and the method returns False.
                        strCustomName = obj_Txt_Custom_Name.Text
                        For intFreqIndex = 0 To FILE_CUSTOM_NAME_SIZE - 1
                            '1文字取り出す
                            strCustomNameOne = Mid(strCustomName, intFreqIndex + 1, 1)
                            If strCustomNameOne <> "" Then
                                pBytAry(intIndex + intFreqIndex) = Asc(strCustomNameOne)
                            Else
                                pBytAry(intIndex + intFreqIndex) = &H20
                            End If
                        Next
                    End If
                Case 24
                    ' Byte 24 is 0 and bytes 25 to 31 are &HFF.
                    pBytAry(intIndex) = 0
                Case 25, 26, 27, 28, 29, 30, 31
                    pBytAry(intIndex) = &HFF

                Case 32
                    ' Location and destination code go to bytes 32 and 33; CheckSrcFile later
                    ' compares both against the ini location and the same LDCode_Table cell.
                    pBytAry(intIndex) = IniFileData.location
                Case 33
                    pBytAry(intIndex) = LDCode_Table(intLocIndex, modelIndex)
                Case 34
                    ' The combo's item position is stored directly, so items must stay in the
                    ' order 0 then 1 for CheckSrcFile to accept the value.
                    pBytAry(intIndex) = obj_Cmb_Custom_Type.SelectedIndex
                Case 35
                    ' getCheckSumAddress and the readers rebuild every offset from bytes 35, 36
                    ' and 37, so these must match the sizes used for the body.
                    pBytAry(intIndex) = CByte(intNumOfTVBand)
                Case 36
                    pBytAry(intIndex) = CH_NUM_MAX_CUSTOM_GP
                Case 37
                    pBytAry(intIndex) = CByte(intCustomChNum)
                Case Else
                    ' All remaining header bytes, 38 to 255, are filled with &HFF.
                    pBytAry(intIndex) = &HFF
            End Select
        Next intIndex

        ' The TV band records start right after the header, at offset 256.
        intIndex = FILE_DATA_TOP_ADDRESS

        ' Model 3 with a one-row grid writes the first four bands as all zeros and copies row 0 to
        ' every later band; with 6 bands, bands 0 to 3 are 00 00 00 and bands 4 and 5 take row 0.
        ' And here evaluates both operands.
        If (modelIndex = 3) And (obj_DG_TV_CH.RowCount = 1) Then
            For chBand1 = 0 To intNumOfTVBand - 1
                If (chBand1 < 4) Then
                    pBytAry(intIndex) = 0
                    intIndex = intIndex + 1
                    pBytAry(intIndex) = 0
                    intIndex = intIndex + 1
                    pBytAry(intIndex) = 0
                    intIndex = intIndex + 1
                Else
                    ' Column 0 holds the use checkbox; a checked box is stored as 1, anything else
                    ' as 0.
                    booRet = CBool(obj_DG_TV_CH.Item(0, 0).Value)
                    If booRet = True Then
                        pBytAry(intIndex) = 1
                    Else
                        pBytAry(intIndex) = 0
                    End If
                    intIndex = intIndex + 1
                    intNum = obj_DG_TV_CH.Item(1, 0).Value
                    ' The grid value is scaled by the integer quotient of guardBandStep and
                    ' basicGuardBand; with 10 and 5 the factor is 2, so a grid value of 3 is
                    ' stored as 6. A basicGuardBand of 0 or a product above 255 raises an error
                    ' and the method returns False.
                    intNum = intNum * (IniFileData.guardBandStep \ IniFileData.basicGuardBand)
                    pBytAry(intIndex) = CByte(intNum)
                    intIndex = intIndex + 1
                    intNum = obj_DG_TV_CH.Item(2, 0).Value
                    intNum = intNum * (IniFileData.guardBandStep \ IniFileData.basicGuardBand)
                    pBytAry(intIndex) = CByte(intNum)
                    intIndex = intIndex + 1
                End If
            Next chBand1
        Else

            ' General case: grid row i supplies band i, giving flag, lower guard and upper guard
            ' for each band in order.
            For chBand1 = 0 To intNumOfTVBand - 1
                booRet = CBool(obj_DG_TV_CH.Item(0, chBand1).Value)
                If booRet = True Then
                    pBytAry(intIndex) = 1
                Else
                    pBytAry(intIndex) = 0
                End If
                intIndex = intIndex + 1
                intNum = obj_DG_TV_CH.Item(1, chBand1).Value
                intNum = intNum * (IniFileData.guardBandStep \ IniFileData.basicGuardBand)
                pBytAry(intIndex) = CByte(intNum)
                intIndex = intIndex + 1
                intNum = obj_DG_TV_CH.Item(2, chBand1).Value
                intNum = intNum * (IniFileData.guardBandStep \ IniFileData.basicGuardBand)
                pBytAry(intIndex) = CByte(intNum)
                intIndex = intIndex + 1

            Next chBand1
        End If

        ' Each group record is flag, band code, then the slots; the flag depends on the slots, so
        ' its position is kept and filled after the slot loop.
        For chBand2 = 0 To NUM_CUSTOM_GP

            '使用フラグエラーチェック用に働く変数
            bIndex = intIndex
            ' bIndex marks the flag byte, skipped here and written after the slots are scanned.
            intIndex = intIndex + 1

            ' Row 0 of column chBand2 in the band grid holds the group's band index, used both for
            ' the stored band code and for the frequency lookup below.
            intNum = obj_DG_Band.Item(chBand2, 0).Value
            '隠し項目
            pBytAry(intIndex) = getBandCode(IniFileData.location, CByte(modelIndex), intNum)
            intIndex = intIndex + 1

            '使用フラグ用
            booRet = False

            ' Slots are taken from column chBand2 of the group grid, one row per slot, so the grid
            ' needs intCustomChNum rows.
            For chBand3 = 0 To intCustomChNum - 1
                strFreq = obj_DG_CG.Item(chBand2, chBand3).Value

                ' Comparing a String with Nothing in VB is also true for an empty string, so empty
                ' and missing cells both become the &HFFFF empty-slot marker.
                If strFreq = Nothing Then
                    pBytAry(intIndex) = &HFF
                    pBytAry(intIndex + 1) = &HFF
                Else
                    ' The cell holds a channel index into the band's frequency table; non-numeric
                    ' text raises an error and the method returns False.
                    intCHIndex = CInt(strFreq)
                    ushortFreq = getIntFreq(modelIndex, intNum, intCHIndex)
                    ' Stored low byte first; a frequency value of &H04D2 is written as D2 04.
                    pBytAry(intIndex) = ushortFreq Mod &H100
                    pBytAry(intIndex + 1) = ushortFreq \ &H100
                    ' The group counts as used as soon as one cell is non-empty, even when the
                    ' lookup returned &HFFFF.
                    booRet = True

                End If
                intIndex = intIndex + 2

            Next chBand3

            '使用フラグ
            If booRet = True Then
                ' 1 when at least one slot was filled, otherwise 0.
                pBytAry(bIndex) = 1
            Else
                pBytAry(bIndex) = 0
            End If

        Next chBand2


        ' Computed from the finished header fields and body, and done before the checksum so the
        ' sum covers the final flag value.
        pBytAry(2) = makeCustomFlag(pBytAry)


        '***********************************************************************************
        'ファイルフッダー
        '***********************************************************************************'
        '        1.    4 バイト - チェックサム(ヘッダ含む)
        '***********************************************************************************'        

        uintCheckSum = calcCheckSum(pBytAry, 0, HeaderSize + DLMSize)

        ' After the group loop intIndex sits right after the body; the sum is stored high byte
        ' first, so &H0001A2B3 becomes 00 01 A2 B3.
        pBytAry(intIndex) = uintCheckSum \ &H1000000
        uintCheckSum = uintCheckSum Mod &H1000000
        pBytAry(intIndex + 1) = uintCheckSum \ &H10000
        uintCheckSum = uintCheckSum Mod &H10000
        pBytAry(intIndex + 2) = uintCheckSum \ &H100
        uintCheckSum = uintCheckSum Mod &H100
        pBytAry(intIndex + 3) = uintCheckSum

        Return True

ERR_MakeSrcData:
        Return False

    End Function

    ''' <summary>
    ''' Returns 1 when the image differs from the default content, 0 when it matches, and &amp;HFF
    ''' if reading the array fails. Default means custom type 0, every band with a non-zero use flag
    ''' and zero guards, and every group with a flag other than 1 and all slots at &amp;HFFFF. It
    ''' reads bytes 34, 35 and 37, so those must be written before it is called.
    ''' </summary>
    Private Function makeCustomFlag(ByVal bytAry() As Byte) As Byte
        Dim customType As Byte
        Dim tvBandNum As Byte
        Dim customChNum As Byte
        Dim intIndex As Integer

        On Error GoTo ERR_makeCustomFlag

        makeCustomFlag = &HFF

        customType = bytAry(34)
        tvBandNum = bytAry(35)
        customChNum = bytAry(37)

        ' Custom type 1 counts as customized at once, before any band or group is examined.
        If customType = 1 Then
            makeCustomFlag = 1
            Exit Function
        End If

        Dim tvChIndex As Integer = FILE_HEADER_SIZE
        'TVバンド
        For intIndex = 0 To tvBandNum - 1

            ' A band with use flag 0 or either guard non-zero differs from the default.
            If (bytAry(tvChIndex + intIndex * FILE_TV_BAND_ITEM_SIZE) = 0) Then
                makeCustomFlag = 1
                Exit Function
            End If
            If (bytAry(tvChIndex + intIndex * FILE_TV_BAND_ITEM_SIZE + 1) <> 0) Then
                makeCustomFlag = 1
                Exit Function
            End If
            If (bytAry(tvChIndex + intIndex * FILE_TV_BAND_ITEM_SIZE + 2) <> 0) Then
                makeCustomFlag = 1
                Exit Function
            End If
        Next intIndex

        ' The group area starts after the band records; with 8 bands it begins at 256 + 24 = 280.
        Dim cgChIndex As Integer = FILE_HEADER_SIZE + FILE_TV_BAND_ITEM_SIZE * tvBandNum
        For intIndex = 0 To NUM_CUSTOM_GP
            ' Each record is customChNum * 2 + 2 bytes long; with 16 slots, group 2's flag is at
            ' 280 + 2 * 34 = 348.
            If bytAry(cgChIndex + intIndex * (customChNum * 2 + 2)) = 1 Then
                makeCustomFlag = 1
                Exit Function
            End If
            For freqIndex As Integer = 0 To customChNum - 1
                ' Slot k's low byte is at record offset 2 + 2k and its high byte at 3 + 2k,
                ' matching the order MakeSrcData writes.
                Dim lowByte As Byte = bytAry(cgChIndex + intIndex * (customChNum * 2 + 2) + freqIndex * 2 + 2)
                Dim highByte As Byte = bytAry(cgChIndex + intIndex * (customChNum * 2 + 2) + (freqIndex * 2 + 1) + 2)
                Dim usFreq As UInt16 = lowByte + highByte * &H100
                If usFreq <> &HFFFF Then
                    makeCustomFlag = 1
                    Exit Function
                End If
            Next freqIndex

        Next intIndex

        ' Reached only when no band and no group differs from the default.
        makeCustomFlag = 0

        Exit Function

ERR_makeCustomFlag:
        Return &HFF

    End Function

    ''' <summary>
    ''' Creates the file or truncates an existing one and writes the whole array. Returns False on
    ''' any I/O error, closing the stream first when it had been opened; fs is still Nothing when
    ''' the constructor itself failed.
    ''' </summary>
    Public Function WriteSrcFile(ByVal bytAry() As Byte, ByVal strFileName As String) As Boolean
        Dim fs As System.IO.FileStream


        On Error GoTo ERR_WriteSrcFile


        ' 書き込むファイルを開く
        fs = New System.IO.FileStream(strFileName, _
            System.IO.FileMode.Create, _
            System.IO.FileAccess.Write)

        ' 書き込む
        fs.Write(bytAry, 0, bytAry.Length)

        ' 閉じる
        fs.Close()
        ' Clearing fs is followed by Return, so the error handler below runs only on a failure.
        fs = Nothing

        Return True

ERR_WriteSrcFile:
        ' 閉じる
        If fs IsNot Nothing Then
            fs.Close()
        End If
        fs = Nothing

        Return False

    End Function

    ''' <summary>
    ''' Opens an existing file and resizes pBytAry to the file length before reading into it; a
    ''' missing file or read error closes any open stream and returns False.
    ''' </summary>
    Public Function ReadSrcFile(ByRef pBytAry() As Byte, ByVal strFileName As String) As Boolean

        Dim intSize As Integer
        Dim fs As System.IO.FileStream

        On Error GoTo ERR_ReadSrcFile

        ' 読み込むファイルを開く
        fs = New System.IO.FileStream(strFileName, _
            System.IO.FileMode.Open, _
            System.IO.FileAccess.Read)

        ' 読み込むサイズを取得する
        intSize = CInt(fs.Length)

        ' Preserve keeps old bytes up to the new length, which the read then overwrites from the
        ' start.
        ReDim Preserve pBytAry(CInt(fs.Length - 1))

        ' 読み込む
        fs.Read(pBytAry, 0, pBytAry.Length)

        ' 閉じる
        fs.Close()
        fs = Nothing


        Return True

ERR_ReadSrcFile:

        ' 閉じる
        If fs IsNot Nothing Then
            fs.Close()
        End If
        fs = Nothing

        Return False

    End Function

    ''' <summary>
    ''' SRCファイルチェックのためのTV-BANDの内容を保持するオリジナル構造体
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure T_CHECK_TV_BAND
        ''' <summary>
        ''' Filled in subCheckSrcFileAbleToWrite: the use flag and both guard values come from one
        ''' band record, and the frequency limits are derived from them.
        ''' </summary>
        Dim tvUseFlg As Boolean
        Dim guard_L As Integer
        Dim guard_U As Integer
        ''' <summary>
        ''' usMinFreq is the band's startFreq * 40 plus the lower guard; usMaxFreq is endFreq * 40
        ''' minus the upper guard. Both are set only for bands in use.
        ''' </summary>
        Dim usMinFreq As UInt16
        Dim usMaxFreq As UInt16
    End Structure

    ''' <summary>
    ''' SRCファイルチェックのためのCグループおよびCHの内容を保持するオリジナル構造体
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure T_CHECK_CG
        ''' <summary>
        ''' A group counts as used when its flag byte is non-zero.
        ''' </summary>
        Dim useFlg As Boolean
        Public usFreq() As UInt16

        ''' <summary>
        ''' Must be called before usFreq is indexed; it allocates one entry per channel slot, so 16
        ''' slots give indices 0 to 15.
        ''' </summary>
        Public Sub Initialize(ByVal custom_ch_num As Integer)
            ReDim usFreq(0 To custom_ch_num - 1)
        End Sub
    End Structure

    ''' <summary>
    ''' 各カスタムバンド毎のチェック結果を保持する
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure T_RESULT_CUSTOM_INFO
        ''' <summary>
        ''' Set by IsOKMaxCustomGroups to the name and group limit of a band that exceeds its limit.
        ''' </summary>
        Dim strBand As String
        Dim maxCustomGroup As Integer
    End Structure

    ''' <summary>
    ''' Checks header fields in a fixed order and returns the code of the first failure; the
    ''' checksum is tested last. ERR3 means the location differs from the ini location, ERR4 means
    ''' the destination code differs from the table, and other failures give ERR1. Any runtime
    ''' error, such as an array too short for the offsets read, returns ERR_CRITICAL.
    ''' </summary>
    Public Function CheckSrcFile(ByVal destIndex As Byte, ByVal bAray() As Byte) As E_RESULT
        Dim rtn As E_RESULT = E_RESULT.ERR_CRITICAL
        Dim ckDat As Byte
        Dim index As Integer
        Dim ckAdr As Integer
        Dim uiCalcSum As UInt32
        Dim uiFileSum As UInt32
        ' Zero-based row of LDCode_Table for the ini location, used in the destination check.
        Dim loc As Integer = IniFileData.location - 1
        Dim fileExist As Boolean

        On Error GoTo ERR_CheckSrcFile

        'バージョンのチェック
        '最新のバージョンであること
        If bAray(0) > FILE_MAX_FILE_VERSION_UPPER Then
            ' An upper version byte above the maximum fails here; an upper byte of 0 passes both
            ' tests with any lower byte.
            Return E_RESULT.ERR1
        End If
        '最新のバージョンであれば、下位桁番号は無制限
        If bAray(0) = FILE_MAX_FILE_VERSION_UPPER And bAray(1) <> FILE_MAX_FILE_VERSION_LOWER Then
            Return E_RESULT.ERR1
        End If

        '本体情報のチェック
        'No1##########################################################################
        'ロケーション情報が適切であること。
        ckDat = bAray(32)
        ' Location byte 32 must be 1 to FILE_MAX_LOCATION; a value of 0 or 5 fails with ERR1.
        If (ckDat = 0) Or (ckDat > FILE_MAX_LOCATION) Then
            Return E_RESULT.ERR1
        End If
        'ロケーション情報が適切であれば、ROMのロケーション情報と相違ないこと。
        If bAray(32) <> IniFileData.location Then
            ' A valid location that differs from the ini location gives ERR3.
            Return E_RESULT.ERR3
        End If
        'No2##########################################################################
        'カスタムフラグの値が適切であること
        If bAray(2) > FILE_MAX_CUSTOM_FLAG Then
            ' Custom flag byte 2 may only be 0 or 1.
            Return E_RESULT.ERR1
        End If
        'カスタムフラグの値が適切であれば、仕向地が同一であること。
        'No3##########################################################################
        If bAray(33) <> LDCode_Table(loc, destIndex) Then
            ' Byte 33 must equal the table cell at the ini location row and the destIndex column.
            Return E_RESULT.ERR4
        End If
        'No4##########################################################################
        'カスタムタイプがゼロもしくは、１であること
        If bAray(34) > FILE_MAX_CUSTOM_TYPE Then
            Return E_RESULT.ERR1
        End If
        'No5##########################################################################
        'TVバンドの数は決まっていること
        If bAray(35) <> tMyInfo.tDest(destIndex).tTVChannel.Length Then
            ' The band count must equal the model's band count exactly, because every later offset
            ' is computed from byte 35.
            Return E_RESULT.ERR1
        End If

        'No6##########################################################################
        'CグループCH数は12以下であること
        If bAray(36) > CH_NUM_MAX_CUSTOM_GP Then
            ' The group count may be up to CH_NUM_MAX_CUSTOM_GP; zero passes this test.
            Return E_RESULT.ERR1
        End If
        'No7##########################################################################
        'カスタムCH数が予め設定されているリストのものであること
        fileExist = False
        ' The slot count in byte 37 must appear in the ini list of channel counts; if no entry
        ' matches, the file fails with ERR1.
        For index = 0 To UBound(IniFileData.customCHList)
            If bAray(37) = CInt(IniFileData.customCHList(index)) Then
                fileExist = True
                Exit For
            End If
        Next
        If fileExist = False Then
            Return E_RESULT.ERR1
        End If

        '最後にチェックサムが間違ってないかのチェック
        ckAdr = getCheckSumAddress(bAray(35), bAray(36), bAray(37))
        uiCalcSum = calcCheckSum(bAray, 0, bAray.Length - FILE_FOOTER_SIZE)
        ' Rebuilds the stored sum high byte first, the reverse of how MakeSrcData split it.
        uiFileSum = bAray(ckAdr) * &H1000000
        uiFileSum = uiFileSum + bAray(ckAdr + 1) * &H10000
        uiFileSum = uiFileSum + bAray(ckAdr + 2) * &H100
        uiFileSum = uiFileSum + bAray(ckAdr + 3)

        If (uiCalcSum <> uiFileSum) Then
            Return E_RESULT.ERR1
        End If

        ' Reached only when every header check and the checksum pass.
        Return E_RESULT.OK

ERR_CheckSrcFile:
        Return rtn

    End Function

    ''' <summary>
    ''' Copies header fields, band records and group records from the array into
    ''' tMyInfo.tDest(destIndex).tUpdate, then sets EEPROM group limits for some location and
    ''' destination pairs. Offsets come from bytes 35, 36 and 37 of the same array. The tCS_TVBand
    ''' and tCS_GPCH arrays must already exist with enough entries; any error returns False and
    ''' leaves the fields copied so far in place.
    ''' </summary>
    Public Function MakeUpdateDataFromByteArray(ByVal destIndex As Byte, ByVal bAray() As Byte) As Boolean

        Dim mCS_TVBand_index As Integer
        Dim CS_TVBand_index As Integer
        Dim mCS_GPCH_index As Integer
        Dim CS_GPCH_Group_index As Integer
        Dim CS_GPCH_CH_index As Integer
        Dim mCS_GPCH_CH_index As Integer
        Dim i As Integer
        Dim customName As String = ""
        Dim intNum As Integer = destIndex


        On Error GoTo ERR_MakeUpdateDataFromByteArray

        '取り敢えず、ベタに設定
        'カスタムフラグ設定
        tMyInfo.tDest(intNum).tUpdate.customFlag = bAray(2)
        'カスタムバンド名設定
        For i = 0 To FILE_CUSTOM_NAME_SIZE - 1
            ' Name bytes 16 to 23 are turned back into characters with Chr, so space padding stays
            ' part of the stored name.
            customName = customName & Chr(bAray(FILE_HEADER_TOP_ADDRESS + 8 * 2 + i))
        Next i
        tMyInfo.tDest(intNum).tUpdate.customName = customName
        'ロケーション情報取得
        tMyInfo.tDest(intNum).tUpdate.location = bAray(32)
        'ローカル情報取得
        tMyInfo.tDest(intNum).tUpdate.destCode = bAray(33)
        'カスタムタイプ設定
        tMyInfo.tDest(intNum).tUpdate.customType = bAray(34)
        'TVバンド数取得
        tMyInfo.tDest(intNum).tUpdate.tvBandNum = bAray(35)
        'Cグループ数取得
        tMyInfo.tDest(intNum).tUpdate.maxCustomGPNum = bAray(36)
        'Cグループ内CH数取得
        tMyInfo.tDest(intNum).tUpdate.maxCustomCHNum = bAray(37)

        ' Band records start right after the header.
        mCS_TVBand_index = FILE_DATA_TOP_ADDRESS

        'TVバンドのループ
        For CS_TVBand_index = 0 To (tMyInfo.tDest(intNum).tUpdate.tvBandNum - 1)
            ' Band i's three bytes are at 256 + 3i, 257 + 3i and 258 + 3i: use flag, lower guard,
            ' upper guard.
            tMyInfo.tDest(intNum).tUpdate.tCS_TVBand(CS_TVBand_index).useFlag = bAray(mCS_TVBand_index + CS_TVBand_index * FILE_TV_BAND_ITEM_SIZE)
            tMyInfo.tDest(intNum).tUpdate.tCS_TVBand(CS_TVBand_index).guardBand_L = bAray(mCS_TVBand_index + CS_TVBand_index * FILE_TV_BAND_ITEM_SIZE + 1)
            tMyInfo.tDest(intNum).tUpdate.tCS_TVBand(CS_TVBand_index).guardBand_H = bAray(mCS_TVBand_index + CS_TVBand_index * FILE_TV_BAND_ITEM_SIZE + 2)
        Next

        '次にずらす（Cグループ・CH分はまるまる残っている）
        mCS_GPCH_index = mCS_TVBand_index + tMyInfo.tDest(intNum).tUpdate.tvBandNum * FILE_TV_BAND_ITEM_SIZE

        'Cグループのループ
        For CS_GPCH_Group_index = 0 To (tMyInfo.tDest(intNum).tUpdate.maxCustomGPNum - 1)
            '領域確保
            ReDim tMyInfo.tDest(intNum).tUpdate.tCS_GPCH(CS_GPCH_Group_index).usFreq(0 To tMyInfo.tDest(intNum).tUpdate.maxCustomCHNum - 1)
            '使用フラグ
            tMyInfo.tDest(intNum).tUpdate.tCS_GPCH(CS_GPCH_Group_index).gpEnabled = bAray(mCS_GPCH_index + CS_GPCH_Group_index * (tMyInfo.tDest(intNum).tUpdate.maxCustomCHNum * 2 + FILE_CG_CH_ITEM_SIZE))
            '帯域コード
            tMyInfo.tDest(intNum).tUpdate.tCS_GPCH(CS_GPCH_Group_index).bandCode = bAray(mCS_GPCH_index + CS_GPCH_Group_index * (tMyInfo.tDest(intNum).tUpdate.maxCustomCHNum * 2 + FILE_CG_CH_ITEM_SIZE) + 1)
            'CHループ
            For CS_GPCH_CH_index = 0 To (tMyInfo.tDest(intNum).tUpdate.maxCustomCHNum - 1)
                ' Slot k of group g has its low byte at groupStart + g * (2n + 2) + 2k + 2 and its
                ' high byte one further, where n is the slot count; with n = 16, g = 1 and k = 0
                ' these are groupStart + 36 and + 37. The value is rebuilt little-endian, matching
                ' MakeSrcData.
                tMyInfo.tDest(intNum).tUpdate.tCS_GPCH(CS_GPCH_Group_index).usFreq(CS_GPCH_CH_index) = CType(bAray(mCS_GPCH_index + CS_GPCH_Group_index * (tMyInfo.tDest(intNum).tUpdate.maxCustomCHNum * 2 + FILE_CG_CH_ITEM_SIZE) + CS_GPCH_CH_index * FILE_CG_CH_ITEM_SIZE + FILE_CG_CH_ITEM_SIZE + 1) * &H100 + bAray(mCS_GPCH_index + CS_GPCH_Group_index * (tMyInfo.tDest(intNum).tUpdate.maxCustomCHNum * 2 + FILE_CG_CH_ITEM_SIZE) + CS_GPCH_CH_index * FILE_CG_CH_ITEM_SIZE + FILE_CG_CH_ITEM_SIZE), UInt16)
            Next
        Next


        'ここでEEPROMチェックを行う。
        Select Case tMyInfo.tDest(intNum).tUpdate.location
            ' For each listed pair of location and destination, one EEPROM plan entry gets a new
            ' group limit from its remaining pages and the file's slot count. Pairs not listed
            ' keep their limits. DeleteUpdateData resets the same entries to 0, so the two lists
            ' must change together.
            Case USE_LOCATION_1
                Select Case destIndex
                    Case DEST_INDEX_JB, DEST_INDEX_JAB, DEST_INDEX_J34B
                        'V1限定なため、何もしない
                    Case DEST_INDEX_J34BR
                        ' Location 1 with destination J34BR updates two plan entries; the other
                        ' location 1 destinations leave the limits unchanged.
                        tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.JB_V1).maxGroupNum = getEnabledCustomGroupNumForV1(E_CH_PLAN_KIND_INDEX.JB_V1, tMyInfo.tDest(intNum).tUpdate.maxCustomCHNum)
                        tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.J34B_V1).maxGroupNum = getEnabledCustomGroupNumForV1(E_CH_PLAN_KIND_INDEX.J34B_V1, tMyInfo.tDest(intNum).tUpdate.maxCustomCHNum)
                    Case Else
                        '何もしない
                End Select
            ' Locations 2 and 3 map JB, J34B and JAB to one plan entry each; only location 3 also
            ' handles J34BR.
            Case USE_LOCATION_2
                Select Case destIndex
                    Case DEST_INDEX_JB
                        'V1も含める案件
                        tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.JB_V1).maxGroupNum = getEnabledCustomGroupNumForV1(E_CH_PLAN_KIND_INDEX.JB_V1, tMyInfo.tDest(intNum).tUpdate.maxCustomCHNum)
                    Case DEST_INDEX_J34B
                        'V1も含める案件
                        tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.J34B_V1).maxGroupNum = getEnabledCustomGroupNumForV1(E_CH_PLAN_KIND_INDEX.J34B_V1, tMyInfo.tDest(intNum).tUpdate.maxCustomCHNum)
                    Case DEST_INDEX_JAB
                        'V1も含める案件
                        tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.JB_V2).maxGroupNum = getEnabledCustomGroupNumForV1(E_CH_PLAN_KIND_INDEX.JB_V2, tMyInfo.tDest(intNum).tUpdate.maxCustomCHNum)
                    Case Else
                        '何もしない
                End Select
            Case USE_LOCATION_3
                Select Case destIndex
                    Case DEST_INDEX_JB
                        'V1も含める案件
                        tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.JB_V1).maxGroupNum = getEnabledCustomGroupNumForV1(E_CH_PLAN_KIND_INDEX.JB_V1, tMyInfo.tDest(intNum).tUpdate.maxCustomCHNum)
                    Case DEST_INDEX_J34B
                        'V1も含める案件
                        tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.J34B_V1).maxGroupNum = getEnabledCustomGroupNumForV1(E_CH_PLAN_KIND_INDEX.J34B_V1, tMyInfo.tDest(intNum).tUpdate.maxCustomCHNum)
                    Case DEST_INDEX_JAB
                        'V1も含める案件
                        tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.JB_V2).maxGroupNum = getEnabledCustomGroupNumForV1(E_CH_PLAN_KIND_INDEX.JB_V2, tMyInfo.tDest(intNum).tUpdate.maxCustomCHNum)
                    Case DEST_INDEX_J34BR
                        'V1無しの案件
                        tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.JAB_V2).maxGroupNum = getEnabledCustomGroupNumForV1(E_CH_PLAN_KIND_INDEX.JAB_V2, tMyInfo.tDest(intNum).tUpdate.maxCustomCHNum)
                    Case Else
                        '何もしない
                End Select
            Case USE_LOCATION_4
                '何もしない
            Case Else
                '何もしない
        End Select

        ' Location 4 and unknown locations change no EEPROM limits.
        Return True

ERR_MakeUpdateDataFromByteArray:
        Return False

    End Function

    ''' <summary>
    ''' Resets every tUpdate field of the destination to zero or Nothing, then sets to 0 the same
    ''' EEPROM group limits that MakeUpdateDataFromByteArray sets. Any runtime error returns False,
    ''' leaving earlier fields already cleared and the EEPROM limits untouched.
    ''' </summary>
    Public Function DeleteUpdateData(ByVal destIndex As Byte) As Boolean
        Dim intCS_TVBand As Integer
        Dim intCS_GPCH As Integer
        Dim intCS_Freq As Integer
        Dim intNum As Integer = destIndex


        On Error GoTo ERR_DeleteUpdateData
        ' The file's location, kept for the EEPROM check below before tUpdate is cleared.
        Dim location As Byte = tMyInfo.tDest(intNum).tUpdate.location
        'カスタムフラグ設定
        tMyInfo.tDest(intNum).tUpdate.customFlag = 0
        'カスタムバンド名設定
        tMyInfo.tDest(intNum).tUpdate.customName = Nothing
        'ロケーションデータ
        tMyInfo.tDest(intNum).tUpdate.location = 0
        'ローカル情報
        tMyInfo.tDest(intNum).tUpdate.destCode = 0
        'カスタムタイプ
        tMyInfo.tDest(intNum).tUpdate.customType = 0
        'TVバンド数
        tMyInfo.tDest(intNum).tUpdate.tvBandNum = 0
        'Cグループ数
        tMyInfo.tDest(intNum).tUpdate.maxCustomGPNum = 0
        'Cグループ内CH数
        tMyInfo.tDest(intNum).tUpdate.maxCustomCHNum = 0

        'TVバンドのループ
        For intCS_TVBand = 0 To (UBound(tMyInfo.tDest(CInt(destIndex)).tTVChannel))
            ' The loop bound comes from the model's channel table, since tvBandNum was zeroed
            ' above.
            tMyInfo.tDest(intNum).tUpdate.tCS_TVBand(intCS_TVBand).useFlag = 0
            tMyInfo.tDest(intNum).tUpdate.tCS_TVBand(intCS_TVBand).guardBand_L = 0
            tMyInfo.tDest(intNum).tUpdate.tCS_TVBand(intCS_TVBand).guardBand_H = 0
        Next

        'Cグループのループ
        For intCS_GPCH = 0 To (CH_NUM_MAX_CUSTOM_GP - 1)
            ' All CH_NUM_MAX_CUSTOM_GP groups are cleared, not only the count read from a file.
            tMyInfo.tDest(intNum).tUpdate.tCS_GPCH(intCS_GPCH).gpEnabled = 0
            tMyInfo.tDest(intNum).tUpdate.tCS_GPCH(intCS_GPCH).bandCode = 0
            ' Clears slots 0 to 23, so each group's usFreq must hold at least 24 entries; a
            ' shorter or unallocated array raises an error and the method returns False before the
            ' EEPROM reset.
            For intCS_Freq = 0 To 23
                tMyInfo.tDest(intNum).tUpdate.tCS_GPCH(intCS_GPCH).usFreq(intCS_Freq) = 0
            Next
        Next

        'ここでEEPROMチェックを行う。
        Select Case location
            ' Mirrors the pairs handled when loading, with each limit set to 0 instead of
            ' recomputed.
            Case USE_LOCATION_1
                Select Case destIndex
                    Case DEST_INDEX_JB, DEST_INDEX_JAB, DEST_INDEX_J34B
                        'V1限定なため、何もしない
                    Case DEST_INDEX_J34BR
                        tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.JB_V1).maxGroupNum = 0
                        tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.J34B_V1).maxGroupNum = 0
                    Case Else
                        '何もしない
                End Select
            Case USE_LOCATION_2
                Select Case destIndex
                    Case DEST_INDEX_JB
                        'V1も含める案件
                        tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.JB_V1).maxGroupNum = 0
                    Case DEST_INDEX_J34B
                        'V1も含める案件
                        tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.J34B_V1).maxGroupNum = 0
                    Case DEST_INDEX_JAB
                        'V1も含める案件
                        tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.JB_V2).maxGroupNum = 0
                    Case Else
                        '何もしない
                End Select
            Case USE_LOCATION_3
                Select Case destIndex
                    Case DEST_INDEX_JB
                        'V1も含める案件
                        tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.JB_V1).maxGroupNum = 0
                    Case DEST_INDEX_J34B
                        'V1も含める案件
                        tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.J34B_V1).maxGroupNum = 0
                    Case DEST_INDEX_JAB
                        'V1も含める案件
                        tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.JB_V2).maxGroupNum = 0
                    Case DEST_INDEX_J34BR
                        tMyInfo.eeprom_v1(E_CH_PLAN_KIND_INDEX.JAB_V2).maxGroupNum = 0
                    Case Else
                        '何もしない
                End Select
            Case USE_LOCATION_4
                '何もしない
            Case Else
                '何もしない
        End Select

        Return True

ERR_DeleteUpdateData:
        Return False


    End Function

    ''' <summary>
    ''' Divides the plan entry's remaining EEPROM pages by the pages one group needs and caps the
    ''' result at CH_NUM_MAX_CUSTOM_GP. With 16 slots a group needs 2 pages, so 9 remaining pages
    ''' allow 4 groups.
    ''' </summary>
    Private Function getEnabledCustomGroupNumForV1(ByVal eChpIndex As E_CH_PLAN_KIND_INDEX, ByVal customChannelNum As Integer) As Integer
        Dim intTotalCGroupNum As Integer
        ' getUseOnePageForCustomGroup returns a boxed Integer, unboxed here with CInt.
        Dim intUseOnePageCustomGroup As Integer = CInt(getUseOnePageForCustomGroup(customChannelNum))
        Dim intGroupNumToBeImprovment As Integer
        intTotalCGroupNum = tMyInfo.eeprom_v1(eChpIndex).remainEepPageNum \ intUseOnePageCustomGroup

        If intTotalCGroupNum > CH_NUM_MAX_CUSTOM_GP Then
            intGroupNumToBeImprovment = CH_NUM_MAX_CUSTOM_GP
        Else
            intGroupNumToBeImprovment = intTotalCGroupNum
        End If

        Return intGroupNumToBeImprovment

    End Function

    ''' <summary>
    ''' Rounds up the bytes of one group, a fixed 12 plus 2 per slot, to 32-byte pages. 10 slots
    ''' give 32 bytes, which is 1 page; 16 slots give 44 bytes, which is 2 pages.
    ''' </summary>
    Private Function getUseOnePageForCustomGroup(ByVal customChannelNum As Integer) As Object

        Dim value As Integer

        If (12 + 2 * customChannelNum) Mod 32 = 0 Then
            value = (12 + 2 * customChannelNum) \ 32
        Else
            value = ((12 + 2 * customChannelNum) \ 32) + 1
        End If

        Return value

    End Function

    ''' <summary>
    ''' Returns True when a band differs from the default (use flag 0 or a non-zero guard), when
    ''' custom type is 1, or when any group flag is 1. Unlike makeCustomFlag it ignores slot
    ''' frequencies and checks bands before custom type. Two location and model pairs skip some
    ''' bands. Any error returns False.
    ''' </summary>
    Public Function IsSrcFileCustomized(ByVal modelIndex As Integer, ByVal bytAry() As Byte) As Boolean
        Dim customType As Byte
        Dim tvBandNum As Byte
        Dim customChNum As Byte
        Dim chBand3 As Integer
        Dim chBand2 As Integer
        Dim locData As Byte

        On Error GoTo ERR_isSrcFileCustomized

        IsSrcFileCustomized = False

        locData = IniFileData.location
        customType = bytAry(34)
        tvBandNum = bytAry(35)
        customChNum = bytAry(37)

        For chBand2 = 0 To tvBandNum - 1
            ' For location 2 and model 1, band 7 is never examined.
            If ((locData = USE_LOCATION_2) And (modelIndex = 1)) Then
                If chBand2 <> 7 Then
                    If bytAry(256 + 3 * chBand2) = 0 Then
                        IsSrcFileCustomized = True
                        Exit Function
                    End If
                    If bytAry(257 + 3 * chBand2) <> 0 Then
                        IsSrcFileCustomized = True
                        Exit Function
                    End If
                    If bytAry(258 + 3 * chBand2) <> 0 Then
                        IsSrcFileCustomized = True
                        Exit Function
                    End If
                End If
            ElseIf ((locData = USE_LOCATION_3) And (modelIndex = 3)) Then
                ' For location 3 and model 3, bands 3 and 4 are never examined, matching the
                ' zeroed first bands MakeSrcData writes for model 3.
                If (chBand2 <> 3) And (chBand2 <> 4) Then
                    If bytAry(256 + 3 * chBand2) = 0 Then
                        IsSrcFileCustomized = True
                        Exit Function
                    End If
                    If bytAry(257 + 3 * chBand2) <> 0 Then
                        IsSrcFileCustomized = True
                        Exit Function
                    End If
                    If bytAry(258 + 3 * chBand2) <> 0 Then
                        IsSrcFileCustomized = True
                        Exit Function
                    End If
                End If
            Else
                If bytAry(256 + 3 * chBand2) = 0 Then
                    IsSrcFileCustomized = True
                    Exit Function
                End If
                If bytAry(257 + 3 * chBand2) <> 0 Then
                    IsSrcFileCustomized = True
                    Exit Function
                End If
                If bytAry(258 + 3 * chBand2) <> 0 Then
                    IsSrcFileCustomized = True
                    Exit Function
                End If
            End If
        Next chBand2

        If customType = 1 Then
            IsSrcFileCustomized = True
            Exit Function
        End If

        For chBand2 = 0 To NUM_CUSTOM_GP
            ' Group g's flag is at 256 + 3 * bands + g * (2 * slots + 2); with 8 bands and 16
            ' slots, group 1's flag is at 314.
            If bytAry(256 + 3 * CInt(tvBandNum) + (customChNum * 2 + 2) * chBand2) = 1 Then
                IsSrcFileCustomized = True
                Exit Function
            End If
        Next chBand2

        Return False

ERR_isSrcFileCustomized:
        Return False
    End Function

    ''' <summary>
    ''' Returns False when bands exist and none has use flag 1. Otherwise custom type 0 returns True
    ''' at once. Other types also need a group with flag 1, and then subCheckSrcFileAbleToWrite
    ''' decides. With zero bands the first test is passed because its loop never runs.
    ''' </summary>
    Public Function CheckSrcFileAbleToWrite(ByVal bytAry() As Byte, ByVal destIndex As Byte) As Boolean
        Dim tvUseFlg As Boolean
        Dim cgUseFlg As Boolean

        On Error GoTo ERR_CheckSrcFileAbleToWrite

        tvUseFlg = False
        cgUseFlg = False

        Dim customType As Byte = bytAry(34)
        Dim tvBandNum As Byte = bytAry(35)
        Dim customChNum As Byte = bytAry(37)

        Dim chBand2 As Integer

        For chBand2 = 0 To tvBandNum - 1
            ' tvUseFlg ends True only when every band was examined and none had flag 1; one flag
            ' of 1 ends the loop with False.
            If bytAry(256 + 3 * chBand2) = 1 Then
                tvUseFlg = False
                Exit For
            Else
                tvUseFlg = True
            End If
        Next chBand2

        If tvUseFlg = True Then
            Return False
        End If

        'CUSTOM_TYPE_ALL_で0ならば、書き込み可能である
        If customType = 0 Then
            Return True
        End If

        ' Same pattern for groups: cgUseFlg ends True, which rejects the file, when no group flag
        ' equals 1.
        For chBand2 = 0 To NUM_CUSTOM_GP
            If bytAry(256 + 3 * tvBandNum + (customChNum * 2 + 2) * chBand2) = 1 Then
                cgUseFlg = False
                Exit For
            Else
                cgUseFlg = True
            End If
        Next chBand2

        If cgUseFlg = True Then
            Return False
        End If

        Return subCheckSrcFileAbleToWrite(bytAry, destIndex)

ERR_CheckSrcFileAbleToWrite:

        Return False

    End Function

    ''' <summary>
    ''' Rebuilds band limits and used-group frequencies from the array, then, for each band in use,
    ''' calls a range check chosen by location, destination and guard values. The loop stops at the
    ''' first band whose check returns True, and that result is returned. With no band in use, or a
    ''' location 1 destination not listed, the result stays False, as it does on any error.
    ''' </summary>
    Private Function subCheckSrcFileAbleToWrite(ByVal bytAry() As Byte, ByVal destIndex As Byte) As Boolean
        Dim tvUseFlg As Boolean
        Dim locData As Byte
        Dim reObj As Boolean
        Dim intNum As Integer = destIndex
        Dim customChNum As Byte
        Dim tvBandNum As Byte
        Dim chBand2 As Integer
        Dim chBand4 As Integer
        Dim ar_check_cg() As T_CHECK_CG
        Dim ar_check_tv_band() As T_CHECK_TV_BAND

        On Error GoTo ERR_subCheckSrcFileAbleToWrite

        locData = IniFileData.location

        tvBandNum = bytAry(35)
        customChNum = bytAry(37)

        ' One entry per band and one per group; the group array always has CH_NUM_MAX_CUSTOM_GP
        ' entries, whatever byte 36 says.
        ReDim ar_check_tv_band(tvBandNum - 1)
        ReDim ar_check_cg(CH_NUM_MAX_CUSTOM_GP - 1)

        For chBand2 = 0 To UBound(ar_check_cg)
            ' Each group's slot array is allocated before any frequency is stored in it.
            ar_check_cg(chBand2).Initialize(customChNum)
        Next chBand2

        'ファイル上にある内容を格納
        For chBand2 = 0 To UBound(ar_check_tv_band)
            If bytAry(256 + 3 * chBand2) = 0 Then
                ar_check_tv_band(chBand2).tvUseFlg = False
            Else
                ar_check_tv_band(chBand2).tvUseFlg = True
            End If
            ar_check_tv_band(chBand2).guard_L = bytAry(256 + 3 * chBand2 + 1)
            ar_check_tv_band(chBand2).guard_U = bytAry(256 + 3 * chBand2 + 2)
        Next chBand2

        For chBand2 = 0 To UBound(ar_check_tv_band)
            If ar_check_tv_band(chBand2).tvUseFlg = True Then
                ' With startFreq 470 and lower guard 6 the minimum is 470 * 40 + 6 = 18806; with
                ' endFreq 710 and upper guard 4 the maximum is 28400 - 4 = 28396. A result outside
                ' 0 to 65535 raises an error and the method returns False.
                ar_check_tv_band(chBand2).usMinFreq = CType(tMyInfo.tDest(intNum).tTVChannel(chBand2).startFreq * 40 + ar_check_tv_band(chBand2).guard_L, UInt16)
                ar_check_tv_band(chBand2).usMaxFreq = CType(tMyInfo.tDest(intNum).tTVChannel(chBand2).endFreq * 40 - ar_check_tv_band(chBand2).guard_U, UInt16)
            End If
        Next chBand2

        '帯域テーブル
        For chBand2 = 0 To UBound(ar_check_cg)
            ' Any non-zero flag counts as used here, while CheckSrcFileAbleToWrite looks for
            ' exactly 1. Slots of unused groups stay 0.
            If bytAry(256 + 3 * tvBandNum + (customChNum * 2 + 2) * chBand2) = 0 Then
                ar_check_cg(chBand2).useFlg = False
            Else
                ar_check_cg(chBand2).useFlg = True
            End If

            If (ar_check_cg(chBand2).useFlg = True) Then
                For chBand4 = 0 To UBound(ar_check_cg(chBand2).usFreq)
                    ' Low byte first, as MakeSrcData writes it.
                    ar_check_cg(chBand2).usFreq(chBand4) = bytAry(256 + 3 * tvBandNum + (customChNum * 2 + 2) * chBand2 + 2 + 2 * chBand4) + bytAry(256 + 3 * tvBandNum + (customChNum * 2 + 2) * chBand2 + 2 + 2 * chBand4 + 1) * &H100
                Next
            End If
        Next chBand2

        Select Case locData
            Case USE_LOCATION_1
                Select Case intNum
                    ' At location 1 these destinations pick the check by the band's lower guard:
                    ' zero uses the Greater form, non-zero the GreaterOrEqual form.
                    Case DEST_INDEX_JB, DEST_INDEX_JAB, DEST_INDEX_J43B, DEST_INDEX_J34B
                        For chBand2 = 0 To UBound(ar_check_tv_band)
                            If (ar_check_tv_band(chBand2).tvUseFlg = True) Then
                                If (ar_check_tv_band(chBand2).guard_L = 0) Then
                                    reObj = Check_Greater_LessOrEqual(chBand2, 0, UBound(ar_check_cg), ar_check_tv_band, ar_check_cg)
                                    If reObj = True Then Exit For
                                Else
                                    reObj = Check_GreaterOrEqual_LessOrEqual(chBand2, 0, UBound(ar_check_cg), ar_check_tv_band, ar_check_cg)
                                    If reObj = True Then Exit For
                                End If
                            End If

                        Next chBand2
                    ' J34BR picks by the upper guard instead: zero uses the Less form, non-zero
                    ' the LessOrEqual form.
                    Case DEST_INDEX_J34BR
                        For chBand2 = 0 To UBound(ar_check_tv_band)
                            If (ar_check_tv_band(chBand2).tvUseFlg = True) Then
                                If (ar_check_tv_band(chBand2).guard_U = 0) Then
                                    reObj = Check_GreaterOrEqual_Less(chBand2, 0, UBound(ar_check_cg), ar_check_tv_band, ar_check_cg)
                                    If reObj = True Then Exit For
                                Else
                                    reObj = Check_GreaterOrEqual_LessOrEqual(chBand2, 0, UBound(ar_check_cg), ar_check_tv_band, ar_check_cg)
                                    If reObj = True Then Exit For
                                End If
                            End If

                        Next chBand2

                End Select
            ' Location 2 always uses the inclusive check on both ends.
            Case USE_LOCATION_2
                For chBand2 = 0 To UBound(ar_check_tv_band)
                    If (ar_check_tv_band(chBand2).tvUseFlg = True) Then
                        reObj = Check_GreaterOrEqual_LessOrEqual(chBand2, 0, UBound(ar_check_cg), ar_check_tv_band, ar_check_cg)
                        If reObj = True Then
                            Exit For
                        End If
                    End If
                Next chBand2
            ' Locations 3 and 4 choose by the lower guard, as location 1 does for its first list.
            Case USE_LOCATION_3, USE_LOCATION_4
                For chBand2 = 0 To UBound(ar_check_tv_band)
                    If (ar_check_tv_band(chBand2).tvUseFlg = True) Then
                        If (ar_check_tv_band(chBand2).guard_L = 0) Then
                            reObj = Check_Greater_LessOrEqual(chBand2, 0, UBound(ar_check_cg), ar_check_tv_band, ar_check_cg)
                            If reObj = True Then Exit For
                        Else
                            reObj = Check_GreaterOrEqual_LessOrEqual(chBand2, 0, UBound(ar_check_cg), ar_check_tv_band, ar_check_cg)
                            If reObj = True Then Exit For
                        End If
                    End If
                Next chBand2
        End Select
        ' Unknown locations skip all checks, so they return False.
        Return reObj

ERR_subCheckSrcFileAbleToWrite:

        Return False
    End Function

    ''' <summary>
    ''' pObj is late-bound and must expose Filter, DefaultExt and FileName; the filter becomes "src
    ''' files (*.src)|*.src" and any previous file name is cleared.
    ''' </summary>
    Public Sub InitSaveFileDialog(ByRef pObj As Object)
        Dim fileName As String = ""
        Dim extentionPre As String = ""

        fileName = fileName & STR_EXTENSION_NAME
        fileName = fileName & " files (*." & STR_EXTENSION_NAME & ")|*."
        fileName = fileName & STR_EXTENSION_NAME

        pObj.Filter = fileName
        pObj.DefaultExt = STR_EXTENSION_NAME
        pObj.FileName = ""

    End Sub

    ''' <summary>
    ''' The folder is created under the user's Documents folder, and only when it does not exist
    ''' yet.
    ''' </summary>
    Public Sub MakeDirectory(ByVal strFolderName As String)
        Dim strFolderPath As String
        strFolderPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\" & strFolderName
        If System.IO.Directory.Exists(strFolderPath) Then
        Else
            System.IO.Directory.CreateDirectory(strFolderPath)
        End If
    End Sub

    ''' <summary>
    ''' Sets the same filter on Form_Top's open dialog. The dialog starts in the named Documents
    ''' subfolder when it exists and in Documents otherwise.
    ''' </summary>
    Public Sub InitOpenFileDialog(ByVal strFolderName As String)

        Dim fileName As String = ""
        Dim extentionPre As String = ""
        Dim strFolderPath As String

        strFolderPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\" & strFolderName

        fileName = fileName & STR_EXTENSION_NAME
        fileName = fileName & " files (*." & STR_EXTENSION_NAME & ")|*."
        fileName = fileName & STR_EXTENSION_NAME

        With Form_Top
            .OpenFileDialog1.Filter = fileName
            .OpenFileDialog1.DefaultExt = STR_EXTENSION_NAME
            .OpenFileDialog1.FileName = ""
            If System.IO.Directory.Exists(strFolderPath) Then
                .OpenFileDialog1.InitialDirectory = strFolderPath
            Else
                .OpenFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            End If
        End With

    End Sub

    ''' <summary>
    ''' SRCファイルにてバンド毎に設定可能なカスタムチャンネル数がROMに持っているものを越えていた場合には、SRC上に設定されている数を返す。
    ''' また、チェック結果を返し、Falseであればエラー発生である。
    ''' </summary>
    ''' <param name="modelIndex"></param>
    ''' <param name="bytAry"></param>
    ''' <param name="ptRet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsOKMaxCustomGroups(ByVal modelIndex As Integer, ByVal bytAry() As Byte, ByRef ptRet As T_RESULT_CUSTOM_INFO) As Boolean
        Dim rtn As Boolean = True
        Dim bandCode As Byte
        Dim bandIndex As Integer
        Dim maxNum As Integer = bytAry(37)
        Dim maxCG As Integer = bytAry(36)
        Dim maxCHIndex As Integer
        Dim bUseFlg As Boolean
        Dim intTVBandNum As Integer = bytAry(35)
        ' One counter per entry of the model's band table, all starting at zero.
        Dim ar_useCgofBand(0 To UBound(tMyInfo.tDest(modelIndex).tBand_Group_Ch)) As Integer

        Dim indexA As Integer

        'SRCファイル上に定義されている内容のカスタムチャンネルの数を保持
        For indexA = 0 To maxCG - 1
            ' Only groups with flag 1 count; the group count comes from byte 36 and the record
            ' size from byte 37.
            If bytAry(256 + 3 * intTVBandNum + indexA * (2 + 2 * maxNum)) = 1 Then
                bandCode = bytAry(256 + 3 * intTVBandNum + indexA * (2 + 2 * maxNum) + 1)
                bandIndex = Mod_CustomSetting.GetBandIndexFromBandCode(bandCode, CByte(modelIndex))
                '使用フラグONの場合にしか数を取得しない
                ar_useCgofBand(bandIndex) = ar_useCgofBand(bandIndex) + 1
            End If
        Next

        'ROMに記載のカスタムチャンネル数と比較を行う
        For indexA = 0 To UBound(ar_useCgofBand)
            ' A band is over its limit only when its count is strictly greater; a count equal to
            ' the limit passes.
            If (tMyInfo.tDest(modelIndex).tBand_Group_Ch(indexA).maxCustomGPNum < ar_useCgofBand(indexA)) Then
                ptRet.maxCustomGroup = tMyInfo.tDest(modelIndex).tBand_Group_Ch(indexA).maxCustomGPNum
                ptRet.strBand = tMyInfo.tDest(modelIndex).tBand_Group_Ch(indexA).name
                rtn = False
            End If
        Next indexA

        Return rtn

    End Function

    ''' <summary>
    ''' Looks up the band code in the table for the location, by model row and band column. An
    ''' unknown location or an out-of-range index gives &amp;HFF, which MakeSrcData then stores as
    ''' the group's band code.
    ''' </summary>
    Public Function getBandCode(ByVal locDat As Byte, ByVal modelIdx As Byte, ByVal bandIdx As Integer) As Byte

        On Error GoTo ERR_getBandCode

        getBandCode = &HFF

        Select Case locDat
            Case USE_LOCATION_1
                getBandCode = Loc1_DBCode_Table(modelIdx, bandIdx)
            Case USE_LOCATION_2
                getBandCode = Loc2_DBCode_Table(modelIdx, bandIdx)
            Case USE_LOCATION_3
                getBandCode = Loc3_DBCode_Table(modelIdx, bandIdx)
            Case USE_LOCATION_4
                getBandCode = Loc4_DBCode_Table(modelIdx, bandIdx)
        End Select

        Exit Function

ERR_getBandCode:
        Return &HFF

    End Function

    ''' <summary>
    ''' Returns the model's frequency value for a band and channel index; any lookup failure gives
    ''' &amp;HFFFF, the same value MakeSrcData uses for an empty slot.
    ''' </summary>
    Private Function getIntFreq(ByVal modelIdx As Integer, ByVal bandIdx As Integer, ByVal frqIdx As Integer) As UInt16

        On Error GoTo ERR_getIntFreq

        getIntFreq = tMyInfo.tDest(modelIdx).tBandAllFreq(bandIdx).intFreq(frqIdx)

        Exit Function

ERR_getIntFreq:
        Return &HFFFF

    End Function

    ''' <summary>
    ''' Adds bytes from startAdr up to size - 1, so size is an end index, not a count, when startAdr
    ''' is not 0. A Long keeps the sum from overflowing, and it wraps at 2^32. Bytes 01 FF 10 give
    ''' &amp;H110. Reading past the array returns 0.
    ''' </summary>
    Private Function calcCheckSum(ByVal bData() As Byte, ByVal startAdr As Integer, ByVal size As Integer) As UInteger
        Dim lngIndex As Long
        Dim lngSum As Long = 0

        On Error GoTo ERR_calcCheckSum

        For lngIndex = startAdr To size - 1
            lngSum = lngSum + bData(lngIndex)
            If lngSum >= &H100000000L Then
                lngSum = lngSum - &H100000000L
            End If
        Next lngIndex

        Return CUInt(lngSum)

ERR_calcCheckSum:
        Return 0

    End Function

    ''' <summary>
    ''' Returns the footer offset: 256 + 3 * bands + groups * (2 + 2 * slots). With 8 bands, 12
    ''' groups and 16 slots that is 256 + 24 + 408 = 688; an error returns 0.
    ''' </summary>
    Private Function getCheckSumAddress(ByVal tvBandNum As Byte, ByVal gpNum As Byte, ByVal chNum As Byte) As Integer
        Dim TVSize As Integer
        Dim CGSize As Integer
        Dim DLMSize As Integer

        On Error GoTo ERR_getCheckSumAddress

        Dim HeaderSize As Integer = FILE_HEADER_SIZE
        TVSize = FILE_TV_BAND_ITEM_SIZE * tvBandNum
        CGSize = gpNum * (2 + 2 * chNum)
        DLMSize = TVSize + CGSize

        getCheckSumAddress = HeaderSize + DLMSize

        Exit Function

ERR_getCheckSumAddress:
        Return 0

    End Function


End Module
