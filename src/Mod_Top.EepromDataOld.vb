' Builds the EEPROM image for one channel-plan kind in the shared tAryEepRom(eIndex) from a
' resource-file template and the custom group settings in tMyInfo. First it reads the template
' into rom_data, which is a list of 32-byte pages, and parses page 0's band table to measure each
' existing band and its groups. It then places every enabled custom group at the end of a band,
' using one of three layouts chosen from the location and plan kind. Each later band is shifted by
' the space added to the bands before it. Next it writes the header pages, copies every original
' band to its shifted address, and extends each band's group-offset list. It ends by calling
' setCustomGroupData to write the contents of each enabled custom group.
Partial Module Mod_Top

    ''' <summary>
    ''' Returns True when the image was built, and also when the plan kind's type is 0 or it has no
    ''' destination index, because then no build is attempted. Returns False when a band or page
    ''' address cannot be resolved or when any runtime error occurs. On False, tAryEepRom(eIndex)
    ''' can be left partly written.
    ''' </summary>
    Private Function make_EEPROM_Data_Old(ByVal eIndex As E_CH_PLAN_KIND_INDEX) As Boolean
        ' Any runtime error jumps to L1 and makes the function return False. This covers an array
        ' index out of range and an overflowing CType to Byte.
        On Error GoTo L1

        Dim eType As Integer
        Dim simukeIndex As E_SIMUKE_INDEX
        Dim locationKind As Integer

        ' Template pages as read from the resource text. This array is only read after conversion,
        ' so it stays the unmodified source while the target image is rearranged.
        Dim rom_data() As T_EEPROM_DATA = Nothing
        Dim rom_data_str As String = ""
        Dim i, j, k, l, romPage As Integer

        Dim CHPLAN_bandNum As Byte
        ' Layout of each band as found in the template: address, first frequency, group count,
        ' per-group page offsets and sizes, and total byte size.
        Dim CHPLAN_bandInfo() As T_CHPLAN_BAND_INFO
        ' Space that custom groups add to each band. bandSize here starts at 0 and counts only the
        ' added groups, while bandAdr receives the band's new shifted address.
        Dim CUSTOM_bandInfo() As T_CHPLAN_BAND_INFO
        ' Used only by the J34B layout: for each band, a list of the tGp slot indexes that hold
        ' custom groups. The list keeps a trailing spare entry while it is being built.
        Dim tMakeBand() As T_MAKE_BAND
        Dim resFound As Boolean = False
        ' Used only by the JB layout: the list of tGp slot indexes in band 0 that hold JB groups,
        ' in custom-group order.
        Dim tAdr() As Byte
        Dim makeBand As E_MAKE_BAND
        Dim bandIndex As Integer
        ' Index of the spare slot at the end of a band's tGp array, which is the slot the group
        ' being placed is written into.
        Dim tOffset As Byte
        Dim gpEnableChNum As Byte
        Dim pageAdr As UInt16
        Dim tTop As Integer
        Dim useFlagData As UInt16
        ' Later reused as the index of the page where a band starts in the target image. It is not
        ' a group offset.
        Dim pageOffset As Integer
        Dim romTopPage As Integer

        '①Eepromから読み込み～展開したchPlanデータから各バンドの情報を取得
        locationKind = IniFileData.location
        ' Four bytes give 32 group-enable bits; group j goes into byte j \ 8.
        Dim allData(3) As Byte
        ' A type of 0 skips all work and the function returns True with tAryEepRom(eIndex)
        ' untouched.
        eType = getEepTypeFromCHPlanKindIndex(eIndex)

        If eType = 0 Then
            'INIファイルでDWX_S02D（G8/J）しか選択できない。
            '今現在は何もしない。
        Else

            'ロケーションから作成するチャンネルプラン種類を決定する。
            '東西のカスタム設定項目だけ設定する。北南のカスタムはない
            If locationKind = E_LOCATION.JAPAN Then
                'JB
                If (eIndex = E_CH_PLAN_KIND_INDEX.JB_V1) Or (eIndex = E_CH_PLAN_KIND_INDEX.JB_V2) Then
                    ' Only the JAPAN location can select the JB or J34B layouts. Every other
                    ' location, and every other Japanese plan kind, uses the OTHERS layout.
                    makeBand = E_MAKE_BAND.JB
                ElseIf eIndex = E_CH_PLAN_KIND_INDEX.J34B_V1 Then
                    makeBand = E_MAKE_BAND.J34B
                Else
                    makeBand = E_MAKE_BAND.OTHERS
                End If
            Else
                makeBand = E_MAKE_BAND.OTHERS
            End If

            'Resource**.txtの読み込み（ほぼINIファイル）
            Read_Resource(CType(eType, Byte), rom_data_str)
            'EEPROMとして展開
            Conv_Str2EEPROM_Data(getEepType(CType(eType, Byte)), rom_data, rom_data_str)

            ' The target gets exactly as many pages as the template. Its page addresses are copied
            ' from rom_data later, so a shifted band can only land on a page address that the
            ' template already has.
            ReDim tAryEepRom(eIndex).tEepRom(UBound(rom_data))

            '初期化
            For j = 0 To UBound(tAryEepRom(eIndex).tEepRom)
                ' Every page is reset before copying. Bytes that no later step writes keep the
                ' initialized value.
                tAryEepRom(eIndex).tEepRom(j).Initialize()
            Next

            ' When no destination index exists, the image stays allocated and initialized but
            ' empty, and True is still returned.
            simukeIndex = getSimukeIndexFromCHPlanKindIndex(eIndex)

            If simukeIndex <> E_SIMUKE_INDEX.NONE Then
                'EEPROMにセットされたbandのデータを逐一取得
                CHPLAN_bandNum = CType(rom_data(0).data(0), Byte)

                '一旦btndInfo領域に現在のバンド情報をコピー
                ReDim CHPLAN_bandInfo(CHPLAN_bandNum - 1)

                For j = 0 To CHPLAN_bandNum - 1
                    ' Page 0 holds the band count at byte 0 and then one little-endian address per
                    ' band from byte 1. For example, bytes &H40 and &H01 give 1 * 256 + 64 = 320.
                    CHPLAN_bandInfo(j).bandAdr = CType((rom_data(0).data(2 + j * 2) * 256 + rom_data(0).data(1 + j * 2)), UInt16)
                Next

                'Bandの先頭アドレスサーチ
                For j = 0 To CHPLAN_bandNum - 1
                    ' Converts the band's address into the index of its first page in rom_data.
                    tTop = GetEepRomTopPage(CHPLAN_bandInfo(j).bandAdr, rom_data)
                    ' E_TF_FLAG._INVALID means no page starts at that address.
                    If tTop = E_TF_FLAG._INVALID Then
                        '異常データ検出
                        GoTo L1
                    End If
                    'Bandのchプラン情報を取得する
                    CHPLAN_bandInfo(j).topFreq = CType(((rom_data(tTop).data(12) * 256) + rom_data(tTop).data(11)), UInt16)
                    ' Byte 13 of the band's first page is its group count, and the page offsets of
                    ' the groups follow from byte 14.
                    CHPLAN_bandInfo(j).gpNum = CType(rom_data(tTop).data(13), Byte)
                    ReDim CHPLAN_bandInfo(j).tGp(CHPLAN_bandInfo(j).gpNum - 1)
                    'GP数分GPのページアップセットを取得
                    For l = 0 To UBound(CHPLAN_bandInfo(j).tGp)
                        'GP数が多いとEepRomが２ページに跨る可能性がある
                        If (14 + l) < 32 Then
                            ' Offsets past byte 31 continue on the next page. Group 20, for
                            ' example, sits at 14 + 20 = 34, which is byte 2 of page tTop + 1.
                            CHPLAN_bandInfo(j).tGp(l).pageOffset = CType(rom_data(tTop).data(14 + l), Byte)
                        Else
                            CHPLAN_bandInfo(j).tGp(l).pageOffset = CType(rom_data(tTop + 1).data(14 + l - 32), Byte)
                        End If
                    Next

                    '元々のBand内容を調べる。全て取得する
                    'Bandサイズを算出
                    CHPLAN_bandInfo(j).bandSize = 64
                    ' For each group, the page that starts at bandAdr + 32 * pageOffset is
                    ' located; for example, band 320 with offset 2 gives 384. If no page matches,
                    ' romPage ends one past the last page, the next line's index fails, and
                    ' control goes to L1.
                    For l = 0 To UBound(CHPLAN_bandInfo(j).tGp)
                        For romPage = 0 To UBound(rom_data)
                            pageAdr = CHPLAN_bandInfo(j).bandAdr + CType(32 * CHPLAN_bandInfo(j).tGp(l).pageOffset, UInt16)
                            If pageAdr = rom_data(romPage).PageStartAddress Then
                                Exit For
                            End If
                        Next
                        ' The group's length comes from the first byte of its page as (b - 240 +
                        ' 1) pages of 32 bytes, so b = 241 adds 64 bytes to the band.
                        CHPLAN_bandInfo(j).bandSize += (rom_data(romPage).data(0) - 240 + 1) * 32
                        ' pageSize is a Byte, so b = 247 or more gives 256 or more, overflows, and
                        ' sends control to L1.
                        CHPLAN_bandInfo(j).tGp(l).pageSize = CType((rom_data(romPage).data(0) - 240 + 1) * 32, Byte)
                    Next
                Next


                'カスタム設定されたバンドのデータ作成（作成可能ならのみ）
                ReDim CUSTOM_bandInfo(CHPLAN_bandNum - 1)

                ' Each custom band starts with one spare initialized slot. A group is always
                ' written into the current spare slot, and the array then grows so that a new
                ' spare follows.
                For j = 0 To CHPLAN_bandNum - 1
                    ' ReDim Preserve on an array that is still Nothing simply creates it with one
                    ' element.
                    ReDim Preserve CUSTOM_bandInfo(j).tGp(0)
                    CUSTOM_bandInfo(j).tGp(0).Initialize()
                Next

                ReDim tMakeBand(CHPLAN_bandNum - 1)
                For j = 0 To UBound(tMakeBand)
                    ' Each gpIndex list also starts with one spare entry, which is filled and then
                    ' replaced by a new spare as groups are added.
                    ReDim tMakeBand(j).gpIndex(0)
                Next

                ' tAdr starts with a single spare entry in the same way.
                ReDim tAdr(0)

                'まずは現在のEEPROM内のBand情報のデータをcustemBand配置用配列にコピー
                '例えばもしJ34Bバンドが存在しない場合でもJ34Bを縦に並べてΦなデータとして位置を記憶させておく
                '（一旦全てのカスタムバンドを作成して考える）
                '(J含め全データを横に並べる)

                If makeBand = E_MAKE_BAND.JB Then
                    ' JB places every group with band code CH_PLAN_JB into band 0. Groups with other codes
                    ' are ignored.
                    For j = 0 To CUSTOM_GP_NUM - 1
                        'カスタム設定されたGPを全て取得する
                        '最初にJBを配置する
                        bandIndex = 0
                        ' In the JB layout every group goes to band 0, so tOffset is always band
                        ' 0's current spare slot.
                        tOffset = CType(UBound(CUSTOM_bandInfo(bandIndex).tGp), Byte)
                        If tMyInfo.tDest(simukeIndex).tUpdate.tCS_GPCH(j).bandCode = CH_PLAN_JB Then
                            ' A group with no enabled channels gets no slot, no space and no
                            ' address.
                            gpEnableChNum = CType(getCustomGpEnabledChNum(simukeIndex, j), Byte)
                            If gpEnableChNum <> 0 Then
                                '領域の拡張。
                                ReDim Preserve CUSTOM_bandInfo(bandIndex).tGp(UBound(CUSTOM_bandInfo(bandIndex).tGp) + 1)
                                CUSTOM_bandInfo(bandIndex).tGp(UBound(CUSTOM_bandInfo(bandIndex).tGp)).Initialize()
                                ' Space is 12 bytes plus 2 per enabled channel, rounded up to
                                ' whole pages by \ 32 + 1. For example, 10 channels give 32 \ 32 +
                                ' 1 = 2 pages (64 bytes), and 5 channels give 22 \ 32 + 1 = 1
                                ' page. An exact multiple of 32 still gains a page.
                                CUSTOM_bandInfo(bandIndex).bandSize += ((12 + (2 * gpEnableChNum)) \ 32 + 1) * 32
                                CUSTOM_bandInfo(bandIndex).gpNum += 1
                                'GP設定されたGPData部分の作成は縦にデータを並べていくため先送りさせる。（pageSizeを後でセットする）
                                CUSTOM_bandInfo(bandIndex).tGp(tOffset).pageSize = CType(((12 + (2 * gpEnableChNum)) \ 32 + 1) * 32, Byte)
                                'CustomGPのindexを記憶
                                CUSTOM_bandInfo(bandIndex).tGp(tOffset).cgIndex = CType(j, Byte)
                                'GPのある場所を記憶する
                                tAdr(UBound(tAdr)) = tOffset
                                ' tAdr grows so that its new last entry becomes the spare for the
                                ' next JB group.
                                ReDim Preserve tAdr(UBound(tAdr) + 1)
                            End If
                        End If
                    Next
                    ' Drops the trailing spare. If no JB group was placed, tAdr becomes empty.
                    ReDim Preserve tAdr(UBound(tAdr) - 1)
                    For j = 0 To CHPLAN_bandNum - 1
                        '上の作業で追加した領域を下位のバンドの上のほうに詰めていく
                        '詰められるだけ詰める
                        ReDim Preserve CUSTOM_bandInfo(j).tGp(UBound(CUSTOM_bandInfo(j).tGp) - 1)
                    Next
                ElseIf makeBand = E_MAKE_BAND.J34B Then
                    ' The J34B layout only considers the first customGpNumForJ34B custom groups.
                    For j = 0 To tMyInfo.customGpNumForJ34B - 1
                        'カスタム設定されたGPを全て取得する
                        'J34Bを置きたいbandのtGPとGPのIndexをJ額に詰めて記憶
                        bandIndex = GetBandIndexFromBandCode(tMyInfo.tDest(simukeIndex).tUpdate.tCS_GPCH(j).bandCode, CType(simukeIndex, Byte))

                        ' Only groups mapped to band index 2, 3 or 4 are placed. They go into
                        ' custom bands 0, 1 and 2, so index 3 lands in band 1, and a template with
                        ' fewer than three bands sends control to L1.
                        If bandIndex = 2 Or bandIndex = 3 Or bandIndex = 4 Then
                            bandIndex -= 2
                            tOffset = CType(UBound(CUSTOM_bandInfo(bandIndex).tGp), Byte)
                            gpEnableChNum = CType(getCustomGpEnabledChNum(simukeIndex, j), Byte)
                            If gpEnableChNum <> 0 Then
                                '領域の拡張
                                ReDim Preserve CUSTOM_bandInfo(bandIndex).tGp(UBound(CUSTOM_bandInfo(bandIndex).tGp) + 1)
                                CUSTOM_bandInfo(bandIndex).tGp(UBound(CUSTOM_bandInfo(bandIndex).tGp)).Initialize()
                                '高速化狙いの領域確保
                                CUSTOM_bandInfo(bandIndex).bandSize += ((12 + (2 * gpEnableChNum)) \ 32 + 1) * 32
                                CUSTOM_bandInfo(bandIndex).gpNum += 1
                                'GP設定されたGPData部分の作成は縦にデータを並べていくため先送り
                                CUSTOM_bandInfo(bandIndex).tGp(tOffset).pageSize = CType(((12 + (2 * gpEnableChNum)) \ 32 + 1) * 32, Byte)
                                'CustomGPのindexを記憶
                                CUSTOM_bandInfo(bandIndex).tGp(tOffset).cgIndex = CType(j, Byte)
                                'GPのある場所を記憶する
                                tMakeBand(bandIndex).gpIndex(UBound(tMakeBand(bandIndex).gpIndex)) = CType(tOffset, Integer)
                                ' Records the slot in the band's gpIndex list and appends a new
                                ' spare entry.
                                ReDim Preserve tMakeBand(bandIndex).gpIndex(UBound(tMakeBand(bandIndex).gpIndex) + 1)
                            End If
                        End If
                    Next
                    For j = 0 To CHPLAN_bandNum - 1
                        '上の作業で追加した領域を下位のバンドの上のほうに詰めていく
                        '詰められるだけ詰める
                        ReDim Preserve tMakeBand(j).gpIndex(UBound(tMakeBand(j).gpIndex) - 1)
                        ReDim Preserve CUSTOM_bandInfo(j).tGp(UBound(CUSTOM_bandInfo(j).tGp) - 1)
                    Next
                Else
                    '他の地域の場合Bandの上からgpインデックスが詰められる。
                    For j = 0 To CUSTOM_GP_NUM - 1
                        'カスタム設定されたGPを全て取得する
                        '組み合わせからバンドを作成する
                        bandIndex = GetBandIndexFromBandCode(tMyInfo.tDest(simukeIndex).tUpdate.tCS_GPCH(j).bandCode, CType(simukeIndex, Byte))

                        ' The band index is used without checking. An index at or beyond
                        ' CHPLAN_bandNum raises an index error, and the function returns False.
                        tOffset = CType(UBound(CUSTOM_bandInfo(bandIndex).tGp), Byte)
                        gpEnableChNum = CType(getCustomGpEnabledChNum(simukeIndex, j), Byte)
                        ' Groups are placed in custom-group order, so in this layout slot k of a
                        ' band is that band's k-th added group.
                        If gpEnableChNum <> 0 Then
                            '領域の拡張
                            ReDim Preserve CUSTOM_bandInfo(bandIndex).tGp(UBound(CUSTOM_bandInfo(bandIndex).tGp) + 1)
                            CUSTOM_bandInfo(bandIndex).tGp(UBound(CUSTOM_bandInfo(bandIndex).tGp)).Initialize()
                            '高速化狙いの領域確保
                            CUSTOM_bandInfo(bandIndex).bandSize += ((12 + (2 * gpEnableChNum)) \ 32 + 1) * 32
                            CUSTOM_bandInfo(bandIndex).gpNum += 1
                            'GP設定されたGPData部分の作成は縦にデータを並べていくため先送り
                            CUSTOM_bandInfo(bandIndex).tGp(tOffset).pageSize = CType(((12 + (2 * gpEnableChNum)) \ 32 + 1) * 32, Byte)
                            'CustomGPのindexを記憶
                            CUSTOM_bandInfo(bandIndex).tGp(tOffset).cgIndex = CType(j, Byte)
                        End If
                    Next

                    For j = 0 To CHPLAN_bandNum - 1
                        ' Removes the spare slot, leaving gpNum slots per band.
                        ReDim Preserve CUSTOM_bandInfo(j).tGp(UBound(CUSTOM_bandInfo(j).tGp) - 1)
                    Next

                End If

                'bandの先頭アドレスの決定
                For j = 0 To CHPLAN_bandNum - 1
                    If j = 0 Then
                        ' Band 0 keeps its template address because nothing is inserted in front
                        ' of it.
                        CUSTOM_bandInfo(j).bandAdr = CHPLAN_bandInfo(j).bandAdr
                    Else
                        '先頭アドレスはEEPROMの値のまま
                        CUSTOM_bandInfo(j).bandAdr = CHPLAN_bandInfo(j).bandAdr
                        'その後ろのバンドのptrは前にあるバンドのサイズを足したアドレスにする
                        For k = 0 To j - 1
                            ' A later band moves by the custom space of every band before it. For
                            ' example, a band at 400 with 64 bytes added to band 0 and 96 to band
                            ' 1 moves to 560.
                            CUSTOM_bandInfo(j).bandAdr += CUSTOM_bandInfo(k).bandSize
                        Next
                    End If
                Next

                'カスタム設定されたGPをプレフィクスリストに追加
                '1.JB形式
                '２.元々のバンドに詰めて書いていく形式
                If makeBand = E_MAKE_BAND.JB Then
                    'それぞれのバンドの先頭アドレスからGP設定されている場合はbandサイズを加算したアドレスにそれぞれのGPを置く
                    For j = 0 To CHPLAN_bandNum - 1
                        ' Bands without custom groups are skipped. Only band 0 can have groups
                        ' here, and tAdr lists its slots.
                        If CUSTOM_bandInfo(j).gpNum <> 0 Then

                            For k = 0 To CUSTOM_bandInfo(j).gpNum - 1
                                If k = 0 Then
                                    ' The first custom group is placed right after the band's
                                    ' original content. For example, a band now at 320 with an
                                    ' original size of 128 puts it at 448.
                                    CUSTOM_bandInfo(j).tGp(tAdr(k)).topAdr = CUSTOM_bandInfo(j).bandAdr + CHPLAN_bandInfo(j).bandSize
                                Else
                                    ' Each later group follows the previous one by that group's
                                    ' pageSize, so after a 64-byte group at 448 the next starts at
                                    ' 512.
                                    CUSTOM_bandInfo(j).tGp(tAdr(k)).topAdr = CUSTOM_bandInfo(j).tGp(tAdr(k - 1)).topAdr + CUSTOM_bandInfo(j).tGp(tAdr(k - 1)).pageSize
                                End If
                            Next
                        End If
                    Next
                ElseIf makeBand = E_MAKE_BAND.J34B Then
                    For j = 0 To CHPLAN_bandNum - 1
                        If CUSTOM_bandInfo(j).gpNum <> 0 Then
                            For k = 0 To CUSTOM_bandInfo(j).gpNum - 1
                                If k = 0 Then
                                    ' The same chaining as the JB layout, but the slot order comes
                                    ' from this band's gpIndex list.
                                    CUSTOM_bandInfo(j).tGp(tMakeBand(j).gpIndex(k)).topAdr = CUSTOM_bandInfo(j).bandAdr + CHPLAN_bandInfo(j).bandSize
                                Else
                                    CUSTOM_bandInfo(j).tGp(tMakeBand(j).gpIndex(k)).topAdr = CUSTOM_bandInfo(j).tGp(tMakeBand(j).gpIndex(k - 1)).topAdr + CUSTOM_bandInfo(j).tGp(tMakeBand(j).gpIndex(k - 1)).pageSize
                                End If
                            Next
                        End If
                    Next
                Else
                    'それ以外。
                    For j = 0 To CHPLAN_bandNum - 1
                        If CUSTOM_bandInfo(j).gpNum <> 0 Then
                            For k = 0 To CUSTOM_bandInfo(j).gpNum - 1
                                If k = 0 Then
                                    ' In this layout slots are already in placement order, so slot
                                    ' k follows slot k - 1 directly.
                                    CUSTOM_bandInfo(j).tGp(k).topAdr = CUSTOM_bandInfo(j).bandAdr + CHPLAN_bandInfo(j).bandSize
                                Else
                                    CUSTOM_bandInfo(j).tGp(k).topAdr = CUSTOM_bandInfo(j).tGp(k - 1).topAdr + CUSTOM_bandInfo(j).tGp(k - 1).pageSize
                                End If
                            Next
                        End If
                    Next
                End If

                '先にROMファイルの読込みを行なっているので、EepRomDataを始めに作成し、
                'Bandデータを後から書き込む。

                '2.EepRomDataをｔAryEepromへセットする。
                For j = 0 To UBound(rom_data)
                    ' The target takes the template's page addresses, so GetEepRomTopPage can
                    ' later search it the same way as rom_data.
                    tAryEepRom(eIndex).tEepRom(j).PageStartAddress = rom_data(j).PageStartAddress
                Next

                '3.tAryEepromのDataをrom_dataからコピーする。(コンフィグ情報のGPについては追々コピーしてよい)
                i = 0 'FromのCopy用index
                ' Copies the first 256 bytes, pages 0 to 7, one page after another. i moves to the
                ' next page after byte 31, so j = 31 finishes page 0 and j = 32 writes byte 0 of
                ' page 1.
                For j = 0 To 255 'ToのCopy用index
                    tAryEepRom(eIndex).tEepRom(i).data(j Mod 32) = rom_data(i).data(j Mod 32) 'BandInfoデータ
                    If j <> 0 AndAlso j Mod 32 = 32 - 1 Then
                        i += 1
                    End If
                Next

                'bandAdrをtArEepromとROM配列にセットする
                For j = 0 To CHPLAN_bandNum - 1
                    ' Rewrites page 0's band table with the shifted addresses, low byte first. For
                    ' example, 560 is stored as 48 followed by 2.
                    tAryEepRom(eIndex).tEepRom(0).data(1 + (j * 2)) = CUSTOM_bandInfo(j).bandAdr Mod 256
                    tAryEepRom(eIndex).tEepRom(0).data(2 + (j * 2)) = CUSTOM_bandInfo(j).bandAdr \ 256
                Next

                'Band文字列が32(Space)の時はCを入れといてください
                For j = 0 To 7
                    ' Only the first space among page 1 bytes 2 to 9 is replaced by &H43, the
                    ' letter C. Any later spaces stay as they are.
                    If (&H20 = tAryEepRom(eIndex).tEepRom(1).data(2 + j)) Then
                        tAryEepRom(eIndex).tEepRom(1).data(2 + j) = &H43
                        Exit For
                    End If
                Next

                'カスタム名と機種情報
                For j = 0 To 8
                    ' Page 3 bytes 0 to 7 hold the custom name: it is cut to 8 characters, padded
                    ' with spaces (32), and byte 8 is set to 0.
                    If j = 8 Then
                        tAryEepRom(eIndex).tEepRom(3).data(j) = 0
                    Else
                        If tMyInfo.tDest(simukeIndex).tUpdate.customName.Length > j Then
                            ' Mid is 1-based, so character j of the name comes from position 1 +
                            ' j.
                            tAryEepRom(eIndex).tEepRom(3).data(j) = Asc(Mid(tMyInfo.tDest(simukeIndex).tUpdate.customName, 1 + j, 1))
                        Else
                            tAryEepRom(eIndex).tEepRom(3).data(j) = 32
                        End If
                    End If
                Next
                ' The custom type goes into page 3 byte 9.
                tAryEepRom(eIndex).tEepRom(3).data(9) = tMyInfo.tDest(simukeIndex).tUpdate.customType

                '下位互換目的でバンドの順番のとおり日本EepRomのバンド4まではバンドごとのカスタムの有効、無効がセットされる
                '4.ポーランド～日本東西南北までのカスタムON/OFF情報をtAryEepromにセットする。
                '日本東西の場合のみEepRomからカスタムバンド情報既存のカスタムON/OFF情報の取得し，tMyInfoを変更する必要はない

                'bandフラグ情報のセット
                For j = 0 To UBound(allData)
                    ' The enable bytes are cleared before bits are added, because the loops below
                    ' use += on them.
                    allData(j) = 0
                Next
                ' In the JB layout only groups with band code CH_PLAN_JB contribute enable bits.
                If makeBand = E_MAKE_BAND.JB Then
                    For j = 0 To CUSTOM_GP_NUM - 1
                        If tMyInfo.tDest(simukeIndex).tUpdate.tCS_GPCH(j).bandCode = CH_PLAN_JB Then
                            ' Adds gpEnabled times Bit8Value(j Mod 8) into byte j \ 8. Group 10,
                            ' for example, goes into allData(1).
                            allData(j \ 8) += tMyInfo.tDest(simukeIndex).tUpdate.tCS_GPCH(j).gpEnabled * Bit8Value(j Mod 8)
                        End If
                    Next

                    ' The bytes are stored in reverse order: groups 24 to 31 go to byte 10 and
                    ' groups 0 to 7 go to byte 13.
                    tAryEepRom(eIndex).tEepRom(3).data(10) = allData(3)
                    tAryEepRom(eIndex).tEepRom(3).data(11) = allData(2)
                    tAryEepRom(eIndex).tEepRom(3).data(12) = allData(1)
                    tAryEepRom(eIndex).tEepRom(3).data(13) = allData(0)
                ElseIf makeBand = E_MAKE_BAND.J34B Then
                    ' In the J34B layout only the first customGpNumForJ34B groups are counted.
                    For j = 0 To tMyInfo.customGpNumForJ34B - 1
                        ' J34B counts a group as enabled only when its band code is CH_PLAN_J3, CH_PLAN_J4 or CH_PLAN_JB.
                        If tMyInfo.tDest(simukeIndex).tUpdate.tCS_GPCH(j).bandCode = CH_PLAN_J3 Or tMyInfo.tDest(simukeIndex).tUpdate.tCS_GPCH(j).bandCode = CH_PLAN_J4 Or tMyInfo.tDest(simukeIndex).tUpdate.tCS_GPCH(j).bandCode = CH_PLAN_JB Then
                            allData(j \ 8) += tMyInfo.tDest(simukeIndex).tUpdate.tCS_GPCH(j).gpEnabled * Bit8Value(j Mod 8)
                        End If
                    Next

                    tAryEepRom(eIndex).tEepRom(3).data(10) = allData(3)
                    tAryEepRom(eIndex).tEepRom(3).data(11) = allData(2)
                    tAryEepRom(eIndex).tEepRom(3).data(12) = allData(1)
                    tAryEepRom(eIndex).tEepRom(3).data(13) = allData(0)
                Else
                    For j = 0 To CUSTOM_GP_NUM - 1
                        ' In this layout every custom group contributes, whatever its band code,
                        ' with the weight taken from Bit16Value.
                        allData(j \ 8) += tMyInfo.tDest(simukeIndex).tUpdate.tCS_GPCH(j).gpEnabled * Bit16Value(j Mod 8)
                    Next
                    ' Uses the same reversed byte order as the other layouts.
                    tAryEepRom(eIndex).tEepRom(3).data(10) = allData(3)
                    tAryEepRom(eIndex).tEepRom(3).data(11) = allData(2)
                    tAryEepRom(eIndex).tEepRom(3).data(12) = allData(1)
                    tAryEepRom(eIndex).tEepRom(3).data(13) = allData(0)
                End If

                '4.Cust_Vb_V1～J-Band情報をtAryEepromにセットする
                For j = 0 To CUSTOM_GP_NUM - 1
                    ' For each custom group, the search below finds which band k and slot l were
                    ' assigned to it.
                    resFound = False

                    'GPIndex(j)がどのbandの何番目のGPかをサーチする
                    For k = 0 To CHPLAN_bandNum - 1
                        If CUSTOM_bandInfo(k).gpNum <> 0 Then
                            For l = 0 To UBound(CUSTOM_bandInfo(k).tGp)
                                ' When a match is found, k and l stay at the matching band and
                                ' slot because both loops exit early. When no match is found, k
                                ' and l are not used.
                                If CUSTOM_bandInfo(k).tGp(l).cgIndex = j Then
                                    resFound = True
                                    Exit For
                                End If
                            Next
                            If resFound = True Then
                                'J-BandのGPがみつかった
                                Exit For
                            End If
                        End If
                    Next

                    If makeBand = E_MAKE_BAND.JB Then
                        If resFound = True Then
                            'JBバンドは１つ。BandInfoのバンド個数にガイしない
                            tAryEepRom(eIndex).tEepRom(5).data(j) = CH_PLAN_JB '3：JB
                            If j < 32 / 2 Then
                                tAryEepRom(eIndex).tEepRom(6).data(2 * j + 0) = CUSTOM_bandInfo(k).tGp(l).topAdr Mod 256
                                tAryEepRom(eIndex).tEepRom(6).data(2 * j + 1) = CUSTOM_bandInfo(k).tGp(l).topAdr \ 256
                            Else
                                ' Group 18, for example, goes to page 7 bytes 4 and 5, because 2 *
                                ' (18 - 16) = 4. 32 / 2 is a Double, so CInt turns the index back
                                ' into an integer.
                                tAryEepRom(eIndex).tEepRom(7).data(CInt(2 * (j - 32 / 2) + 0)) = CUSTOM_bandInfo(k).tGp(l).topAdr Mod 256
                                tAryEepRom(eIndex).tEepRom(7).data(CInt(2 * (j - 32 / 2) + 1)) = CUSTOM_bandInfo(k).tGp(l).topAdr \ 256
                            End If
                        Else
                            'J-Bandが見つからなかった
                            tAryEepRom(eIndex).tEepRom(5).data(j) = 0
                            If j < 32 / 2 Then
                                ' A group with no slot gets band code 0 and address &HFFFF.
                                tAryEepRom(eIndex).tEepRom(6).data(2 * j + 0) = &HFF
                                tAryEepRom(eIndex).tEepRom(6).data(2 * j + 1) = &HFF
                            Else
                                tAryEepRom(eIndex).tEepRom(7).data(CInt(2 * (j - 32 / 2) + 0)) = &HFF
                                tAryEepRom(eIndex).tEepRom(7).data(CInt(2 * (j - 32 / 2) + 1)) = &HFF
                            End If
                        End If
                    ElseIf makeBand = E_MAKE_BAND.J34B Then
                        ' Groups at or beyond customGpNumForJ34B are not written, so their page 5
                        ' to 7 entries keep the values copied from the template.
                        If j < tMyInfo.customGpNumForJ34B Then
                            If resFound = True Then
                                ' The band code comes from the custom band index k.
                                tAryEepRom(eIndex).tEepRom(5).data(j) = GetBandCodeFromBandIndexForDWR_S02D_J34B(CType(simukeIndex, Byte), CType(k, Byte))
                                If j < 32 / 2 Then
                                    tAryEepRom(eIndex).tEepRom(6).data(2 * j + 0) = CUSTOM_bandInfo(k).tGp(l).topAdr Mod 256
                                    tAryEepRom(eIndex).tEepRom(6).data(2 * j + 1) = CUSTOM_bandInfo(k).tGp(l).topAdr \ 256
                                Else
                                    tAryEepRom(eIndex).tEepRom(7).data(CInt(2 * (j - 32 / 2) + 0)) = CUSTOM_bandInfo(k).tGp(l).topAdr Mod 256
                                    tAryEepRom(eIndex).tEepRom(7).data(CInt(2 * (j - 32 / 2) + 1)) = CUSTOM_bandInfo(k).tGp(l).topAdr \ 256
                                End If
                            Else
                                'Ｊバンドが見つからなかった
                                tAryEepRom(eIndex).tEepRom(5).data(j) = 0
                                If j < 32 / 2 Then
                                    tAryEepRom(eIndex).tEepRom(6).data(2 * j + 0) = &HFF
                                    tAryEepRom(eIndex).tEepRom(6).data(2 * j + 1) = &HFF
                                Else
                                    tAryEepRom(eIndex).tEepRom(7).data(CInt(2 * (j - 32 / 2) + 0)) = &HFF
                                    tAryEepRom(eIndex).tEepRom(7).data(CInt(2 * (j - 32 / 2) + 1)) = &HFF
                                End If
                            End If
                        End If
                    Else
                        If resFound = True Then
                            ' The band code is looked up from the custom band index k for this
                            ' destination.
                            tAryEepRom(eIndex).tEepRom(5).data(j) = GetBandCodeFromBandIndex(CType(simukeIndex, Byte), CType(k, Byte))
                            If j < 32 / 2 Then
                                tAryEepRom(eIndex).tEepRom(6).data(2 * j + 0) = CUSTOM_bandInfo(k).tGp(l).topAdr Mod 256
                                tAryEepRom(eIndex).tEepRom(6).data(2 * j + 1) = CUSTOM_bandInfo(k).tGp(l).topAdr \ 256
                            Else
                                tAryEepRom(eIndex).tEepRom(7).data(CInt(2 * (j - 32 / 2) + 0)) = CUSTOM_bandInfo(k).tGp(l).topAdr Mod 256
                                tAryEepRom(eIndex).tEepRom(7).data(CInt(2 * (j - 32 / 2) + 1)) = CUSTOM_bandInfo(k).tGp(l).topAdr \ 256
                            End If
                        Else
                            'Ｊバンドが見つからなかった
                            tAryEepRom(eIndex).tEepRom(5).data(j) = 0
                            If j < 32 / 2 Then
                                tAryEepRom(eIndex).tEepRom(6).data(2 * j + 0) = &HFF
                                tAryEepRom(eIndex).tEepRom(6).data(2 * j + 1) = &HFF
                            Else
                                tAryEepRom(eIndex).tEepRom(7).data(CInt(2 * (j - 32 / 2) + 0)) = &HFF
                                tAryEepRom(eIndex).tEepRom(7).data(CInt(2 * (j - 32 / 2) + 1)) = &HFF
                            End If
                        End If
                    End If
                Next
                'tbIndexによる縦型と横型の判定はしない

                'TVBandINFOのセット
                If makeBand = E_MAKE_BAND.JB Then
                    ' In the JB layout only TV band 4 is described: its useFlag sets the only flag
                    ' bit, and its guard bands fill page 4 byte 4 (low) and byte 20 (high). Every
                    ' other slot is set to &HFF.
                    tAryEepRom(eIndex).tEepRom(3).data(15) = tMyInfo.tDest(simukeIndex).tUpdate.tvBandNum
                    useFlagData = Bit16Value(4) * tMyInfo.tDest(simukeIndex).tUpdate.tCS_TVBand(4).useFlag
                    tAryEepRom(eIndex).tEepRom(3).data(16) = useFlagData Mod 256
                    ' The 16-bit flag word is stored low byte first in page 3 bytes 16 and 17.
                    tAryEepRom(eIndex).tEepRom(3).data(17) = useFlagData \ 256
                    For j = 0 To 15
                        If j = 4 Then
                            tAryEepRom(eIndex).tEepRom(4).data(0 + j) = tMyInfo.tDest(simukeIndex).tUpdate.tCS_TVBand(4).guardBand_L
                            tAryEepRom(eIndex).tEepRom(4).data(16 + j) = tMyInfo.tDest(simukeIndex).tUpdate.tCS_TVBand(4).guardBand_H
                        Else
                            tAryEepRom(eIndex).tEepRom(4).data(0 + j) = &HFF
                            tAryEepRom(eIndex).tEepRom(4).data(16 + j) = &HFF
                        End If
                    Next

                ElseIf makeBand = E_MAKE_BAND.J34B Then
                    tAryEepRom(eIndex).tEepRom(3).data(15) = tMyInfo.tDest(simukeIndex).tUpdate.tvBandNum
                    useFlagData = 0
                    ' In the J34B layout TV bands 2 to 15 are flagged. Indexes beyond the settings
                    ' array add nothing.
                    For j = 2 To 15
                        If j <= UBound(tMyInfo.tDest(simukeIndex).tUpdate.tCS_TVBand) Then
                            useFlagData += Bit16Value(j) * tMyInfo.tDest(simukeIndex).tUpdate.tCS_TVBand(j).useFlag
                        End If
                    Next
                    tAryEepRom(eIndex).tEepRom(3).data(16) = useFlagData Mod 256
                    tAryEepRom(eIndex).tEepRom(3).data(17) = useFlagData \ 256
                    ' Page 4 bytes 0, 1, 16 and 17 are not written here, so they keep the template
                    ' values.
                    For j = 2 To 15
                        If j <= UBound(tMyInfo.tDest(simukeIndex).tUpdate.tCS_TVBand) Then
                            tAryEepRom(eIndex).tEepRom(4).data(0 + j) = tMyInfo.tDest(simukeIndex).tUpdate.tCS_TVBand(j).guardBand_L
                            tAryEepRom(eIndex).tEepRom(4).data(16 + j) = tMyInfo.tDest(simukeIndex).tUpdate.tCS_TVBand(j).guardBand_H
                        Else
                            tAryEepRom(eIndex).tEepRom(4).data(0 + j) = &HFF
                            tAryEepRom(eIndex).tEepRom(4).data(16 + j) = &HFF
                        End If
                    Next
                Else
                    tAryEepRom(eIndex).tEepRom(3).data(15) = tMyInfo.tDest(simukeIndex).tUpdate.tvBandNum
                    useFlagData = 0
                    ' In this layout all 16 TV band slots are used. Slots past the end of the
                    ' settings array contribute no flag and get &HFF guard bands below.
                    For j = 0 To 15
                        If j <= UBound(tMyInfo.tDest(simukeIndex).tUpdate.tCS_TVBand) Then
                            useFlagData += Bit16Value(j) * tMyInfo.tDest(simukeIndex).tUpdate.tCS_TVBand(j).useFlag
                        End If
                    Next

                    tAryEepRom(eIndex).tEepRom(3).data(16) = useFlagData Mod 256
                    tAryEepRom(eIndex).tEepRom(3).data(17) = useFlagData \ 256

                    For j = 0 To 15
                        If j <= UBound(tMyInfo.tDest(simukeIndex).tUpdate.tCS_TVBand) Then
                            tAryEepRom(eIndex).tEepRom(4).data(0 + j) = tMyInfo.tDest(simukeIndex).tUpdate.tCS_TVBand(j).guardBand_L
                            tAryEepRom(eIndex).tEepRom(4).data(16 + j) = tMyInfo.tDest(simukeIndex).tUpdate.tCS_TVBand(j).guardBand_H
                        Else
                            tAryEepRom(eIndex).tEepRom(4).data(0 + j) = &HFF
                            tAryEepRom(eIndex).tEepRom(4).data(16 + j) = &HFF
                        End If
                    Next

                End If

                'custom flagのセット
                tAryEepRom(eIndex).tEepRom(3).data(14) = tMyInfo.tDest(simukeIndex).tUpdate.customFlag

                '５．各バンドのbandデータをCHインデックスまでtAryEepromにセットする
                'まずはカスタム設定されたバンドのデータをtAryEepromに書き込む
                For j = 0 To CHPLAN_bandNum - 1
                    ' Finds the band's new start page by its shifted address. Bands only move
                    ' within the page addresses copied from rom_data, so a shifted band with no
                    ' matching page makes this return E_TF_FLAG._INVALID and the function return False.
                    tTop = GetEepRomTopPage(CUSTOM_bandInfo(j).bandAdr, tAryEepRom(eIndex).tEepRom)
                    If tTop = E_TF_FLAG._INVALID Then
                        '異常データ検出
                        GoTo L1
                    End If
                    ' l walks the target pages from the band's new first page.
                    pageOffset = tTop
                    l = tTop
                    ' The band's original first page in the template is the source for the copy.
                    tTop = GetEepRomTopPage(CHPLAN_bandInfo(j).bandAdr, rom_data)
                    If tTop = E_TF_FLAG._INVALID Then
                        '異常データ検出
                        GoTo L1
                    End If
                    romTopPage = tTop
                    romPage = tTop
                    'rom_data全体からCHPLANDataがどこにセットされているかを検出する。
                    For k = 0 To CHPLAN_bandInfo(j).bandSize - 1
                        ' The band is copied byte by byte from the unmodified rom_data, so a band
                        ' moved to a later address never overwrites source bytes that are still
                        ' unread. A band of 128 bytes, for example, fills 4 pages.
                        tAryEepRom(eIndex).tEepRom(l).data(k Mod 32) = rom_data(romPage).data(k Mod 32)
                        If k <> 0 AndAlso k Mod 32 = 32 - 1 Then
                            l += 1
                            romPage += 1
                        End If
                    Next
                    ' The band's group count becomes the original count plus the custom count. A
                    ' total above 255 overflows the Byte and sends control to L1.
                    tAryEepRom(eIndex).tEepRom(pageOffset).data(13) = CHPLAN_bandInfo(j).gpNum + CUSTOM_bandInfo(j).gpNum
                    'GPの後ろにCustomGPのPageOffsetを追加する
                    'このときのGPに書かれるべき内容は後でセットする。
                    If makeBand = E_MAKE_BAND.JB Then
                        For k = 0 To CUSTOM_bandInfo(j).gpNum - 1
                            If k = 0 Then
                                ' The first custom group's page offset follows the last original
                                ' group. For example, offset 6 with a 64-byte size gives 6 + 64 \
                                ' 32 = 8, because \ is applied before +.
                                CUSTOM_bandInfo(j).tGp(tAdr(k)).pageOffset = CType(CHPLAN_bandInfo(j).tGp(UBound(CHPLAN_bandInfo(j).tGp)).pageOffset + CHPLAN_bandInfo(j).tGp(UBound(CHPLAN_bandInfo(j).tGp)).pageSize \ 32, Byte)

                                'ここでGPの情報をtAryEeprom内に書くべきなのだが。次の操作で壊れるため色々セットした後でないとだめ
                                If 14 + CHPLAN_bandInfo(j).gpNum < 32 Then
                                    ' The new offset is appended right after the original offsets
                                    ' at byte 14 + gpNum, and moves to the next page once that
                                    ' passes byte 31.
                                    tAryEepRom(eIndex).tEepRom(pageOffset).data(14 + CHPLAN_bandInfo(j).gpNum) = CUSTOM_bandInfo(j).tGp(tAdr(k)).pageOffset
                                Else
                                    tAryEepRom(eIndex).tEepRom(pageOffset + 1).data(14 + CHPLAN_bandInfo(j).gpNum - 32) = CUSTOM_bandInfo(j).tGp(tAdr(k)).pageOffset
                                End If
                            Else
                                ' Each later custom group's offset is the previous custom group's
                                ' offset plus that group's page count.
                                CUSTOM_bandInfo(j).tGp(tAdr(k)).pageOffset = CType(CUSTOM_bandInfo(j).tGp(tAdr(k - 1)).pageOffset + CUSTOM_bandInfo(j).tGp(tAdr(k - 1)).pageSize \ 32, Byte)

                                If 14 + CHPLAN_bandInfo(j).gpNum + k < 32 Then
                                    tAryEepRom(eIndex).tEepRom(pageOffset).data(14 + CHPLAN_bandInfo(j).gpNum + k) = CUSTOM_bandInfo(j).tGp(tAdr(k)).pageOffset
                                Else
                                    tAryEepRom(eIndex).tEepRom(pageOffset + 1).data(14 + CHPLAN_bandInfo(j).gpNum + k - 32) = CUSTOM_bandInfo(j).tGp(tAdr(k)).pageOffset
                                End If
                            End If
                        Next
                    ElseIf makeBand = E_MAKE_BAND.J34B Then
                        For k = 0 To CUSTOM_bandInfo(j).gpNum - 1
                            If k = 0 Then
                                ' The same offset chaining as the JB layout, with slots taken in
                                ' this band's gpIndex order.
                                CUSTOM_bandInfo(j).tGp(tMakeBand(j).gpIndex(k)).pageOffset = CType(CHPLAN_bandInfo(j).tGp(UBound(CHPLAN_bandInfo(j).tGp)).pageOffset + CHPLAN_bandInfo(j).tGp(UBound(CHPLAN_bandInfo(j).tGp)).pageSize \ 32, Byte)

                                'ここでGPの情報をtAryEeprom内に書くべきなのだが。次の操作で壊れるため色々セットした後でないとだめ
                                If 14 + CHPLAN_bandInfo(j).gpNum < 32 Then
                                    tAryEepRom(eIndex).tEepRom(pageOffset).data(14 + CHPLAN_bandInfo(j).gpNum) = CUSTOM_bandInfo(j).tGp(tMakeBand(j).gpIndex(k)).pageOffset
                                Else
                                    tAryEepRom(eIndex).tEepRom(pageOffset + 1).data(14 + CHPLAN_bandInfo(j).gpNum - 32) = CUSTOM_bandInfo(j).tGp(tMakeBand(j).gpIndex(k)).pageOffset
                                End If
                            Else
                                CUSTOM_bandInfo(j).tGp(tMakeBand(j).gpIndex(k)).pageOffset = CType(CUSTOM_bandInfo(j).tGp(tMakeBand(j).gpIndex(k - 1)).pageOffset + CUSTOM_bandInfo(j).tGp(tMakeBand(j).gpIndex(k - 1)).pageSize \ 32, Byte)

                                If 14 + CHPLAN_bandInfo(j).gpNum + k < 32 Then
                                    tAryEepRom(eIndex).tEepRom(pageOffset).data(14 + CHPLAN_bandInfo(j).gpNum + k) = CUSTOM_bandInfo(j).tGp(tMakeBand(j).gpIndex(k)).pageOffset
                                Else
                                    tAryEepRom(eIndex).tEepRom(pageOffset + 1).data(14 + CHPLAN_bandInfo(j).gpNum + k - 32) = CUSTOM_bandInfo(j).tGp(tMakeBand(j).gpIndex(k)).pageOffset
                                End If
                            End If
                        Next
                    Else
                        For k = 0 To CUSTOM_bandInfo(j).gpNum - 1
                            If k = 0 Then
                                ' Slots are used in placement order, chaining from the last
                                ' original group's offset.
                                CUSTOM_bandInfo(j).tGp(k).pageOffset = CType(CHPLAN_bandInfo(j).tGp(UBound(CHPLAN_bandInfo(j).tGp)).pageOffset + CHPLAN_bandInfo(j).tGp(UBound(CHPLAN_bandInfo(j).tGp)).pageSize \ 32, Byte)

                                'ここでGPの情報をtAryEeprom内に書くべきなのだが。次の操作で壊れるため色々セットした後でないとだめ
                                If 14 + CHPLAN_bandInfo(j).gpNum < 32 Then
                                    tAryEepRom(eIndex).tEepRom(pageOffset).data(14 + CHPLAN_bandInfo(j).gpNum) = CUSTOM_bandInfo(j).tGp(k).pageOffset
                                Else
                                    tAryEepRom(eIndex).tEepRom(pageOffset + 1).data(14 + CHPLAN_bandInfo(j).gpNum - 32) = CUSTOM_bandInfo(j).tGp(k).pageOffset
                                End If
                            Else
                                CUSTOM_bandInfo(j).tGp(k).pageOffset = CType(CUSTOM_bandInfo(j).tGp(k - 1).pageOffset + CUSTOM_bandInfo(j).tGp(k - 1).pageSize \ 32, Byte)

                                If 14 + CHPLAN_bandInfo(j).gpNum + k < 32 Then
                                    tAryEepRom(eIndex).tEepRom(pageOffset).data(14 + CHPLAN_bandInfo(j).gpNum + k) = CUSTOM_bandInfo(j).tGp(k).pageOffset
                                Else
                                    tAryEepRom(eIndex).tEepRom(pageOffset + 1).data(14 + CHPLAN_bandInfo(j).gpNum + k - 32) = CUSTOM_bandInfo(j).tGp(k).pageOffset
                                End If
                            End If
                        Next
                    End If
                Next

                'カスタムバンドのgpのEepRomへのwrite
                For j = 0 To CUSTOM_GP_NUM - 1
                    ' The same band and slot search as before. It is repeated because k and l were
                    ' reused by the band copy.
                    resFound = False

                    'GPIndex(j)がどのbandの何番目のGPかをサーチする
                    For k = 0 To CHPLAN_bandNum - 1
                        If CUSTOM_bandInfo(k).gpNum <> 0 Then
                            For l = 0 To UBound(CUSTOM_bandInfo(k).tGp)
                                If CUSTOM_bandInfo(k).tGp(l).cgIndex = j Then
                                    resFound = True
                                    Exit For
                                End If
                            Next
                            If resFound = True Then
                                'J-BandのGPがみつかった
                                Exit For
                            End If
                        End If
                    Next
                    ' Group data is written only for groups found in a band and with gpEnabled
                    ' equal to E_TF_FLAG._TRUE. Disabled groups still keep their reserved pages and addresses.
                    If (resFound = True) AndAlso (tMyInfo.tDest(simukeIndex).tUpdate.tCS_GPCH(j).gpEnabled = E_TF_FLAG._TRUE) Then
                        ' Writes the group's contents from its slot (addresses, offsets and size)
                        ' and the band's first frequency. This runs only after every band has been
                        ' copied into the target.
                        setCustomGroupData(simukeIndex, eIndex, j, CUSTOM_bandInfo(k).tGp(l), CHPLAN_bandInfo(k).topFreq)
                    End If
                Next
            End If
        End If

        ' Reached on success and on both skip paths: a type of 0 or no destination index.
        Return True

L1:
        ' Reached from the invalid-page checks and from any runtime error caught by On Error.
        Return False
    End Function
End Module
