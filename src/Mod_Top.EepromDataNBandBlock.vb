' Rebuilds the channel-plan EEPROM image tAryEepRom(eIndex) for two 72MHz N-band-block chip plan
' kinds. It loads the firmware resource as pages of &H20 bytes, then handles the resource's band
' blocks one destination at a time, in the order set in simukeIndex. For each block it reads the
' existing bands and groups and sizes the custom groups enabled in tMyInfo.tDest. It then shifts
' band and group addresses by the bytes added in this block and every earlier one, and writes the
' new header, group tables and moved band data. Blocks must be built in order, because each
' block's target page is found from the image already written for the block before it. Any error
' makes the function return False.
Option Strict Off
Option Explicit On

Partial Module Mod_Top

    '============================================================
    'EEP生成処理(72MHz/N帯ブロック版)
    '  機能　：EEP生成処理を実施する(72MHz/N帯ブロック対応機種用)
    '          FWのリソースから帯域ブロック毎の帯域情報を読み出す
    '          ユーザー設定中の使用帯域のみ下記テーブルに書き込む
    '          仕向毎使用帯域選択テーブル ─┬─帯域1 : ─┬─番組1(12ch分)
    '                                      └─帯域2 : ・・・
    '  引数　：(入力) eIndex : EEPインデックス(WH/JB/J1)
    '　戻り値：(出力) 0:NG   1:OK
    '============================================================
    Private Function make_EEPROM_Data_New_72MHz_NBandBlock(ByVal eIndex As E_CH_PLAN_KIND_INDEX) As Boolean
        ' Any runtime error below lands here and makes the function return False, including an
        ' index past an array's end. Whatever was already written to tAryEepRom(eIndex) stays
        ' there.
        On Error GoTo ErrorHandler

        Dim blockTopPage As Integer = 0
        Dim AdrTable() As Integer = Nothing
        Dim NewAdrTable() As Integer = Nothing
        Dim simukeIndex() As E_SIMUKE_INDEX = Nothing
        Dim idx As Integer
        Dim i As Integer, j As Integer, x As Integer, k As Integer, bandNum As Integer
        Dim pageAdr As UShort, stBandSize As Integer
        Dim stGroupAdr() As T_CHPLAN_BAND_INFO = Nothing
        Dim topPage As Integer
        Dim oldTopPageAdr() As T_CHPLAN_BAND_INFO = Nothing
        Dim eepAdr As Integer
        Dim cj As E_SIMUKE_INDEX, jAll As Integer
        Dim useFlag As Boolean
        Dim cjIdx As Integer
        Dim stGroupAddrOffset() As UShort = Nothing
        Dim makeBandMode As E_MAKE_BAND
        Dim sBuf As String = ""
        Dim eep_data() As T_EEPROM_DATA = Nothing
        Dim eepIdx As Integer
        Dim makeGroupListNo() As Byte
        Dim datIdx As Byte
        Dim pageOffsetNum As Byte
        Dim tvb As UShort
        Dim gpUse As Byte
        Dim cIndex As Integer
        Dim dvIdx As Integer
        Dim srcIdx As Integer

        Dim fileLocation As Integer = IniFileData.location
        Dim gpEnableBits(3) As Byte

        topPage = 0

        Dim etIdx As Integer
        ' A zero EEP type is treated as failure before any resource is read.
        etIdx = getEepTypeFromCHPlanKindIndex(eIndex)
        If etIdx = 0 Then
            GoTo ErrorHandler
        End If
        Call Read_Resource(CByte(etIdx), sBuf)

        ' リソースを読み込んでバイナリデータ(EEPデータ)へ変換する
        Call Conv_Str2EEPROM_Data(getEepType(CByte(etIdx)), eep_data, sBuf)
        ' The output image gets exactly as many pages as the resource. Only each page's start
        ' address is copied here, so that GetEepRomTopPage can later find pages of the new image
        ' by address. The data bytes are filled in by the copies below.
        ReDim tAryEepRom(eIndex).tEepRom(UBound(eep_data))
        For i = 0 To UBound(tAryEepRom(eIndex).tEepRom)
            tAryEepRom(eIndex).tEepRom(i).Initialize()
        Next
        '読み込んだリソースデータをスタートアドレス情報のみコピーする
        For i = 0 To UBound(eep_data)
            tAryEepRom(eIndex).tEepRom(i).PageStartAddress = eep_data(i).PageStartAddress
        Next

        '帯域数を取得する
        Select Case eIndex
            Case E_CH_PLAN_KIND_INDEX.WL_WM_WH_V3
                ' Byte 0 of page 0 holds the block count. Bytes 1+2i (low) and 2+2i (high) hold
                ' block i's start address. Three destinations are assigned, so a count below 3
                ' raises an index error and the function returns False.
                bandNum = eep_data(0).data(0)
                '仕向設定で想定している帯域の並び順にする
                ReDim simukeIndex(bandNum - 1)
                ReDim AdrTable(bandNum - 1)
                ReDim NewAdrTable(bandNum - 1)
                ReDim stGroupAddrOffset(bandNum - 1)
                simukeIndex(0) = E_SIMUKE_INDEX.WL
                simukeIndex(1) = E_SIMUKE_INDEX.WM
                simukeIndex(2) = E_SIMUKE_INDEX.WH

                For i = 0 To bandNum - 1
                    ' Turns the little-endian block address into a page index by subtracting
                    ' EEP_CNT_PAGE_NUM_1536 and integer-dividing by EEPROM_PAGE_SIZE. For block 1
                    ' the bytes read are data(3) as low and data(4) as high.
                    AdrTable(i) = ((eep_data(0).data(2 + i * 2) * &H100 + eep_data(0).data(1 + i * 2)) - EEP_CNT_PAGE_NUM_1536) \ EEPROM_PAGE_SIZE
                Next
            Case E_CH_PLAN_KIND_INDEX.WH_JB_J1_2G_V3
                bandNum = eep_data(0).data(0)
                '仕向設定で想定している帯域の並び順にする
                ReDim simukeIndex(bandNum - 1)
                ReDim AdrTable(bandNum - 1)
                ReDim NewAdrTable(bandNum - 1)
                ReDim stGroupAddrOffset(bandNum - 1)
                simukeIndex(0) = E_SIMUKE_INDEX.WH
                simukeIndex(1) = E_SIMUKE_INDEX.JAB
                simukeIndex(2) = E_SIMUKE_INDEX.J1_2G

                ' Same address-to-page conversion as the WL/WM/WH case; only the destination order
                ' differs.
                For i = 0 To bandNum - 1
                    AdrTable(i) = ((eep_data(0).data(2 + i * 2) * &H100 + eep_data(0).data(1 + i * 2)) - EEP_CNT_PAGE_NUM_1536) \ EEPROM_PAGE_SIZE
                Next
            Case Else
                ' Any other chip plan kind is not handled here and returns False.
                GoTo ErrorHandler
        End Select

        '仕向対応情報ページ(ダウンロード情報)を保存
        eepIdx = 0
        blockTopPage = NewAdrTable(cjIdx)
        ' Copies the first 256 bytes, pages 0 to 7, unchanged. The byte index wraps every &H20,
        ' and eepIdx moves to the next page after byte &H1F. Page 0's block addresses are
        ' overwritten at the end, once the new block positions are known.
        For i = 0 To 255
            tAryEepRom(eIndex).tEepRom(eepIdx).data(i Mod &H20) = eep_data(eepIdx).data(i Mod &H20)
            If i <> 0 AndAlso i Mod &H20 = &H1F Then
                eepIdx += 1 'EEPページを超えてたら、次のページ
            End If
        Next

        ' Only the first byte equal to 32 among bytes 2 to 9 of page 1 becomes 67; if none is 32,
        ' the page is left as is. Each customized block's page +1 gets the same edit below.
        For i = 0 To 7
            If tAryEepRom(eIndex).tEepRom(1).data(2 + i) = CByte(32) Then
                tAryEepRom(eIndex).tEepRom(1).data(2 + i) = CByte(67)
                Exit For
            End If
        Next

        '仕向設定で想定している帯域の並び順でコピー
        For cjIdx = 0 To UBound(simukeIndex)
            cj = simukeIndex(cjIdx)
            ' Block 0 keeps its source page. Every later block's target page is set at the end of
            ' the previous iteration, from the image written so far.
            If cjIdx = 0 Then
                NewAdrTable(cjIdx) = AdrTable(cjIdx)
            End If

            ' Only the JAB destination uses JB mode, which puts every custom group into band 0.
            ' All other destinations place each group in the band given by its band code.
            If simukeIndex(cjIdx) = E_SIMUKE_INDEX.JAB Then
                makeBandMode = E_MAKE_BAND.JB
            Else
                makeBandMode = E_MAKE_BAND.OTHERS
            End If

            '帯域見出し位置とそれぞれの帯域のデータ構造を取得する
            bandNum = CByte(eep_data(AdrTable(cjIdx)).data(0))
            ReDim oldTopPageAdr(bandNum - 1)
            For i = 0 To bandNum - 1
                oldTopPageAdr(i).bandAdr = eep_data(AdrTable(cjIdx)).data(2 + i * 2) * &H100 + eep_data(AdrTable(cjIdx)).data(1 + i * 2)
            Next
            For i = 0 To bandNum - 1
                ' The band's top page holds topFreq in bytes &HB (low) and &HC (high), and the
                ' group count in byte &HD. From &HE onward it holds one page-offset byte per
                ' group.
                topPage = GetEepRomTopPage(oldTopPageAdr(i).bandAdr, eep_data)
                If topPage = E_TF_FLAG._INVALID Then
                    GoTo ErrorHandler
                Else
                    oldTopPageAdr(i).topFreq = eep_data(topPage).data(&HC) * 256 + eep_data(topPage).data(&HB)
                    oldTopPageAdr(i).gpNum = CByte(eep_data(topPage).data(&HD))

                    ' A group count of 0 gives an empty array, so the offset and size loops below
                    ' skip the band.
                    ReDim oldTopPageAdr(i).tGp(oldTopPageAdr(i).gpNum - 1)

                    '各番組表で先頭以外の情報を取得
                    For j = 0 To UBound(oldTopPageAdr(i).tGp)
                        ' Offset bytes spill into the next page; for example, group 18 sits at
                        ' &HE+18 = &H20, which is page +1, byte 0.
                        pageOffsetNum = CByte((&HE + j) \ 32)
                        oldTopPageAdr(i).tGp(j).pageOffset = CByte(eep_data(topPage + pageOffsetNum).data((&HE + j) Mod 32))
                    Next

                    ' bandSize starts at &H40, the two header pages, and then adds the size of
                    ' each existing group.
                    oldTopPageAdr(i).bandSize = &H40
                    For j = 0 To UBound(oldTopPageAdr(i).tGp)
                        ' Finds the page whose start address equals bandAdr + &H20 * pageOffset.
                        ' If no page matches, x ends one past UBound(eep_data), the next read
                        ' raises, and the function returns False.
                        For x = AdrTable(cjIdx) To UBound(eep_data)
                            '先頭アドレスとぺ-ジオフセットで現在のページ位置を取得
                            pageAdr = oldTopPageAdr(i).bandAdr + CUShort(&H20 * oldTopPageAdr(i).tGp(j).pageOffset)
                            'ページ開始アドレスで現在の帯域サイズを加算していく

                            If pageAdr = eep_data(x).PageStartAddress Then
                                Exit For
                            End If
                        Next
                        ' A group's first byte holds &HF0 plus its page count minus one; for
                        ' example, &HF2 means 3 pages, or &H60 bytes.
                        oldTopPageAdr(i).bandSize += (eep_data(x).data(0) - &HF0 + 1) * &H20
                        oldTopPageAdr(i).tGp(j).pageSize = (eep_data(x).data(0) - &HF0 + 1) * &H20
                    Next
                End If
            Next

            '帯域毎の情報を取得
            ReDim stGroupAdr(bandNum - 1)

            '番組情報をリセット
            For j = 0 To bandNum - 1
                ' Each band starts with one spare slot. A new group is written into the current
                ' last slot (datIdx), a fresh spare is appended, and the spare is trimmed once all
                ' groups are added.
                ReDim Preserve stGroupAdr(j).tGp(0)
                stGroupAdr(j).tGp(0).Initialize()
            Next

            ' makeGroupListNo follows the same spare-slot pattern. In JB mode it lists band 0's
            ' slots in the order they were added, which is 0, 1, 2 and so on.
            ReDim makeGroupListNo(0)

            If makeBandMode = E_MAKE_BAND.JB Then

                '対象となるリソース内の番組先頭アドレスを取得(JBのみこの方式)
                For i = 0 To CUSTOM_GP_NUM - 1
                    k = 0
                    datIdx = CByte(UBound(stGroupAdr(k).tGp))
                    ' In JB mode only groups with band code CH_PLAN_JB are added, and all of them go into
                    ' band 0.
                    If tMyInfo.tDest(cj).tUpdate.tCS_GPCH(i).bandCode = CH_PLAN_JB Then  '8CH以外
                        gpUse = CByte(getCustomGpEnabledChNum(cj, i))

                        ' Groups with no enabled channels take no space and get no slot, so the
                        ' later lookups by cgIndex find nothing for them.
                        If gpUse <> 0 Then
                            ReDim Preserve stGroupAdr(k).tGp(UBound(stGroupAdr(k).tGp) + 1)
                            stGroupAdr(k).tGp(UBound(stGroupAdr(k).tGp)).Initialize()
                            ' Group size is 12 bytes plus 2 per enabled channel, integer-divided
                            ' by &H20, plus one page. Five channels give 22 bytes, one page
                            ' (&H20). Twelve give 36 bytes, two pages (&H40). Ten give exactly 32
                            ' bytes and still take two pages.
                            stGroupAdr(k).bandSize += ((&HC + &H2 * gpUse) \ &H20 + 1) * &H20
                            stGroupAdr(k).gpNum += 1

                            stGroupAdr(k).tGp(datIdx).pageSize = ((&HC + &H2 * gpUse) \ &H20 + 1) * &H20
                            stGroupAdr(k).tGp(datIdx).cgIndex = i

                            makeGroupListNo(UBound(makeGroupListNo)) = datIdx
                            ReDim Preserve makeGroupListNo(UBound(makeGroupListNo) + 1)

                        End If

                    End If
                Next

                ' In JB mode all added bytes are in band 0, so only band 0's size counts toward
                ' this block's growth.
                stGroupAddrOffset(cjIdx) += stGroupAdr(k).bandSize
                ' Drops the spare entry; if no group was added, the list becomes empty.
                ReDim Preserve makeGroupListNo(UBound(makeGroupListNo) - 1)

                For i = 0 To bandNum - 1
                    ReDim Preserve stGroupAdr(i).tGp(UBound(stGroupAdr(i).tGp) - 1)
                Next

            Else
                '対象となるリソース内の番組先頭アドレスを取得(非JBのみこの方式)
                For i = 0 To CUSTOM_GP_NUM - 1
                    ' The band index k comes from the group's band code. datIdx is read before the
                    ' enable check, so a skipped group leaves the spare slot free for the next
                    ' group in that band.
                    k = GetBandIndexFromBandCode(tMyInfo.tDest(cj).tUpdate.tCS_GPCH(i).bandCode, CByte(cj))
                    datIdx = CByte(UBound(stGroupAdr(k).tGp))
                    gpUse = CByte(getCustomGpEnabledChNum(cj, i))

                    If gpUse <> 0 Then
                        ReDim Preserve stGroupAdr(k).tGp(UBound(stGroupAdr(k).tGp) + 1)
                        stGroupAdr(k).tGp(UBound(stGroupAdr(k).tGp)).Initialize()
                        stGroupAdr(k).bandSize += ((&HC + &H2 * gpUse) \ &H20 + 1) * &H20
                        stGroupAdr(k).gpNum += 1

                        stGroupAdr(k).tGp(datIdx).pageSize = ((&HC + &H2 * gpUse) \ &H20 + 1) * &H20
                        stGroupAdr(k).tGp(datIdx).cgIndex = i

                    End If
                Next

                '帯域サイズ
                For i = 0 To bandNum - 1
                    ' The block grows by the sum of all its bands' added sizes, and every later
                    ' block shifts by this amount.
                    stGroupAddrOffset(cjIdx) += stGroupAdr(i).bandSize
                Next

                For i = 0 To bandNum - 1
                    ReDim Preserve stGroupAdr(i).tGp(UBound(stGroupAdr(i).tGp) - 1)
                Next

            End If

            'アドレス調整
            If cjIdx = 0 Then
                ' A band moves by the bytes added to earlier bands of this block, and in later
                ' blocks also by every earlier block's growth. For example, block 1, band 2 gets
                ' its old address + stGroupAddrOffset(0) + the added sizes of bands 0 and 1.
                For i = 0 To bandNum - 1
                    If i = 0 Then
                        stGroupAdr(i).bandAdr = oldTopPageAdr(i).bandAdr
                    Else
                        stGroupAdr(i).bandAdr = oldTopPageAdr(i).bandAdr
                        For j = 0 To i - 1
                            stGroupAdr(i).bandAdr += stGroupAdr(j).bandSize
                        Next
                    End If
                Next
            Else
                For i = 0 To bandNum - 1
                    If i = 0 Then
                        stGroupAdr(i).bandAdr = oldTopPageAdr(i).bandAdr
                        For j = 0 To cjIdx - 1
                            stGroupAdr(i).bandAdr += stGroupAddrOffset(j)
                        Next
                    Else
                        stGroupAdr(i).bandAdr = oldTopPageAdr(i).bandAdr
                        For j = 0 To cjIdx - 1
                            stGroupAdr(i).bandAdr += stGroupAddrOffset(j)
                        Next
                        For j = 0 To i - 1
                            stGroupAdr(i).bandAdr += stGroupAdr(j).bandSize
                        Next
                    End If
                Next
            End If

            If makeBandMode = E_MAKE_BAND.JB Then
                ' New groups go right after the band's existing content (new band address plus old
                ' bandSize), then back to back: each one starts at the previous one's topAdr plus
                ' its pageSize.
                For i = 0 To bandNum - 1
                    If stGroupAdr(i).gpNum <> 0 Then
                        For j = 0 To stGroupAdr(i).gpNum - 1
                            If j = 0 Then
                                stGroupAdr(i).tGp(makeGroupListNo(j)).topAdr = stGroupAdr(i).bandAdr + oldTopPageAdr(i).bandSize
                            Else
                                stGroupAdr(i).tGp(makeGroupListNo(j)).topAdr = stGroupAdr(i).tGp(makeGroupListNo(j - 1)).topAdr + stGroupAdr(i).tGp(makeGroupListNo(j - 1)).pageSize
                            End If
                        Next
                    End If
                Next
            Else
                For i = 0 To bandNum - 1
                    If stGroupAdr(i).gpNum <> 0 Then
                        For j = 0 To stGroupAdr(i).gpNum - 1
                            If j = 0 Then
                                stGroupAdr(i).tGp(j).topAdr = stGroupAdr(i).bandAdr + oldTopPageAdr(i).bandSize
                            Else
                                stGroupAdr(i).tGp(j).topAdr = stGroupAdr(i).tGp(j - 1).topAdr + stGroupAdr(i).tGp(j - 1).pageSize
                            End If
                        Next
                    End If
                Next
            End If


            '帯域データをコピー
            eepIdx = 0
            ' Copies the block's 8 header pages from its source page to its target page. The band
            ' addresses in page +0 are then replaced with the shifted ones.
            blockTopPage = NewAdrTable(cjIdx)

            '連続したアドレスへコピーする
            '１ページが満たされたなら、次のeepIdxへ
            For i = 0 To 255
                tAryEepRom(eIndex).tEepRom(blockTopPage + eepIdx).data(i Mod &H20) = eep_data(AdrTable(cjIdx) + eepIdx).data(i Mod &H20)
                If i <> 0 AndAlso i Mod &H20 = &H1F Then
                    eepIdx += 1 'EEPページを超えてたら、次のページ
                End If
            Next

            '帯域数分すすめた位置へ帯域毎先頭アドレスをコピー
            '帯域見出しからの先頭オフセットのコピー
            For i = 0 To bandNum - 1
                ' Stored little-endian: a bandAdr of &H1234 puts &H34 at 1+2i and &H12 at 2+2i.
                tAryEepRom(eIndex).tEepRom(blockTopPage + 0).data(1 + (i * 2)) = CByte(stGroupAdr(i).bandAdr Mod &H100)
                tAryEepRom(eIndex).tEepRom(blockTopPage + 0).data(2 + (i * 2)) = CByte(stGroupAdr(i).bandAdr \ &H100)
            Next

            '仕向地対応
            If isCustomizedForNBandBlock(cj) = True Then

                For i = 0 To 7
                    If tAryEepRom(eIndex).tEepRom(blockTopPage + 1).data(2 + i) = CByte(32) Then
                        tAryEepRom(eIndex).tEepRom(blockTopPage + 1).data(2 + i) = CByte(67)
                        Exit For
                    End If
                Next

                ' Bytes &H12 and &H13 of page +3 get 12 and 24; the non-customized path writes the
                ' same values.
                tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&H12) = CByte(12)
                tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&H13) = CByte(24)

                ' Bytes 0 to 7 take the first 8 characters of customName, padded with spaces when
                ' it is shorter. A longer name is cut to 8 characters, and byte 8 is always 0.
                For i = 0 To 8 '仕向地名出力
                    If i = 8 Then
                        tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(i) = CByte(0)
                    ElseIf tMyInfo.tDest(cj).tUpdate.customName.Length > i Then
                        tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(i) = Asc(Mid(tMyInfo.tDest(cj).tUpdate.customName, 1 + i, 1))
                    Else
                        tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(i) = CByte(Asc(" "))
                    End If
                Next
                tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(9) = tMyInfo.tDest(cj).tUpdate.customType ' 仕向地設定
                '使用チャネルの組み立て
                For i = 0 To UBound(gpEnableBits)
                    ' gpEnableBits is cleared for every customized block because it is reused
                    ' across destinations.
                    gpEnableBits(i) = CByte(0)
                Next

                If makeBandMode = E_MAKE_BAND.JB Then
                    For i = 0 To CUSTOM_GP_NUM - 1
                        If (tMyInfo.tDest(cj).tUpdate.tCS_GPCH(i).bandCode = CH_PLAN_JB) Then
                            ' Groups 0-7 set bits in gpEnableBits(0) and groups 8-11 in gpEnableBits(1). The
                            ' buffer is written in reverse, so gpEnableBits(0) ends up at &HD.
                            gpEnableBits(i \ 8) += tMyInfo.tDest(cj).tUpdate.tCS_GPCH(i).gpEnabled * Bit8Value(i Mod 8)
                        End If
                    Next
                    tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&HA) = gpEnableBits(3)
                    tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&HB) = gpEnableBits(2)
                    tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&HC) = gpEnableBits(1)
                    tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&HD) = gpEnableBits(0)
                Else
                    For i = 0 To CUSTOM_GP_NUM - 1
                        ' Here every group counts and bits are scaled by Bit16Value, whereas JB
                        ' mode counts only CH_PLAN_JB groups and uses Bit8Value.
                        gpEnableBits(i \ 8) += tMyInfo.tDest(cj).tUpdate.tCS_GPCH(i).gpEnabled * Bit16Value(i Mod 8)
                    Next

                    tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&HA) = gpEnableBits(3)
                    tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&HB) = gpEnableBits(2)
                    tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&HC) = gpEnableBits(1)
                    tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&HD) = gpEnableBits(0)
                End If

                ' Finds the band i and slot x holding custom group j. The writes below rely on i
                ' and x keeping their values after Exit For. Page +5 byte j gets the band code (CH_PLAN_JB
                ' in JB mode). Page +6 gets the little-endian group address. An unused group gets
                ' 0 and &HFFFF.
                For j = 0 To CUSTOM_GP_NUM - 1
                    useFlag = False
                    For i = 0 To bandNum - 1
                        If stGroupAdr(i).gpNum <> 0 Then
                            For x = 0 To UBound(stGroupAdr(i).tGp)

                                If stGroupAdr(i).tGp(x).cgIndex = j Then
                                    useFlag = True
                                    Exit For
                                End If
                            Next
                            If useFlag = True Then
                                Exit For
                            End If
                        End If
                    Next
                    If makeBandMode = E_MAKE_BAND.JB Then
                        If useFlag = True Then
                            tAryEepRom(eIndex).tEepRom(blockTopPage + 5).data(j) = CH_PLAN_JB
                            If j < 16 Then
                                tAryEepRom(eIndex).tEepRom(blockTopPage + 6).data((2 * j) + 0) = stGroupAdr(i).tGp(x).topAdr Mod &H100
                                tAryEepRom(eIndex).tEepRom(blockTopPage + 6).data((2 * j) + 1) = stGroupAdr(i).tGp(x).topAdr \ &H100
                            Else
                                ' Groups from 16 onward use page +7; for example, group 17 goes to
                                ' bytes 2 and 3 there.
                                tAryEepRom(eIndex).tEepRom(blockTopPage + 7).data((2 * (j - 16)) + 0) = stGroupAdr(i).tGp(x).topAdr Mod &H100
                                tAryEepRom(eIndex).tEepRom(blockTopPage + 7).data((2 * (j - 16)) + 1) = stGroupAdr(i).tGp(x).topAdr \ &H100
                            End If
                        Else
                            tAryEepRom(eIndex).tEepRom(blockTopPage + 5).data(j) = 0
                            If j < 16 Then
                                tAryEepRom(eIndex).tEepRom(blockTopPage + 6).data((2 * j) + 0) = &HFF
                                tAryEepRom(eIndex).tEepRom(blockTopPage + 6).data((2 * j) + 1) = &HFF
                            Else
                                tAryEepRom(eIndex).tEepRom(blockTopPage + 7).data((2 * (j - 16)) + 0) = &HFF
                                tAryEepRom(eIndex).tEepRom(blockTopPage + 7).data((2 * (j - 16)) + 1) = &HFF
                            End If
                        End If
                    Else
                        If useFlag = True Then
                            ' The band code written is mapped back from the band index the group
                            ' was placed in.
                            tAryEepRom(eIndex).tEepRom(blockTopPage + 5).data(j) = GetBandCodeFromBandIndex(CByte(cj), CByte(i))
                            If j < 16 Then
                                tAryEepRom(eIndex).tEepRom(blockTopPage + 6).data((2 * j) + 0) = stGroupAdr(i).tGp(x).topAdr Mod &H100
                                tAryEepRom(eIndex).tEepRom(blockTopPage + 6).data((2 * j) + 1) = stGroupAdr(i).tGp(x).topAdr \ &H100
                            Else
                                tAryEepRom(eIndex).tEepRom(blockTopPage + 7).data((2 * (j - 16)) + 0) = stGroupAdr(i).tGp(x).topAdr Mod &H100
                                tAryEepRom(eIndex).tEepRom(blockTopPage + 7).data((2 * (j - 16)) + 1) = stGroupAdr(i).tGp(x).topAdr \ &H100
                            End If
                        Else
                            tAryEepRom(eIndex).tEepRom(blockTopPage + 5).data(j) = 0
                            If j < 16 Then
                                tAryEepRom(eIndex).tEepRom(blockTopPage + 6).data((2 * j) + 0) = &HFF
                                tAryEepRom(eIndex).tEepRom(blockTopPage + 6).data((2 * j) + 1) = &HFF
                            Else
                                tAryEepRom(eIndex).tEepRom(blockTopPage + 7).data((2 * (j - 16)) + 0) = &HFF
                                tAryEepRom(eIndex).tEepRom(blockTopPage + 7).data((2 * (j - 16)) + 1) = &HFF
                            End If
                        End If
                    End If
                Next

                If makeBandMode = E_MAKE_BAND.JB Then
                    ' JB mode uses TV band 4 only. Its use flag sets the Bit16Value(4) bit, its
                    ' guard bands fill slot 4 of page +4, and every other slot is &HFF.
                    tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&HF) = tMyInfo.tDest(cj).tUpdate.tvBandNum
                    tvb = Bit16Value(4) * tMyInfo.tDest(cj).tUpdate.tCS_TVBand(4).useFlag
                    tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&H10) = tvb Mod &H100
                    tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&H11) = tvb \ &H100
                    For i = 0 To 15
                        If i = 4 Then
                            tAryEepRom(eIndex).tEepRom(blockTopPage + 4).data(0 + i) = tMyInfo.tDest(cj).tUpdate.tCS_TVBand(4).guardBand_L
                            tAryEepRom(eIndex).tEepRom(blockTopPage + 4).data(&H10 + i) = tMyInfo.tDest(cj).tUpdate.tCS_TVBand(4).guardBand_H
                        Else
                            tAryEepRom(eIndex).tEepRom(blockTopPage + 4).data(0 + i) = &HFF
                            tAryEepRom(eIndex).tEepRom(blockTopPage + 4).data(&H10 + i) = &HFF
                        End If
                    Next

                Else
                    ' Builds the use mask from up to 16 TV bands. Entries past the end of
                    ' tCS_TVBand add no bit and get &HFF guard bytes. The mask goes low byte to
                    ' &H10, high byte to &H11.
                    tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&HF) = tMyInfo.tDest(cj).tUpdate.tvBandNum
                    tvb = 0
                    For i = 0 To 15
                        If i <= UBound(tMyInfo.tDest(cj).tUpdate.tCS_TVBand) Then
                            tvb += Bit16Value(i) * tMyInfo.tDest(cj).tUpdate.tCS_TVBand(i).useFlag
                        End If
                    Next
                    tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&H10) = tvb Mod &H100
                    tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&H11) = tvb \ &H100

                    For i = 0 To 15
                        If i <= UBound(tMyInfo.tDest(cj).tUpdate.tCS_TVBand) Then
                            tAryEepRom(eIndex).tEepRom(blockTopPage + 4).data(0 + i) = tMyInfo.tDest(cj).tUpdate.tCS_TVBand(i).guardBand_L
                            tAryEepRom(eIndex).tEepRom(blockTopPage + 4).data(&H10 + i) = tMyInfo.tDest(cj).tUpdate.tCS_TVBand(i).guardBand_H
                        Else
                            tAryEepRom(eIndex).tEepRom(blockTopPage + 4).data(0 + i) = &HFF
                            tAryEepRom(eIndex).tEepRom(blockTopPage + 4).data(&H10 + i) = &HFF
                        End If
                    Next
                End If

                '使用Str数設定
                tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&HE) = tMyInfo.tDest(cj).tUpdate.customFlag

                For i = 0 To bandNum - 1
                    ' Finds the band's new top page by address in the output image; this works
                    ' because page start addresses were copied at the start. The whole old band,
                    ' header plus existing groups (old bandSize bytes), is then copied there page
                    ' by page, with source and target stepping together after each byte &H1F.
                    topPage = GetEepRomTopPage(stGroupAdr(i).bandAdr, tAryEepRom(eIndex).tEepRom)
                    If topPage = E_TF_FLAG._INVALID Then
                        GoTo ErrorHandler
                    Else

                        eepAdr = topPage
                        jAll = topPage
                        topPage = GetEepRomTopPage(oldTopPageAdr(i).bandAdr, eep_data)
                        If topPage = E_TF_FLAG._INVALID Then
                            GoTo ErrorHandler
                        Else
                            cIndex = topPage
                            dvIdx = topPage
                            For x = 0 To oldTopPageAdr(i).bandSize - 1
                                tAryEepRom(eIndex).tEepRom(jAll).data(x Mod &H20) = eep_data(dvIdx).data(x Mod &H20)
                                If x <> 0 AndAlso x Mod &H20 = &H1F Then
                                    jAll += 1 'EEPページを超えてたら、次のページ
                                    dvIdx += 1
                                End If
                            Next

                            'ptable入れなおし
                            tAryEepRom(eIndex).tEepRom(eepAdr).data(&HD) = oldTopPageAdr(i).gpNum + stGroupAdr(i).gpNum

                            ' The edits here must follow the band copy, which would otherwise
                            ' overwrite them. Byte &HD now counts old plus new groups, and each
                            ' new group's page offset is appended at &HE + old count + j.
                            If makeBandMode = E_MAKE_BAND.JB Then

                                For j = 0 To stGroupAdr(i).gpNum - 1
                                    If j = 0 Then
                                        ' The first new offset is the last old group's offset plus
                                        ' its page count, since \ binds before +; for example,
                                        ' offset 6 with size &H40 gives 8. A band that receives
                                        ' new groups must already hold one, or UBound of -1 raises
                                        ' and False is returned.
                                        stGroupAdr(i).tGp(makeGroupListNo(j)).pageOffset = oldTopPageAdr(i).tGp(UBound(oldTopPageAdr(i).tGp)).pageOffset + oldTopPageAdr(i).tGp(UBound(oldTopPageAdr(i).tGp)).pageSize \ &H20
                                        pageOffsetNum = CByte((&HE + oldTopPageAdr(i).gpNum) \ &H20)

                                        tAryEepRom(eIndex).tEepRom(eepAdr + pageOffsetNum).data((&HE + oldTopPageAdr(i).gpNum) Mod &H20) = stGroupAdr(i).tGp(makeGroupListNo(j)).pageOffset
                                    Else
                                        stGroupAdr(i).tGp(makeGroupListNo(j)).pageOffset = stGroupAdr(i).tGp(makeGroupListNo(j - 1)).pageOffset + (stGroupAdr(i).tGp(makeGroupListNo(j - 1)).pageSize \ &H20)
                                        pageOffsetNum = CByte((&HE + oldTopPageAdr(i).gpNum + j) \ &H20)

                                        tAryEepRom(eIndex).tEepRom(eepAdr + pageOffsetNum).data((&HE + oldTopPageAdr(i).gpNum + j) Mod &H20) = stGroupAdr(i).tGp(makeGroupListNo(j)).pageOffset
                                    End If
                                Next

                            Else

                                For j = 0 To stGroupAdr(i).gpNum - 1
                                    If j = 0 Then
                                        stGroupAdr(i).tGp(j).pageOffset = oldTopPageAdr(i).tGp(UBound(oldTopPageAdr(i).tGp)).pageOffset + oldTopPageAdr(i).tGp(UBound(oldTopPageAdr(i).tGp)).pageSize \ &H20
                                        pageOffsetNum = CByte((&HE + oldTopPageAdr(i).gpNum) \ &H20)

                                        tAryEepRom(eIndex).tEepRom(eepAdr + pageOffsetNum).data((&HE + oldTopPageAdr(i).gpNum) Mod &H20) = stGroupAdr(i).tGp(j).pageOffset
                                    Else
                                        stGroupAdr(i).tGp(j).pageOffset = stGroupAdr(i).tGp(j - 1).pageOffset + (stGroupAdr(i).tGp(j - 1).pageSize \ &H20)
                                        pageOffsetNum = CByte((&HE + oldTopPageAdr(i).gpNum + j) \ &H20)

                                        tAryEepRom(eIndex).tEepRom(eepAdr + pageOffsetNum).data((&HE + oldTopPageAdr(i).gpNum + j) Mod &H20) = stGroupAdr(i).tGp(j).pageOffset
                                    End If
                                Next

                            End If


                        End If

                    End If
                Next

                ' 各グループのサイズ・ch数をリセットする
                For j = 0 To CUSTOM_GP_NUM - 1
                    ' Fills in each enabled custom group that got a slot, passing its band's
                    ' topFreq. Groups that took no space or are not enabled are skipped.
                    useFlag = False
                    For i = 0 To bandNum - 1
                        If stGroupAdr(i).gpNum <> 0 Then
                            For x = 0 To UBound(stGroupAdr(i).tGp)
                                If (stGroupAdr(i).tGp(x).cgIndex = j) Then
                                    useFlag = True
                                    Exit For
                                End If
                            Next
                            If useFlag = True Then
                                Exit For
                            End If
                        End If
                    Next
                    If useFlag = True Then
                        If tMyInfo.tDest(cj).tUpdate.tCS_GPCH(j).gpEnabled = E_TF_FLAG._TRUE Then
                            setCustomGroupData(cj, eIndex, j, stGroupAdr(i).tGp(x), oldTopPageAdr(i).topFreq)
                        End If
                    End If
                Next

            Else
                '今回想定している帯域ブロックのコピー
                stBandSize = getBandBlockSizeFor3BandBlock(cjIdx, eep_data)
                ' A non-customized block keeps its source content: stBandSize bytes after the 8
                ' header pages are copied page by page from the source block to the target block.
                ' For example, byte &H45 goes from source page +10, byte 5 to target page +10,
                ' byte 5.
                For j = 0 To stBandSize - 1
                    x = j \ &H20 'EEPデータ上のページindex　何ページめか
                    srcIdx = AdrTable(cjIdx) + x + &H8
                    idx = NewAdrTable(cjIdx) + x + &H8
                    tAryEepRom(eIndex).tEepRom(idx).data(j Mod &H20) = eep_data(srcIdx).data(j Mod &H20)
                Next

                '帯域見出しを作り直し
                tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&H12) = CByte(12)
                tAryEepRom(eIndex).tEepRom(blockTopPage + 3).data(&H13) = CByte(24)
            End If

            If cjIdx <> UBound(simukeIndex) Then
                ' The next block's target page is found from the image just written, so blocks
                ' must be built in order.
                NewAdrTable(cjIdx + 1) = GetNextBandBlockTopPage(NewAdrTable(cjIdx), tAryEepRom(eIndex).tEepRom)
            End If

        Next


        '各帯域ブロックの開始ページ位置を探し、EEP位置をアドレス位置をコピー　インデックステーブル使用（ここで注意話）
        For i = 0 To UBound(simukeIndex)
            ' Page 0 now gets each block's new start address, taken from the PageStartAddress of
            ' its target page and stored little-endian at bytes 1+2i and 2+2i.
            tAryEepRom(eIndex).tEepRom(0).data(1 + (2 * i) + 0) = tAryEepRom(eIndex).tEepRom(NewAdrTable(i)).PageStartAddress Mod &H100
            tAryEepRom(eIndex).tEepRom(0).data(1 + (2 * i) + 1) = tAryEepRom(eIndex).tEepRom(NewAdrTable(i)).PageStartAddress \ &H100
        Next
        ' Reached only when every block was built without error.
        make_EEPROM_Data_New_72MHz_NBandBlock = True
        Exit Function

ErrorHandler:
        make_EEPROM_Data_New_72MHz_NBandBlock = False

    End Function

End Module
