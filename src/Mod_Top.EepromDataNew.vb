' Builds the EEPROM image for one channel-plan kind in tAryEepRom(eIndex). It starts from a base
' image read from resources, measures each band's existing group pages, and inserts the user's
' custom groups from tMyInfo.tDest(eSimuke).tUpdate after each band's base data. The steps run in
' a fixed order: parse the base bands into tBaseBand, plan the pushed groups per band in
' tPushPlan, shift band addresses and assign group addresses, copy and patch the header pages,
' relocate each band's bytes, extend each band's page offset table, and finally pass each placed
' group to setCustomGroupData. The three layouts (JB, J34B, others) differ in which groups are
' accepted, which band they land in, and which band codes and masks are written.
Partial Module Mod_Top

    ''' <summary>
    ''' Returns True when the image is built, and also when there is nothing to build (eepType 0 or
    ''' no simuke); it returns False only through Err_Proc.
    ''' </summary>
    Private Function make_EEPROM_Data_New(ByVal eIndex As E_CH_PLAN_KIND_INDEX) As Boolean

        ' Every runtime error below, such as an index past an array end or a Byte overflow, jumps
        ' to Err_Proc and makes the function return False.
        On Error GoTo Err_Proc
        Dim oEeprom_Orig_Data() As T_EEPROM_DATA = Nothing
        Dim buf As String = ""
        Dim bFound As Boolean = False
        Dim iFileLocation As Integer = IniFileData.location
        Dim cTmpVal(3) As Byte
        Dim cPushGpIndex() As Byte
        ' Number of custom groups (bpIndex values) examined in every group loop below; the mask
        ' bytes and the address tables in pages 6 and 7 have room for 32.
        Dim iGPCHMaxNum As Integer = GetAbleToWriteCustomGroupNum(eIndex)
        Dim eepType As Integer = getEepTypeFromCHPlanKindIndex(eIndex)

        ' eepType 0 means there is no resource image, so the function succeeds without touching
        ' tAryEepRom(eIndex).
        If eepType = 0 Then Return True

        Dim makeBandType As E_MAKE_BAND
        ' Only location E_LOCATION.JAPAN selects the JB or J34B layouts; every other location uses the general
        ' layout.
        If iFileLocation = E_LOCATION.JAPAN Then
            If eIndex = E_CH_PLAN_KIND_INDEX.JB_V1 Or eIndex = E_CH_PLAN_KIND_INDEX.JB_V2 Then
                makeBandType = E_MAKE_BAND.JB
            ElseIf eIndex = E_CH_PLAN_KIND_INDEX.J34B_V1 Then
                makeBandType = E_MAKE_BAND.J34B
            Else
                makeBandType = E_MAKE_BAND.OTHERS
            End If
        Else
            makeBandType = E_MAKE_BAND.OTHERS
        End If

        ' The resource text for this eepType is parsed into 32-byte pages, each with a
        ' PageStartAddress; the new image gets the same page count, and every page is reset by
        ' Initialize before any byte is written.
        Read_Resource(eepType, buf)

        Conv_Str2EEPROM_Data(getEepType(eepType), oEeprom_Orig_Data, buf)
        ReDim tAryEepRom(eIndex).tEepRom(UBound(oEeprom_Orig_Data))

        Dim i As Integer
        For i = 0 To UBound(tAryEepRom(eIndex).tEepRom)
            tAryEepRom(eIndex).tEepRom(i).Initialize()
        Next

        Dim eSimuke As E_SIMUKE_INDEX = getSimukeIndexFromCHPlanKindIndex(eIndex)

        ' With no destination there is no custom data to merge, so the result is a correctly sized
        ' image of initialized pages.
        If eSimuke = E_SIMUKE_INDEX.NONE Then Return True
        ' Page 0 byte 0 holds the band count, and bytes 1 and 2 onward hold one little-endian
        ' start address per band. Example: data(1)=&H40 and data(2)=&H01 give bandAdr &H0140 for
        ' band 0.
        Dim bandNum As Byte = oEeprom_Orig_Data(0).data(0)
        Dim tBaseBand(bandNum - 1) As T_CHPLAN_BAND_INFO

        For bIndex = 0 To bandNum - 1

            tBaseBand(bIndex).bandAdr = oEeprom_Orig_Data(0).data(2 + bIndex * 2) * 256 + oEeprom_Orig_Data(0).data(1 + bIndex * 2)

        Next

        Dim pageOffset As Byte
        Dim iGpIndex As Integer
        For bIndex = 0 To bandNum - 1

            ' The top page is the page whose start address equals bandAdr, so each band has to
            ' begin exactly on a page boundary.
            Dim baseTopPage As Integer = GetEepRomTopPage(tBaseBand(bIndex).bandAdr, oEeprom_Orig_Data)
            Dim pageAdr As UInt16

            ' GetEepRomTopPage returns E_TF_FLAG._INVALID when no page starts at the address.
            If baseTopPage = E_TF_FLAG._INVALID Then GoTo Err_Proc

            ' Top page bytes 11 and 12 hold topFreq (low byte, then high byte) and byte 13 holds
            ' the group count; the band's page-offset table begins at byte 14, one byte per group.
            tBaseBand(bIndex).topFreq = oEeprom_Orig_Data(baseTopPage).data(12) * 256 + oEeprom_Orig_Data(baseTopPage).data(11)
            tBaseBand(bIndex).gpNum = oEeprom_Orig_Data(baseTopPage).data(13)

            ReDim tBaseBand(bIndex).tGp(tBaseBand(bIndex).gpNum - 1)
            For iGpIndex = 0 To UBound(tBaseBand(bIndex).tGp)

                ' Offset table entries run past the end of the top page into the following pages.
                ' Example: group 20 sits at band byte 34, which is page baseTopPage + 1, byte 2.
                pageOffset = (14 + iGpIndex) \ 32

                tBaseBand(bIndex).tGp(iGpIndex).pageOffset = oEeprom_Orig_Data(baseTopPage + pageOffset).data((14 + iGpIndex) Mod 32)


            Next
            ' bandSize is counted in bytes and starts at 64, two 32-byte pages, before the pages
            ' of each base group are added below.
            tBaseBand(bIndex).bandSize = 64
            For iGpIndex = 0 To UBound(tBaseBand(bIndex).tGp)

                Dim tmpPageIndex As Integer
                ' Linear search for the page at bandAdr + 32 * pageOffset; if no page matches,
                ' tmpPageIndex ends one past UBound and the read below raises, ending in Err_Proc.
                For tmpPageIndex = 0 To UBound(oEeprom_Orig_Data)
                    pageAdr = tBaseBand(bIndex).bandAdr + 32 * tBaseBand(bIndex).tGp(iGpIndex).pageOffset
                    If pageAdr = oEeprom_Orig_Data(tmpPageIndex).PageStartAddress Then Exit For
                Next
                ' A group's first byte encodes its page count as value - &HF0 + 1. Example: &HF2
                ' means 3 pages, 96 bytes.
                tBaseBand(bIndex).bandSize += (oEeprom_Orig_Data(tmpPageIndex).data(0) - &HF0 + 1) * 32
                tBaseBand(bIndex).tGp(iGpIndex).pageSize = (oEeprom_Orig_Data(tmpPageIndex).data(0) - &HF0 + 1) * 32
            Next
        Next

        '出来上がり(tPushPlan)
        Dim tPushPlan(bandNum - 1) As T_CHPLAN_BAND_INFO
        ' Each band's tGp starts with one spare slot. The appending loops below fill the current
        ' last slot (maxNum) and add a new spare, and the spare is trimmed after the loop, so a
        ' band with nothing pushed ends with an empty tGp.
        For bIndex = 0 To bandNum - 1

            ReDim Preserve tPushPlan(bIndex).tGp(0)
            tPushPlan(bIndex).tGp(0).Initialize()

        Next

        ' Per-band list of tGp slot numbers in push order, used only by the J34B layout; it
        ' follows the same spare-slot pattern.
        Dim tGpIndex(bandNum - 1) As T_MAKE_BAND
        For bIndex = 0 To UBound(tGpIndex)
            ReDim tGpIndex(bIndex).gpIndex(0)
        Next

        Dim iPageIndex As Integer
        Dim iBandIndex As Integer
        Dim iEnabledChNum As Byte
        Dim maxNum As Byte

        ' cPushGpIndex, used only by the JB layout, also starts with one spare entry.
        ReDim cPushGpIndex(0)
        ' JB layout: every custom group with band code CH_PLAN_JB goes into band 0, and all others are
        ' ignored. cPushGpIndex records each group's tGp slot in push order.
        If makeBandType = E_MAKE_BAND.JB Then
            For iBpIndex = 0 To iGPCHMaxNum - 1

                iBandIndex = 0
                ' maxNum is read before the array grows, so it is the slot that receives this
                ' group.
                maxNum = UBound(tPushPlan(iBandIndex).tGp)
                If tMyInfo.tDest(eSimuke).tUpdate.tCS_GPCH(iBpIndex).bandCode = CH_PLAN_JB Then

                    iEnabledChNum = getCustomGpEnabledChNum(eSimuke, iBpIndex)

                    ' Groups with no enabled channels are not placed, so they get no address and
                    ' count as not found in the later searches.
                    If iEnabledChNum <> 0 Then

                        ReDim Preserve tPushPlan(iBandIndex).tGp(UBound(tPushPlan(iBandIndex).tGp) + 1)
                        tPushPlan(iBandIndex).tGp(UBound(tPushPlan(iBandIndex).tGp)).Initialize()
                        ' Space is 12 bytes plus 2 per enabled channel, rounded to whole 32-byte
                        ' pages, with an extra page on exact multiples. Example: 9 channels need
                        ' 30 bytes and get 32; 10 channels need 32 bytes and get 64.
                        tPushPlan(iBandIndex).bandSize += ((12 + 2 * iEnabledChNum) \ 32 + 1) * 32
                        tPushPlan(iBandIndex).gpNum += 1
                        tPushPlan(iBandIndex).tGp(maxNum).pageSize = ((12 + 2 * iEnabledChNum) \ 32 + 1) * 32
                        tPushPlan(iBandIndex).tGp(maxNum).cgIndex = iBpIndex

                        '0.0.7 effect以降の追加
                        cPushGpIndex(UBound(cPushGpIndex)) = maxNum
                        ReDim Preserve cPushGpIndex(UBound(cPushGpIndex) + 1)

                    End If

                End If

            Next
            ' Drops the trailing spare entry; with no pushed group the list becomes empty.
            ReDim Preserve cPushGpIndex(UBound(cPushGpIndex) - 1)
            For bIndex = 0 To bandNum - 1
                ReDim Preserve tPushPlan(bIndex).tGp(UBound(tPushPlan(bIndex).tGp) - 1)
            Next
        ElseIf makeBandType = E_MAKE_BAND.J34B Then
            For iBpIndex = 0 To iGPCHMaxNum - 1

                ' Only band indexes 2 to 4 are accepted, and they are stored as tPushPlan bands 0
                ' to 2; groups for any other band are left out.
                iBandIndex = GetBandIndexFromBandCode(tMyInfo.tDest(eSimuke).tUpdate.tCS_GPCH(iBpIndex).bandCode, eSimuke)

                If iBandIndex = &H2 Or iBandIndex = &H3 Or iBandIndex = &H4 Then

                    iBandIndex -= 2
                    maxNum = UBound(tPushPlan(iBandIndex).tGp)
                    iEnabledChNum = getCustomGpEnabledChNum(eSimuke, iBpIndex)

                    If iEnabledChNum <> 0 Then

                        ReDim Preserve tPushPlan(iBandIndex).tGp(UBound(tPushPlan(iBandIndex).tGp) + 1)
                        tPushPlan(iBandIndex).tGp(UBound(tPushPlan(iBandIndex).tGp)).Initialize()
                        tPushPlan(iBandIndex).bandSize += ((12 + 2 * iEnabledChNum) \ 32 + 1) * 32
                        tPushPlan(iBandIndex).gpNum += 1
                        tPushPlan(iBandIndex).tGp(maxNum).pageSize = ((12 + 2 * iEnabledChNum) \ 32 + 1) * 32
                        tPushPlan(iBandIndex).tGp(maxNum).cgIndex = iBpIndex

                        ' Records which tGp slot this group took, so later loops can walk the
                        ' band's groups in push order.
                        tGpIndex(iBandIndex).gpIndex(UBound(tGpIndex(iBandIndex).gpIndex)) = maxNum
                        ReDim Preserve tGpIndex(iBandIndex).gpIndex(UBound(tGpIndex(iBandIndex).gpIndex) + 1)
                    End If

                End If

            Next

            For bIndex = 0 To bandNum - 1
                ReDim Preserve tGpIndex(bIndex).gpIndex(UBound(tGpIndex(bIndex).gpIndex) - 1)
                ReDim Preserve tPushPlan(bIndex).tGp(UBound(tPushPlan(bIndex).tGp) - 1)
            Next
        Else
            For iBpIndex = 0 To iGPCHMaxNum - 1

                '↓ここに処理
                iBandIndex = GetBandIndexFromBandCode(tMyInfo.tDest(eSimuke).tUpdate.tCS_GPCH(iBpIndex).bandCode, eSimuke)
                maxNum = UBound(tPushPlan(iBandIndex).tGp)

                iEnabledChNum = getCustomGpEnabledChNum(eSimuke, iBpIndex)

                If iEnabledChNum <> 0 Then

                    ReDim Preserve tPushPlan(iBandIndex).tGp(UBound(tPushPlan(iBandIndex).tGp) + 1)
                    tPushPlan(iBandIndex).tGp(UBound(tPushPlan(iBandIndex).tGp)).Initialize()
                    tPushPlan(iBandIndex).bandSize += ((12 + 2 * iEnabledChNum) \ 32 + 1) * 32
                    tPushPlan(iBandIndex).gpNum += 1
                    tPushPlan(iBandIndex).tGp(maxNum).pageSize = ((12 + 2 * iEnabledChNum) \ 32 + 1) * 32
                    tPushPlan(iBandIndex).tGp(maxNum).cgIndex = iBpIndex

                End If

            Next

            For bIndex = 0 To bandNum - 1
                ReDim Preserve tPushPlan(bIndex).tGp(UBound(tPushPlan(bIndex).tGp) - 1)
            Next

        End If

        ' Each band moves forward by the bytes pushed into all earlier bands; tPushPlan bandSize
        ' holds only pushed bytes. Example: base addresses &H0100 and &H0300, with 96 bytes pushed
        ' into band 0, give band 1 the address &H0360.
        For bIndex = 0 To bandNum - 1

            If bIndex = 0 Then
                tPushPlan(bIndex).bandAdr = tBaseBand(bIndex).bandAdr
            Else

                tPushPlan(bIndex).bandAdr = tBaseBand(bIndex).bandAdr
                For loopIndex = 0 To bIndex - 1
                    tPushPlan(bIndex).bandAdr += tPushPlan(loopIndex).bandSize
                Next

            End If

        Next

        '全部決定
        If makeBandType = E_MAKE_BAND.JB Then

            ' Pushed groups sit right after the band's relocated base content (new bandAdr + base
            ' bandSize), then back to back. Example: new bandAdr &H0360, base size &H00A0, and
            ' groups of 64 then 32 bytes give topAdr &H0400 and &H0440.
            For iBandIndex = 0 To bandNum - 1
                If tPushPlan(iBandIndex).gpNum <> 0 Then
                    For iGpIndex = 0 To tPushPlan(iBandIndex).gpNum - 1
                        If iGpIndex = 0 Then
                            tPushPlan(iBandIndex).tGp(cPushGpIndex(iGpIndex)).topAdr = tPushPlan(iBandIndex).bandAdr + tBaseBand(iBandIndex).bandSize
                        Else
                            tPushPlan(iBandIndex).tGp(cPushGpIndex(iGpIndex)).topAdr = tPushPlan(iBandIndex).tGp(cPushGpIndex(iGpIndex - 1)).topAdr + tPushPlan(iBandIndex).tGp(cPushGpIndex(iGpIndex - 1)).pageSize
                        End If
                    Next
                End If
            Next

        ElseIf makeBandType = E_MAKE_BAND.J34B Then

            ' Same placement, but the slots are taken in the order recorded in tGpIndex.
            For iBandIndex = 0 To bandNum - 1
                If tPushPlan(iBandIndex).gpNum <> 0 Then
                    For iGpIndex = 0 To tPushPlan(iBandIndex).gpNum - 1
                        If iGpIndex = 0 Then
                            tPushPlan(iBandIndex).tGp(tGpIndex(iBandIndex).gpIndex(iGpIndex)).topAdr = tPushPlan(iBandIndex).bandAdr + tBaseBand(iBandIndex).bandSize
                        Else
                            tPushPlan(iBandIndex).tGp(tGpIndex(iBandIndex).gpIndex(iGpIndex)).topAdr = tPushPlan(iBandIndex).tGp(tGpIndex(iBandIndex).gpIndex(iGpIndex - 1)).topAdr + tPushPlan(iBandIndex).tGp(tGpIndex(iBandIndex).gpIndex(iGpIndex - 1)).pageSize
                        End If
                    Next
                End If
            Next

        Else

            ' Same placement, taken directly in tGp order.
            For iBandIndex = 0 To bandNum - 1
                If tPushPlan(iBandIndex).gpNum <> 0 Then
                    For iGpIndex = 0 To tPushPlan(iBandIndex).gpNum - 1
                        If iGpIndex = 0 Then
                            tPushPlan(iBandIndex).tGp(iGpIndex).topAdr = tPushPlan(iBandIndex).bandAdr + tBaseBand(iBandIndex).bandSize
                        Else
                            tPushPlan(iBandIndex).tGp(iGpIndex).topAdr = tPushPlan(iBandIndex).tGp(iGpIndex - 1).topAdr + tPushPlan(iBandIndex).tGp(iGpIndex - 1).pageSize
                        End If
                    Next
                End If
            Next

        End If


        ' Page start addresses are copied for every page first, because the GetEepRomTopPage
        ' lookups on the new image during relocation depend on them.
        For i = 0 To UBound(oEeprom_Orig_Data)
            tAryEepRom(eIndex).tEepRom(i).PageStartAddress = oEeprom_Orig_Data(i).PageStartAddress
        Next

        Dim pageIndex As Integer

        ' Copies the first 256 bytes (pages 0 to 7) unchanged from the base image; pageIndex
        ' starts at 0 and advances after byte 31 of each page, and the lines below then patch
        ' these header pages.
        i = 0
        While i <= &HFF

            tAryEepRom(eIndex).tEepRom(pageIndex).data(i Mod 32) = oEeprom_Orig_Data(pageIndex).data(i Mod 32)
            If i <> 0 AndAlso i Mod 32 = 31 Then pageIndex += 1
            i += 1
        End While


        ' The band table in page 0 is rewritten with the shifted addresses, low byte first.
        For iBandIndex = 0 To bandNum - 1
            tAryEepRom(eIndex).tEepRom(0).data(1 + iBandIndex * 2) = tPushPlan(iBandIndex).bandAdr Mod 256
            tAryEepRom(eIndex).tEepRom(0).data(2 + iBandIndex * 2) = tPushPlan(iBandIndex).bandAdr \ 256
        Next

        ' Only the first &H20 byte among page 1 bytes 2 to 9 is replaced with &H43; if there is
        ' none, the bytes stay as copied.
        For i = 0 To &H7
            If &H20 = tAryEepRom(eIndex).tEepRom(1).data(2 + i) Then
                tAryEepRom(eIndex).tEepRom(1).data(2 + i) = &H43
                Exit For
            End If
        Next

        tAryEepRom(eIndex).tEepRom(3).data(18) = &HC
        tAryEepRom(eIndex).tEepRom(3).data(19) = &H18

        ' Page 3 bytes 0 to 7 take the first eight characters of customName, padded with &H20 and
        ' cut after eight, and byte 8 is set to 0. Example: "AB" gives &H41, &H42, six &H20 bytes,
        ' then &H00.
        For i = 0 To &H8
            If i = 8 Then
                tAryEepRom(eIndex).tEepRom(3).data(i) = 0
            Else
                If tMyInfo.tDest(eSimuke).tUpdate.customName.Length > i Then
                    tAryEepRom(eIndex).tEepRom(3).data(i) = Asc(Mid(tMyInfo.tDest(eSimuke).tUpdate.customName, 1 + i, 1))
                Else
                    tAryEepRom(eIndex).tEepRom(3).data(i) = &H20
                End If
            End If
        Next

        tAryEepRom(eIndex).tEepRom(3).data(9) = tMyInfo.tDest(eSimuke).tUpdate.customType

        ' cTmpVal collects one bit per custom group: group bp adds gpEnabled times the weight for
        ' bit bp Mod 8 into byte bp \ 8. Example: group 10 goes into cTmpVal(1).
        For i = 0 To UBound(cTmpVal)
            cTmpVal(i) = 0
        Next

        ' JB counts only groups coded CH_PLAN_JB, J34B counts groups coded J3, J4 or JB, and the
        ' general layout counts every group. A group counts here even if it was not placed because
        ' it has no enabled channels.
        If makeBandType = E_MAKE_BAND.JB Then

            For bpIndex = 0 To iGPCHMaxNum - 1
                If tMyInfo.tDest(eSimuke).tUpdate.tCS_GPCH(bpIndex).bandCode = CH_PLAN_JB Then
                    cTmpVal(bpIndex \ 8) += tMyInfo.tDest(eSimuke).tUpdate.tCS_GPCH(bpIndex).gpEnabled * Bit8Value(bpIndex Mod 8)
                End If
            Next

            ' The four bytes are stored highest byte first in page 3 bytes 10 to 13, so byte 13
            ' holds groups 0 to 7 and byte 10 holds groups 24 to 31.
            tAryEepRom(eIndex).tEepRom(3).data(10) = cTmpVal(3)
            tAryEepRom(eIndex).tEepRom(3).data(11) = cTmpVal(2)
            tAryEepRom(eIndex).tEepRom(3).data(12) = cTmpVal(1)
            tAryEepRom(eIndex).tEepRom(3).data(13) = cTmpVal(0)

        ElseIf makeBandType = E_MAKE_BAND.J34B Then

            For bpIndex = 0 To iGPCHMaxNum - 1
                If tMyInfo.tDest(eSimuke).tUpdate.tCS_GPCH(bpIndex).bandCode = CH_PLAN_J3 Or tMyInfo.tDest(eSimuke).tUpdate.tCS_GPCH(bpIndex).bandCode = CH_PLAN_J4 Or tMyInfo.tDest(eSimuke).tUpdate.tCS_GPCH(bpIndex).bandCode = CH_PLAN_JB Then
                    cTmpVal(bpIndex \ 8) += tMyInfo.tDest(eSimuke).tUpdate.tCS_GPCH(bpIndex).gpEnabled * Bit8Value(bpIndex Mod 8)
                End If
            Next

            tAryEepRom(eIndex).tEepRom(3).data(10) = cTmpVal(3)
            tAryEepRom(eIndex).tEepRom(3).data(11) = cTmpVal(2)
            tAryEepRom(eIndex).tEepRom(3).data(12) = cTmpVal(1)
            tAryEepRom(eIndex).tEepRom(3).data(13) = cTmpVal(0)

        Else

            For bpIndex = 0 To iGPCHMaxNum - 1
                ' The general layout weights each bit with Bit16Value instead of Bit8Value.
                cTmpVal(bpIndex \ 8) += tMyInfo.tDest(eSimuke).tUpdate.tCS_GPCH(bpIndex).gpEnabled * Bit16Value(bpIndex Mod 8)
            Next

            tAryEepRom(eIndex).tEepRom(3).data(10) = cTmpVal(3)
            tAryEepRom(eIndex).tEepRom(3).data(11) = cTmpVal(2)
            tAryEepRom(eIndex).tEepRom(3).data(12) = cTmpVal(1)
            tAryEepRom(eIndex).tEepRom(3).data(13) = cTmpVal(0)

        End If

        ' For each group, the search finds its placed slot by cgIndex; on a match, the Exit For
        ' statements leave iBandIndex and iGpIndex pointing at that slot, and the writes below
        ' depend on this.
        For bpIndex = 0 To iGPCHMaxNum - 1

            bFound = False
            For iBandIndex = 0 To bandNum - 1
                If tPushPlan(iBandIndex).gpNum <> 0 Then
                    For iGpIndex = 0 To UBound(tPushPlan(iBandIndex).tGp)

                        If tPushPlan(iBandIndex).tGp(iGpIndex).cgIndex = bpIndex Then
                            bFound = True
                            Exit For
                        End If

                    Next

                    If bFound Then Exit For
                End If
            Next


            ' Page 5 byte bp takes the band code, and the group's topAdr goes little-endian into
            ' page 6 for groups 0 to 15, or into page 7 for groups 16 and up. Example: group 18 at
            ' &H0440 writes &H40 and &H04 into page 7 bytes 4 and 5. Unplaced groups get code 0
            ' and address &HFFFF.
            If makeBandType = E_MAKE_BAND.JB Then

                If bFound Then

                    tAryEepRom(eIndex).tEepRom(5).data(bpIndex) = CH_PLAN_JB
                    If bpIndex < 16 Then
                        tAryEepRom(eIndex).tEepRom(6).data(2 * bpIndex + 0) = tPushPlan(iBandIndex).tGp(iGpIndex).topAdr Mod 256
                        tAryEepRom(eIndex).tEepRom(6).data(2 * bpIndex + 1) = tPushPlan(iBandIndex).tGp(iGpIndex).topAdr \ 256
                    Else
                        tAryEepRom(eIndex).tEepRom(7).data(2 * (bpIndex - 16) + 0) = tPushPlan(iBandIndex).tGp(iGpIndex).topAdr Mod 256
                        tAryEepRom(eIndex).tEepRom(7).data(2 * (bpIndex - 16) + 1) = tPushPlan(iBandIndex).tGp(iGpIndex).topAdr \ 256
                    End If
                Else
                    tAryEepRom(eIndex).tEepRom(5).data(bpIndex) = &H0
                    If bpIndex < 16 Then
                        tAryEepRom(eIndex).tEepRom(6).data(2 * bpIndex + 0) = &HFF
                        tAryEepRom(eIndex).tEepRom(6).data(2 * bpIndex + 1) = &HFF
                    Else
                        tAryEepRom(eIndex).tEepRom(7).data(2 * (bpIndex - 16) + 0) = &HFF
                        tAryEepRom(eIndex).tEepRom(7).data(2 * (bpIndex - 16) + 1) = &HFF
                    End If
                End If

            ElseIf makeBandType = E_MAKE_BAND.J34B Then
                If bFound Then

                    ' iBandIndex here is the shifted tPushPlan index 0 to 2, and that is the value
                    ' the J34B band-code lookup receives.
                    tAryEepRom(eIndex).tEepRom(5).data(bpIndex) = GetBandCodeFromBandIndexForDWR_S02D_J34B(eSimuke, iBandIndex)
                    If bpIndex < 16 Then
                        tAryEepRom(eIndex).tEepRom(6).data(2 * bpIndex + 0) = tPushPlan(iBandIndex).tGp(iGpIndex).topAdr Mod 256
                        tAryEepRom(eIndex).tEepRom(6).data(2 * bpIndex + 1) = tPushPlan(iBandIndex).tGp(iGpIndex).topAdr \ 256
                    Else
                        tAryEepRom(eIndex).tEepRom(7).data(2 * (bpIndex - 16) + 0) = tPushPlan(iBandIndex).tGp(iGpIndex).topAdr Mod 256
                        tAryEepRom(eIndex).tEepRom(7).data(2 * (bpIndex - 16) + 1) = tPushPlan(iBandIndex).tGp(iGpIndex).topAdr \ 256
                    End If
                Else
                    tAryEepRom(eIndex).tEepRom(5).data(bpIndex) = &H0
                    If bpIndex < 16 Then
                        tAryEepRom(eIndex).tEepRom(6).data(2 * bpIndex + 0) = &HFF
                        tAryEepRom(eIndex).tEepRom(6).data(2 * bpIndex + 1) = &HFF
                    Else
                        tAryEepRom(eIndex).tEepRom(7).data(2 * (bpIndex - 16) + 0) = &HFF
                        tAryEepRom(eIndex).tEepRom(7).data(2 * (bpIndex - 16) + 1) = &HFF
                    End If
                End If
            Else

                If bFound Then

                    tAryEepRom(eIndex).tEepRom(5).data(bpIndex) = GetBandCodeFromBandIndex(eSimuke, iBandIndex)
                    If bpIndex < 16 Then
                        tAryEepRom(eIndex).tEepRom(6).data(2 * bpIndex + 0) = tPushPlan(iBandIndex).tGp(iGpIndex).topAdr Mod 256
                        tAryEepRom(eIndex).tEepRom(6).data(2 * bpIndex + 1) = tPushPlan(iBandIndex).tGp(iGpIndex).topAdr \ 256
                    Else
                        tAryEepRom(eIndex).tEepRom(7).data(2 * (bpIndex - 16) + 0) = tPushPlan(iBandIndex).tGp(iGpIndex).topAdr Mod 256
                        tAryEepRom(eIndex).tEepRom(7).data(2 * (bpIndex - 16) + 1) = tPushPlan(iBandIndex).tGp(iGpIndex).topAdr \ 256
                    End If
                Else
                    tAryEepRom(eIndex).tEepRom(5).data(bpIndex) = &H0
                    If bpIndex < 16 Then
                        tAryEepRom(eIndex).tEepRom(6).data(2 * bpIndex + 0) = &HFF
                        tAryEepRom(eIndex).tEepRom(6).data(2 * bpIndex + 1) = &HFF
                    Else
                        tAryEepRom(eIndex).tEepRom(7).data(2 * (bpIndex - 16) + 0) = &HFF
                        tAryEepRom(eIndex).tEepRom(7).data(2 * (bpIndex - 16) + 1) = &HFF
                    End If
                End If

            End If


        Next

        Dim tmpVal As UInt16
        ' Page 3 byte 15 is tvBandNum, and bytes 16 and 17 hold a little-endian mask of used TV
        ' bands. Page 4 bytes 0 to 15 and 16 to 31 hold the low and high guard band for each TV
        ' band index.
        If makeBandType = E_MAKE_BAND.JB Then
            tAryEepRom(eIndex).tEepRom(3).data(15) = tMyInfo.tDest(eSimuke).tUpdate.tvBandNum
            ' JB puts only TV band 4 into the mask and the guard tables; every other guard entry
            ' is &HFF.
            tmpVal = Bit16Value(4) * tMyInfo.tDest(eSimuke).tUpdate.tCS_TVBand(4).useFlag
            tAryEepRom(eIndex).tEepRom(3).data(16) = tmpVal Mod 256
            tAryEepRom(eIndex).tEepRom(3).data(17) = tmpVal \ 256

            For iBandIndex = 0 To &HF
                If iBandIndex = 4 Then
                    tAryEepRom(eIndex).tEepRom(4).data(0 + iBandIndex) = tMyInfo.tDest(eSimuke).tUpdate.tCS_TVBand(4).guardBand_L
                    tAryEepRom(eIndex).tEepRom(4).data(16 + iBandIndex) = tMyInfo.tDest(eSimuke).tUpdate.tCS_TVBand(4).guardBand_H
                Else
                    tAryEepRom(eIndex).tEepRom(4).data(0 + iBandIndex) = &HFF
                    tAryEepRom(eIndex).tEepRom(4).data(16 + iBandIndex) = &HFF
                End If
            Next
        ElseIf makeBandType = E_MAKE_BAND.J34B Then
            tAryEepRom(eIndex).tEepRom(3).data(15) = tMyInfo.tDest(eSimuke).tUpdate.tvBandNum
            tmpVal = 0
            ' J34B covers indexes 2 to 15 only, so page 4 bytes 0, 1, 16 and 17 keep the values
            ' copied from the base image; indexes beyond tCS_TVBand get &HFF.
            For iBandIndex = 2 To &HF

                If iBandIndex <= UBound(tMyInfo.tDest(eSimuke).tUpdate.tCS_TVBand) Then
                    tmpVal += Bit16Value(iBandIndex) * tMyInfo.tDest(eSimuke).tUpdate.tCS_TVBand(iBandIndex).useFlag
                End If

            Next
            tAryEepRom(eIndex).tEepRom(3).data(16) = tmpVal Mod 256
            tAryEepRom(eIndex).tEepRom(3).data(17) = tmpVal \ 256

            For iBandIndex = 2 To &HF

                If iBandIndex <= UBound(tMyInfo.tDest(eSimuke).tUpdate.tCS_TVBand) Then

                    tAryEepRom(eIndex).tEepRom(4).data(0 + iBandIndex) = tMyInfo.tDest(eSimuke).tUpdate.tCS_TVBand(iBandIndex).guardBand_L
                    tAryEepRom(eIndex).tEepRom(4).data(16 + iBandIndex) = tMyInfo.tDest(eSimuke).tUpdate.tCS_TVBand(iBandIndex).guardBand_H
                Else
                    tAryEepRom(eIndex).tEepRom(4).data(0 + iBandIndex) = &HFF
                    tAryEepRom(eIndex).tEepRom(4).data(16 + iBandIndex) = &HFF

                End If
            Next
        Else

            tAryEepRom(eIndex).tEepRom(3).data(15) = tMyInfo.tDest(eSimuke).tUpdate.tvBandNum
            tmpVal = 0
            ' Indexes beyond the end of tCS_TVBand add no bit to the mask and get &HFF guard
            ' bytes.
            For iBandIndex = 0 To &HF

                If iBandIndex <= UBound(tMyInfo.tDest(eSimuke).tUpdate.tCS_TVBand) Then
                    tmpVal += Bit16Value(iBandIndex) * tMyInfo.tDest(eSimuke).tUpdate.tCS_TVBand(iBandIndex).useFlag
                End If

            Next
            tAryEepRom(eIndex).tEepRom(3).data(16) = tmpVal Mod 256
            tAryEepRom(eIndex).tEepRom(3).data(17) = tmpVal \ 256

            For iBandIndex = 0 To &HF

                If iBandIndex <= UBound(tMyInfo.tDest(eSimuke).tUpdate.tCS_TVBand) Then

                    tAryEepRom(eIndex).tEepRom(4).data(0 + iBandIndex) = tMyInfo.tDest(eSimuke).tUpdate.tCS_TVBand(iBandIndex).guardBand_L
                    tAryEepRom(eIndex).tEepRom(4).data(16 + iBandIndex) = tMyInfo.tDest(eSimuke).tUpdate.tCS_TVBand(iBandIndex).guardBand_H
                Else
                    tAryEepRom(eIndex).tEepRom(4).data(0 + iBandIndex) = &HFF
                    tAryEepRom(eIndex).tEepRom(4).data(16 + iBandIndex) = &HFF

                End If
            Next

        End If

        tAryEepRom(eIndex).tEepRom(3).data(14) = tMyInfo.tDest(eSimuke).tUpdate.customFlag

        ' Moves each band's base content to its new address. The top page is looked up by address
        ' in each image, and bandSize bytes of the base band (header plus base groups) are copied
        ' page by page. The pages after that content are left for the pushed groups.
        For iBandIndex = 0 To bandNum - 1
            iPageIndex = GetEepRomTopPage(tPushPlan(iBandIndex).bandAdr, tAryEepRom(eIndex).tEepRom)
            If iPageIndex = E_TF_FLAG._INVALID Then GoTo Err_Proc
            Dim tmpBandTopPage As Integer = iPageIndex
            Dim tmpPageIndex As Integer = iPageIndex

            iPageIndex = GetEepRomTopPage(tBaseBand(iBandIndex).bandAdr, oEeprom_Orig_Data)
            If iPageIndex = E_TF_FLAG._INVALID Then GoTo Err_Proc
            Dim tmpBaseBandTopPage As Integer = iPageIndex
            Dim tmpBasePageIndex As Integer = iPageIndex

            For i = 0 To tBaseBand(iBandIndex).bandSize - 1

                tAryEepRom(eIndex).tEepRom(tmpPageIndex).data(i Mod 32) = oEeprom_Orig_Data(tmpBasePageIndex).data(i Mod 32)

                If i <> 0 AndAlso i Mod 32 = &H1F Then
                    tmpPageIndex += 1
                    tmpBasePageIndex += 1
                End If

            Next

            '出来上がったバンドのGPchの数(+2)

            tAryEepRom(eIndex).tEepRom(tmpBandTopPage).data(13) = tBaseBand(iBandIndex).gpNum + tPushPlan(iBandIndex).gpNum

            ' New groups continue the band's page offset table after the base entries. The first
            ' one's offset is the last base group's offset plus that group's page count (\ binds
            ' before +), and each later one follows the previous group. Example: last base offset
            ' 4 with 64 bytes gives 6, and a first pushed group of 32 bytes puts the next at 7.
            If makeBandType = E_MAKE_BAND.JB Then

                For iGpIndex = 0 To tPushPlan(iBandIndex).gpNum - 1
                    If iGpIndex = 0 Then
                        tPushPlan(iBandIndex).tGp(cPushGpIndex(iGpIndex)).pageOffset = tBaseBand(iBandIndex).tGp(UBound(tBaseBand(iBandIndex).tGp)).pageOffset + tBaseBand(iBandIndex).tGp(UBound(tBaseBand(iBandIndex).tGp)).pageSize \ 32
                        ' The entry goes at band byte 14 + base gpNum + k and spills into later
                        ' pages the same way as the base table.
                        pageOffset = (14 + tBaseBand(iBandIndex).gpNum) \ 32
                        tAryEepRom(eIndex).tEepRom(tmpBandTopPage + pageOffset).data((14 + tBaseBand(iBandIndex).gpNum) Mod 32) = tPushPlan(iBandIndex).tGp(cPushGpIndex(iGpIndex)).pageOffset
                    Else
                        tPushPlan(iBandIndex).tGp(cPushGpIndex(iGpIndex)).pageOffset = tPushPlan(iBandIndex).tGp(cPushGpIndex(iGpIndex - 1)).pageOffset + tPushPlan(iBandIndex).tGp(cPushGpIndex(iGpIndex - 1)).pageSize \ 32
                        pageOffset = (14 + tBaseBand(iBandIndex).gpNum + iGpIndex) \ 32
                        tAryEepRom(eIndex).tEepRom(tmpBandTopPage + pageOffset).data((14 + tBaseBand(iBandIndex).gpNum + iGpIndex) Mod 32) = tPushPlan(iBandIndex).tGp(cPushGpIndex(iGpIndex)).pageOffset
                    End If
                Next

            ElseIf makeBandType = E_MAKE_BAND.J34B Then

                For iGpIndex = 0 To tPushPlan(iBandIndex).gpNum - 1
                    If iGpIndex = 0 Then
                        tPushPlan(iBandIndex).tGp(tGpIndex(iBandIndex).gpIndex(iGpIndex)).pageOffset = tBaseBand(iBandIndex).tGp(UBound(tBaseBand(iBandIndex).tGp)).pageOffset + tBaseBand(iBandIndex).tGp(UBound(tBaseBand(iBandIndex).tGp)).pageSize \ 32
                        pageOffset = (14 + tBaseBand(iBandIndex).gpNum) \ 32
                        tAryEepRom(eIndex).tEepRom(tmpBandTopPage + pageOffset).data((14 + tBaseBand(iBandIndex).gpNum) Mod 32) = tPushPlan(iBandIndex).tGp(tGpIndex(iBandIndex).gpIndex(iGpIndex)).pageOffset
                    Else
                        tPushPlan(iBandIndex).tGp(tGpIndex(iBandIndex).gpIndex(iGpIndex)).pageOffset = tPushPlan(iBandIndex).tGp(tGpIndex(iBandIndex).gpIndex(iGpIndex - 1)).pageOffset + tPushPlan(iBandIndex).tGp(tGpIndex(iBandIndex).gpIndex(iGpIndex - 1)).pageSize \ 32
                        pageOffset = (14 + tBaseBand(iBandIndex).gpNum + iGpIndex) \ 32
                        tAryEepRom(eIndex).tEepRom(tmpBandTopPage + pageOffset).data((14 + tBaseBand(iBandIndex).gpNum + iGpIndex) Mod 32) = tPushPlan(iBandIndex).tGp(tGpIndex(iBandIndex).gpIndex(iGpIndex)).pageOffset
                    End If
                Next
            Else
                For iGpIndex = 0 To tPushPlan(iBandIndex).gpNum - 1
                    If iGpIndex = 0 Then
                        tPushPlan(iBandIndex).tGp(iGpIndex).pageOffset = tBaseBand(iBandIndex).tGp(UBound(tBaseBand(iBandIndex).tGp)).pageOffset + tBaseBand(iBandIndex).tGp(UBound(tBaseBand(iBandIndex).tGp)).pageSize \ 32
                        pageOffset = (14 + tBaseBand(iBandIndex).gpNum) \ 32
                        tAryEepRom(eIndex).tEepRom(tmpBandTopPage + pageOffset).data((14 + tBaseBand(iBandIndex).gpNum) Mod 32) = tPushPlan(iBandIndex).tGp(iGpIndex).pageOffset
                    Else
                        tPushPlan(iBandIndex).tGp(iGpIndex).pageOffset = tPushPlan(iBandIndex).tGp(iGpIndex - 1).pageOffset + tPushPlan(iBandIndex).tGp(iGpIndex - 1).pageSize \ 32
                        pageOffset = (14 + tBaseBand(iBandIndex).gpNum + iGpIndex) \ 32
                        tAryEepRom(eIndex).tEepRom(tmpBandTopPage + pageOffset).data((14 + tBaseBand(iBandIndex).gpNum + iGpIndex) Mod 32) = tPushPlan(iBandIndex).tGp(iGpIndex).pageOffset
                    End If
                Next
            End If

        Next

        ' Group data is written last, once every slot has both topAdr and pageOffset set; after
        ' the search, iBandIndex and iGpIndex again point at the matching slot.
        For bpIndex = 0 To iGPCHMaxNum - 1

            bFound = False
            For iBandIndex = 0 To bandNum - 1
                If tPushPlan(iBandIndex).gpNum <> 0 Then
                    For iGpIndex = 0 To UBound(tPushPlan(iBandIndex).tGp)

                        If tPushPlan(iBandIndex).tGp(iGpIndex).cgIndex = bpIndex Then
                            bFound = True
                            Exit For
                        End If

                    Next

                    If bFound Then Exit For
                End If
            Next

            ' A group that was placed but has gpEnabled other than E_TF_FLAG._TRUE keeps its table entry, but no
            ' group data is written for it.
            If bFound AndAlso tMyInfo.tDest(eSimuke).tUpdate.tCS_GPCH(bpIndex).gpEnabled = E_TF_FLAG._TRUE Then
                ' The base band's topFreq is passed along with the placed slot.
                Call setCustomGroupData(eSimuke, eIndex, bpIndex, tPushPlan(iBandIndex).tGp(iGpIndex), tBaseBand(iBandIndex).topFreq)
            End If


        Next

        Return True
' Reached through On Error or a missing band page; tAryEepRom(eIndex) keeps whatever was written
' before the failure.
Err_Proc:
        Return False

    End Function

End Module
