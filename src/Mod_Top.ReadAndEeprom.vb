' Reads a device's channel-plan EEPROM image over USB or Ethernet into the shared EepromData_Read
' page array and classifies whether it holds custom settings. It also encodes custom group
' frequencies into the pages of tAryEepRom and walks band blocks by page. Page arrays are
' addressed by matching a 16-bit address, stored as low byte then high byte, against each page's
' PageStartAddress through GetEepRomTopPage, which the block walkers and flag readers all rely on.
' Each mapping from plan kind to EEPROM type, simuke index, size or group count branches first on
' IniFileData.location. Read_Job expects a tree node to be selected, and it fills tResult,
' tProgress and tMyInfo.tModelProperty for other code to read.
Option Strict Off
Option Explicit On

Partial Module Mod_Top

    ''' <summary>
    ''' Finds the page that follows the band block whose top page is curBandBlockTopPage. It follows
    ''' the last leader address to the band-specific data, reads an event count there, and uses it
    ''' to find a page offset and then a block-count byte. Example: the band-specific data starts at
    ''' page 10, its position byte is 3, and the count byte at page 13 is 242. The result is then 10
    ''' + 3 + (242 - 240) + 1 = 16. The function has no error handler, so bad indexes raise to the
    ''' caller.
    ''' </summary>
    Public Function GetNextBandBlockTopPage(
                                                ByVal curBandBlockTopPage As Integer,
                                                ByVal tDstEep() As T_EEPROM_DATA
                                            ) As Integer
        Dim num_of_leader As Integer
        Dim num_of_band_events As Integer
        Dim top_page_of_band_specific_data As Integer
        Dim EEPAdr_of_band_specific_data As UShort
        Dim band_specific_pos As Byte
        Dim num_band_block_event_blocks As Byte

        Dim band_specific_page_offset As Byte


        ' Byte 0 of the band block's top page holds the number of two-byte leader entries that
        ' follow it.
        num_of_leader = tDstEep(curBandBlockTopPage).data(0)

        ' Reads the last leader entry with the low byte first. With 2 leaders, this is data(3) +
        ' data(4) * 256. A leader count of 0 gives index -1 and raises.
        EEPAdr_of_band_specific_data = _
            tDstEep(curBandBlockTopPage).data((2 + (num_of_leader - 1) * 2)) * 256 + _
                tDstEep(curBandBlockTopPage).data(1 + (num_of_leader - 1) * 2)

        top_page_of_band_specific_data = _
            GetEepRomTopPage(EEPAdr_of_band_specific_data, tDstEep)


        ' Byte 13 of the band-specific top page is the event count, and the position byte sits
        ' right after that many bytes.
        num_of_band_events = tDstEep(top_page_of_band_specific_data).data(13)

        ' The byte index 13 + events can run past one 32-byte page, so it is split into a page
        ' offset and an in-page index. Example: 25 events gives 38, which is page offset 1, byte
        ' 6.
        band_specific_page_offset = (13 + num_of_band_events) \ 32
        band_specific_pos = tDstEep( _
                          top_page_of_band_specific_data + band_specific_page_offset).data( _
                                        (13 + num_of_band_events) Mod 32)

        ' band_specific_pos is a page offset from the band-specific top page, and byte 0 of that
        ' page is the block-count byte.
        num_band_block_event_blocks = tDstEep( _
                                      top_page_of_band_specific_data + band_specific_pos).data(0)

        ' Subtracting 240 (&HF0) removes the same offset that setCustomGroupData adds to its page
        ' count in byte 0. The final +1 steps past the last page of the block.
        GetNextBandBlockTopPage = _
            top_page_of_band_specific_data + band_specific_pos + (num_band_block_event_blocks - 240) + 1

    End Function

    ''' <summary>
    ''' Returns the byte size of band block bbIndex (0, 1 or 2) from the address table on page 0.
    ''' The block's extent comes from GetNextBandBlockTopPage.
    ''' </summary>
    Private Function getBandBlockSizeFor3BandBlock(
                                                       ByVal bbIndex As Integer,
                                                       ByVal tEep() As T_EEPROM_DATA
                                                   ) As Integer
        Dim bbEnd As Integer
        Dim bbStart As Integer

        Dim BandBlockTopAddress As UShort
        Dim offset As Integer
        offset = 2 * bbIndex
        'Offset goes like, BandBlock1=0, BandBlock2 = 2, BandBlock3=4
        BandBlockTopAddress = tEep(0).data(1 + offset) + tEep(0).data(2 + offset) * 256
        ' Both page numbers come from the same tEep array, so their difference is a count of
        ' pages. An address that no page matches gives _INVALID here and feeds straight into the
        ' walk.
        bbStart = GetEepRomTopPage(BandBlockTopAddress, tEep)
        bbEnd = GetNextBandBlockTopPage(bbStart, tEep)

        ' Removes 4 * 2 pages and counts 32 bytes per page. Example: start 4 and end 20 give (16 -
        ' 8) * 32 = 256.
        getBandBlockSizeFor3BandBlock = (bbEnd - bbStart - (4 * 2)) * 32

    End Function

    ''' <summary>
    ''' Maps a channel plan kind to an E_EEPTYPE code for the configured location. Any combination
    ''' not listed, including any plan in a location outside the four cases, leaves the result at 0.
    ''' </summary>
    Private Function getEepTypeFromCHPlanKindIndex( _
                                                        ByVal eIndex As E_CH_PLAN_KIND_INDEX _
                                                    ) As Byte
        On Error GoTo ERR_

        Dim fnRtn As Byte = 0

        ' The sets differ by location. USA lists six plan kinds, Europe eight, Japan ten, and
        ' China only JB_V1.
        Select Case IniFileData.location
            Case E_LOCATION.JAPAN
                Select Case eIndex
                    Case E_CH_PLAN_KIND_INDEX.JB_V1
                        fnRtn = E_EEPTYPE.E_TYPE01
                    Case E_CH_PLAN_KIND_INDEX.JB_V2
                        fnRtn = E_EEPTYPE.E_TYPE21
                    Case E_CH_PLAN_KIND_INDEX.J34B_V1
                        fnRtn = E_EEPTYPE.E_TYPE02
                    Case E_CH_PLAN_KIND_INDEX.JAB_V2
                        fnRtn = E_EEPTYPE.E_TYPE20
                    Case E_CH_PLAN_KIND_INDEX.WL_V2
                        fnRtn = E_EEPTYPE.E_TYPE17
                    Case E_CH_PLAN_KIND_INDEX.WM_V2
                        fnRtn = E_EEPTYPE.E_TYPE18
                    Case E_CH_PLAN_KIND_INDEX.WH_V2
                        fnRtn = E_EEPTYPE.E_TYPE19
                    Case E_CH_PLAN_KIND_INDEX.J1_2G_V2
                        fnRtn = E_EEPTYPE.E_TYPE22
                    Case E_CH_PLAN_KIND_INDEX.WL_WM_WH_V3
                        fnRtn = E_EEPTYPE.E_TYPE31
                    Case E_CH_PLAN_KIND_INDEX.WH_JB_J1_2G_V3
                        fnRtn = E_EEPTYPE.E_TYPE32
                End Select
            Case E_LOCATION.USA
                Select Case eIndex
                    Case E_CH_PLAN_KIND_INDEX.JB_V1
                        fnRtn = E_EEPTYPE.E_TYPE04
                    Case E_CH_PLAN_KIND_INDEX.J34B_V1
                        fnRtn = E_EEPTYPE.E_TYPE05
                    Case E_CH_PLAN_KIND_INDEX.JB_V2
                        fnRtn = E_EEPTYPE.E_TYPE06
                    Case E_CH_PLAN_KIND_INDEX.JAB_V2
                        fnRtn = E_EEPTYPE.E_TYPE23
                    Case E_CH_PLAN_KIND_INDEX.WL_V2
                        fnRtn = E_EEPTYPE.E_TYPE24
                    Case E_CH_PLAN_KIND_INDEX.WM_V2
                        fnRtn = E_EEPTYPE.E_TYPE25
                End Select
            Case E_LOCATION.EUROPE
                Select Case eIndex
                    Case E_CH_PLAN_KIND_INDEX.JB_V1
                        fnRtn = E_EEPTYPE.E_TYPE07
                    Case E_CH_PLAN_KIND_INDEX.J34B_V1
                        fnRtn = E_EEPTYPE.E_TYPE08
                    Case E_CH_PLAN_KIND_INDEX.JB_V2
                        fnRtn = E_EEPTYPE.E_TYPE09
                    Case E_CH_PLAN_KIND_INDEX.JAB_V2
                        fnRtn = E_EEPTYPE.E_TYPE10
                    Case E_CH_PLAN_KIND_INDEX.WL_V2
                        fnRtn = E_EEPTYPE.E_TYPE26
                    Case E_CH_PLAN_KIND_INDEX.WM_V2
                        fnRtn = E_EEPTYPE.E_TYPE27
                    Case E_CH_PLAN_KIND_INDEX.WH_V2
                        fnRtn = E_EEPTYPE.E_TYPE28
                    Case E_CH_PLAN_KIND_INDEX.J1_2G_V2
                        fnRtn = E_EEPTYPE.E_TYPE29
                End Select
            Case E_LOCATION.CHINA
                Select Case eIndex
                    Case E_CH_PLAN_KIND_INDEX.JB_V1
                        fnRtn = E_EEPTYPE.E_TYPE33
                End Select
        End Select

        getEepTypeFromCHPlanKindIndex = fnRtn
        Exit Function

ERR_:
        ' Errors give the same 0 that an unlisted combination gives, so callers cannot tell the
        ' two apart.
        getEepTypeFromCHPlanKindIndex = 0

    End Function

    ''' <summary>
    ''' Maps a channel plan kind to the E_SIMUKE_INDEX used to index tMyInfo.tDest. Unlisted
    ''' combinations and errors both give NONE.
    ''' </summary>
    Private Function getSimukeIndexFromCHPlanKindIndex( _
                                                            ByVal eIndex As E_CH_PLAN_KIND_INDEX _
                                                        ) As E_SIMUKE_INDEX
        On Error GoTo ERR_

        Dim fnRtn As E_SIMUKE_INDEX = E_SIMUKE_INDEX.NONE

        ' In Japan every JB/J34B/JAB plan collapses to JAB, and the two V3 kinds map to their
        ' combined indexes.
        Select Case IniFileData.location
            Case E_LOCATION.JAPAN
                Select Case eIndex
                    Case E_CH_PLAN_KIND_INDEX.WL_V2
                        fnRtn = E_SIMUKE_INDEX.WL
                    Case E_CH_PLAN_KIND_INDEX.WM_V2
                        fnRtn = E_SIMUKE_INDEX.WM
                    Case E_CH_PLAN_KIND_INDEX.WH_V2
                        fnRtn = E_SIMUKE_INDEX.WH
                    Case E_CH_PLAN_KIND_INDEX.JB_V1, _
                         E_CH_PLAN_KIND_INDEX.J34B_V1, _
                         E_CH_PLAN_KIND_INDEX.JB_V2, _
                         E_CH_PLAN_KIND_INDEX.JAB_V2
                        fnRtn = E_SIMUKE_INDEX.JAB
                    Case E_CH_PLAN_KIND_INDEX.J1_2G_V2
                        fnRtn = E_SIMUKE_INDEX.J1_2G
                    Case E_CH_PLAN_KIND_INDEX.WL_WM_WH_V3
                        fnRtn = E_SIMUKE_INDEX.WL_WM_WH
                    Case E_CH_PLAN_KIND_INDEX.WH_JB_J1_2G_V3
                        fnRtn = E_SIMUKE_INDEX.WH_B_J1_2G
                End Select
            ' USA pairs each V1 or V2 plan with a second plan on the same index. For example,
            ' JB_V1 and JAB_V2 both map to WL.
            Case E_LOCATION.USA
                Select Case eIndex
                    Case E_CH_PLAN_KIND_INDEX.JB_V1, _
                         E_CH_PLAN_KIND_INDEX.JAB_V2
                        fnRtn = E_SIMUKE_INDEX.WL
                    Case E_CH_PLAN_KIND_INDEX.J34B_V1, _
                         E_CH_PLAN_KIND_INDEX.WL_V2
                        fnRtn = E_SIMUKE_INDEX.WM
                    Case E_CH_PLAN_KIND_INDEX.JB_V2, _
                         E_CH_PLAN_KIND_INDEX.WM_V2
                        fnRtn = E_SIMUKE_INDEX.WH
                End Select
            Case E_LOCATION.EUROPE
                Select Case eIndex
                    Case E_CH_PLAN_KIND_INDEX.JB_V1, _
                         E_CH_PLAN_KIND_INDEX.WL_V2
                        fnRtn = E_SIMUKE_INDEX.WL
                    Case E_CH_PLAN_KIND_INDEX.J34B_V1, _
                         E_CH_PLAN_KIND_INDEX.WM_V2
                        fnRtn = E_SIMUKE_INDEX.WM
                    Case E_CH_PLAN_KIND_INDEX.JB_V2, _
                         E_CH_PLAN_KIND_INDEX.WH_V2
                        fnRtn = E_SIMUKE_INDEX.WH
                    Case E_CH_PLAN_KIND_INDEX.JAB_V2, _
                         E_CH_PLAN_KIND_INDEX.J1_2G_V2
                        fnRtn = E_SIMUKE_INDEX.JAB
                End Select
            Case E_LOCATION.CHINA
                Select Case eIndex
                    Case E_CH_PLAN_KIND_INDEX.JB_V1
                        fnRtn = E_SIMUKE_INDEX.WL
                End Select
        End Select

        getSimukeIndexFromCHPlanKindIndex = fnRtn
        Exit Function

ERR_:
        getSimukeIndexFromCHPlanKindIndex = E_SIMUKE_INDEX.NONE

    End Function

    ''' <summary>
    ''' Counts the channel frequencies of custom group gpIndex for model modelIndex. Counting stops
    ''' at the first 65535 entry. Example: usFreq {100, 200, 65535, ...} gives 2. With no 65535
    ''' entry, the result is the array's full length.
    ''' </summary>
    Private Function getCustomGpEnabledChNum( _
                                                ByVal modelIndex As Integer, _
                                                ByVal gpIndex As Integer _
                                            ) As Integer
        On Error GoTo ERR_

        Dim i As Integer
        Dim fnRtn As Integer = 0

        ' A disabled group leaves by Exit Function before the function name is assigned, so the
        ' caller receives the Integer default of 0.
        If tMyInfo.tDest(modelIndex).tUpdate.tCS_GPCH(gpIndex).gpEnabled = E_TF_FLAG._FALSE Then
            fnRtn = E_TF_FLAG._FALSE
            Exit Function
        End If

        For i = 0 To UBound(tMyInfo.tDest(modelIndex).tUpdate.tCS_GPCH(gpIndex).usFreq)
            If tMyInfo.tDest(modelIndex).tUpdate.tCS_GPCH(gpIndex).usFreq(i) = 65535 Then
                Exit For
            End If
            fnRtn += 1
        Next

        getCustomGpEnabledChNum = fnRtn
        Exit Function

ERR_:
        getCustomGpEnabledChNum = 0

    End Function

    ''' <summary>
    ''' Encodes one custom group into the pages of tAryEepRom(eIndex), starting at the page that
    ''' tGp.topAdr matches and writing tGp.pageSize bytes. Bytes 0 to 11 form a header on the first
    ''' page. The bytes after that hold each frequency as a two-byte offset from topFreq, low byte
    ''' first, then &amp;HFF filler. Any error leaves the pages partly written, with no report.
    ''' </summary>
    Private Sub setCustomGroupData( _
                                        ByVal simukeIndex As E_SIMUKE_INDEX, _
                                        ByVal eIndex As E_CH_PLAN_KIND_INDEX, _
                                        ByVal cgIndex As Integer, _
                                        ByVal tGp As T_CHPLAN_GP_INFO, _
                                        ByVal topFreq As UShort _
                                    )
        On Error GoTo ERR_

        Dim i As Integer
        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim num As Integer
        Dim freq As UShort
        Dim strCustomGpNo As String = ""

        Dim currntEepRomTopPage As Integer

        currntEepRomTopPage = GetEepRomTopPage( _
                                                    tGp.topAdr, _
                                                    tAryEepRom(eIndex).tEepRom _
                                              )

        ' An address that no page matches leaves every page untouched.
        If currntEepRomTopPage = E_TF_FLAG._INVALID Then
            Exit Sub
        End If

        Dim eepRomPage As Integer = currntEepRomTopPage


        ' i counts bytes across the whole group, and eepRomPage and i Mod 32 turn it into a page
        ' and an in-page index.
        For i = 0 To tGp.pageSize - 1

            Select Case i

                Case 0
                    ' Stores the page count minus one plus &HF0. Example: a pageSize of 96 gives 3
                    ' - 1 + 240 = 242.
                    tAryEepRom(eIndex).tEepRom(eepRomPage).data(i) = CShort((tGp.pageSize \ 32) - 1 + &HF0)
                    ' The group number is one-based and two digits wide, so cgIndex 4 gives "05".
                    ' Bytes 2 and 3 store the character codes of these digits.
                    strCustomGpNo = (cgIndex + 1).ToString("D2")
                Case 1
                    tAryEepRom(eIndex).tEepRom(eepRomPage).data(i) = CShort(&H43)
                Case 2
                    tAryEepRom(eIndex).tEepRom(eepRomPage).data(i) = CShort(Asc(Mid(strCustomGpNo, 1, 1)))
                Case 3
                    tAryEepRom(eIndex).tEepRom(eepRomPage).data(i) = CShort(Asc(Mid(strCustomGpNo, 2, 1)))
                Case 4
                    tAryEepRom(eIndex).tEepRom(eepRomPage).data(i) = CShort(&H20)
                Case 5
                    tAryEepRom(eIndex).tEepRom(eepRomPage).data(i) = CShort(&H0)
                Case 6
                    tAryEepRom(eIndex).tEepRom(eepRomPage).data(i) = CShort(&H2C)
                Case 7
                    tAryEepRom(eIndex).tEepRom(eepRomPage).data(i) = CShort(&H2)
                Case 8
                    ' num is read here, at byte 8, before the frequency loop uses it to decide
                    ' when to stop writing pairs.
                    num = getCustomGpEnabledChNum(simukeIndex, cgIndex)
                    tAryEepRom(eIndex).tEepRom(eepRomPage).data(i) = CShort(num)
                ' Bytes 9 to 11 are zeroed, and the frequency area starts at byte 12.
                Case 9 To 11
                    tAryEepRom(eIndex).tEepRom(eepRomPage).data(i) = 0

                Case Else
                    ' k is a small state machine. At 0 it writes the low byte, at 1 the high byte,
                    ' and at 2 filler. freq keeps the value read in state 0 for use in state 1.
                    Select Case k

                        Case 0
                            freq = tMyInfo.tDest(simukeIndex).tUpdate.tCS_GPCH(cgIndex).usFreq(j)
                            ' Example: freq 1234 and topFreq 1000 give an offset of 234, so this
                            ' byte is 234 and the next one is 0.
                            tAryEepRom(eIndex).tEepRom(eepRomPage).data(i Mod 32) = CShort((freq - topFreq) Mod 256)
                            k = 1
                        Case 1
                            tAryEepRom(eIndex).tEepRom(eepRomPage).data(i Mod 32) = CShort((freq - topFreq) \ 256)
                            j = j + 1
                            ' After the num-th pair is written, every remaining byte up to
                            ' pageSize becomes &HFF.
                            If num = j Then
                                k = 2
                            Else
                                k = 0
                            End If
                        Case 2
                            tAryEepRom(eIndex).tEepRom(eepRomPage).data(i Mod 32) = &HFF
                    End Select

                    ' The next page is used only after byte 31 of the current one has been
                    ' written, so the header bytes (i < 12) always land on the first page.
                    If i Mod 32 = 31 Then
                        eepRomPage = eepRomPage + 1
                    End If

            End Select
        Next

        Exit Sub

ERR_:

    End Sub

    ''' <summary>
    ''' ROM イメージからの CustomSetting の ReadJob
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>OK: Return TRUE</remarks>
    ''' <remarks>NG: Return FALSE</remarks>
    Public Function Read_Job() As Boolean
        ' Reads the EEPROM of the device behind the selected tree node into EepromData_Read. It
        ' returns True only when every step of the USB or Ethernet sequence succeeds. tResult(0)
        ' records OK, OK_CUSTOM_NONE or NG for the device. Any error, or a plan kind with no size,
        ' jumps to ERR_ and returns False.
        On Error GoTo ERR_

        Dim r As Boolean
        Dim bolOpen As Boolean
        ' A single device is read, so progress runs over one target, and totalStep is 100 / 1.
        Dim targetNum As Integer = 1

        Dim parentNodeIndex As Integer
        Dim childNodeIndex As Integer
        Dim indexCOM As Integer
        Dim eepromKind As Integer
        Dim i As Integer

        Dim strMessage As String
        Dim strCount As String
        Dim strDevice As String

        Dim portNum As Integer


        Read_Job = False
        r = False
        bolOpen = False

        '-----ProgressBarコントロールの初期化-----
        Call ControlProgressValue(0)
        tProgress.operation = E_PROGRESS.OPE_READ
        tProgress.totalNum = targetNum
        tProgress.totalStep = 100 / tProgress.totalNum

        '-----リードの為の情報獲得-----
        parentNodeIndex = tMyInfo.tTopSetting.selectedNode.Parent.Index
        childNodeIndex = tMyInfo.tTopSetting.selectedNode.Index
        indexCOM = tTreeView.tParent(parentNodeIndex).tChild(childNodeIndex).comIndex

        ' tResult is reset to a single entry, and every path below that reaches a device writes
        ' entry 0.
        ReDim tResult(0)

        '--------------------------------------------------------------------------------------------------------
        ' USBリードする場合
        '--------------------------------------------------------------------------------------------------------
        '※既にドキュメントを選択するか、新規作成されていて呼ばれる前提の処理
        Select Case tTreeView.tParent(parentNodeIndex).tChild(childNodeIndex).comType
            Case E_COMTYPE.USB
                ' The image size depends on both the plan kind and IniFileData.location.
                eepromKind = getEepSizeFromChPlanKindIndex( _
                                                                tTreeView.tParent(parentNodeIndex).tChild(childNodeIndex).chPlanType _
                                                          )

                ' E_EEPSIZE.SIZE_NONE means this region and plan kind have no known size, and the read ends with
                ' False.
                If eepromKind = E_EEPSIZE.SIZE_NONE Then
                    GoTo ERR_
                End If

                '-----ReadするためのEeprom格納領域初期化-----
                ReDim EepromData_Read(eepromKind)

                ' Each page gets its device address by adding whole page widths to a base that
                ' depends on the size: one base for 1K and 2K, another for 4K. GetEepRomTopPage
                ' later finds pages by these addresses, so they must match what the device
                ' reports.
                For i = 0 To UBound(EepromData_Read)
                    EepromData_Read(i).Initialize()

                    Select Case eepromKind

                        Case E_EEPSIZE.SIZE1K, E_EEPSIZE.SIZE2K
                            EepromData_Read(i).PageStartAddress = EEP_CNT_PAGE_NUM_0512 + EEPROM_PAGE_SIZE * i

                        Case E_EEPSIZE.SIZE4K
                            EepromData_Read(i).PageStartAddress = EEP_CNT_PAGE_NUM_1536 + EEPROM_PAGE_SIZE * i

                        Case Else
                            GoTo ERR_

                    End Select
                Next

                '-----リード-----
                tProgress.currentNum = 0
                '「Now reading custom setting... （\ReceivingDataBackup-Custom setting.vb, #40）」
                strMessage = FROM_LANGUAGE("Now reading custom setting.... ") & vbNewLine
                '「( 1 / 1 )」
                strCount = "( " & targetNum.ToString("D") & " / " & targetNum.ToString("D") & " )" & vbCrLf
                strDevice = tMyInfo.tComUSB(indexCOM).strModelKind & "(" & _
                            tMyInfo.tComUSB(indexCOM).strCOMName & ")"

                ControlLabel_ProgressBar(strMessage & strCount & strDevice)

                ' Opening the port, reading, and any failure each record an NG result.
                ' CloseComPort below runs on every USB path that gets this far.
                If OpenComPort(tMyInfo.tComUSB(indexCOM).strCOMName) = True Then

                    '-----USBリード-----
                    If SubReadChannelPlan( _
                                            EepromData_Read, _
                                            tMyInfo.tComUSB(indexCOM).modelTypeIndex _
                                         ) = True Then
                        ' The node indexes and simuke index are stored only after a successful
                        ' read, and getResultCustomFlagFromEepRead depends on that simuke index.
                        tMyInfo.tModelProperty.parentIndex = parentNodeIndex
                        tMyInfo.tModelProperty.childIndex = childNodeIndex
                        tMyInfo.tModelProperty.simukeIndex = tTreeView.parentNodeIndexTable(parentNodeIndex)

                        r = True
                        ' Succeeds with OK or OK_CUSTOM_NONE, depending on whether the image just
                        ' read carries custom flags.
                        tResult(0).result = getResultCustomFlagFromEepRead(tMyInfo.tModelProperty.simukeIndex)
                        tResult(0).device = strDevice

                    Else
                        tResult(0).result = E_RESULT.NG
                        tResult(0).device = strDevice
                    End If
                Else
                    tResult(0).result = E_RESULT.NG
                    tResult(0).device = strDevice
                End If

                Call CloseComPort()

                '--------------------------------------------------------------------------------------------------------
                ' Etherリードする場合
                '--------------------------------------------------------------------------------------------------------
                '※既にドキュメントを選択するか、新規作成されていて呼ばれる前提の処理
                '※ev3のポートを開く処理はソケット通信を開いた時点で確立しているため、必要なし
            Case E_COMTYPE.ETHERNET


                'ソケット通信を開いたかどうかのフラグを用意する
                bolOpen = False

                '-----Readする為のEeprom格納領域初期化-----
                eepromKind = getEepSizeFromChPlanKindIndex(tTreeView.tParent(parentNodeIndex).tChild(childNodeIndex).chPlanType)

                If eepromKind = E_EEPSIZE.SIZE_NONE Then
                    GoTo ERR_
                End If

                '-----ReadするためのEeprom格納領域初期化-----
                ReDim EepromData_Read(eepromKind)

                ' This is the same page-address setup as the USB branch, because the Ethernet read
                ' fills the same EepromData_Read array.
                For i = 0 To UBound(EepromData_Read)
                    EepromData_Read(i).Initialize()

                    Select Case eepromKind

                        Case E_EEPSIZE.SIZE1K, E_EEPSIZE.SIZE2K
                            EepromData_Read(i).PageStartAddress = EEP_CNT_PAGE_NUM_0512 + EEPROM_PAGE_SIZE * i

                        Case E_EEPSIZE.SIZE4K
                            EepromData_Read(i).PageStartAddress = EEP_CNT_PAGE_NUM_1536 + EEPROM_PAGE_SIZE * i

                        Case Else
                            GoTo ERR_

                    End Select
                Next
                '-----リード-----
                tProgress.currentNum = 0
                '「Now reading custom setting... （\ReceivingDataBackup-Custom setting.vb, #40）」
                strMessage = FROM_LANGUAGE("Now reading custom setting.... ") & vbNewLine
                '「( 1 / 1 )」
                strCount = "( " & targetNum.ToString("D") & " / " & targetNum.ToString("D") & " )" & vbCrLf
                strDevice = tMyInfo.tComEther(indexCOM).strModelKind & "(" & _
                            tMyInfo.tComEther(indexCOM).strIP & ")"

                ControlLabel_ProgressBar(strMessage & strCount & strDevice)


                'ポートを用意する
                Select Case tMyInfo.tComEther(indexCOM).modelTypeIndex
                    ' A model not listed here leaves portNum at its Integer default of 0 for the
                    ' connect call.
                    Case E_MODEL_TYPE_INDEX.DWR_R01D
                        portNum = TCP_BOOT_R01D_DEST_PORT
                    Case E_MODEL_TYPE_INDEX.DWR_R02D
                        portNum = TCP_BOOT_R02D_DEST_PORT
                    Case E_MODEL_TYPE_INDEX.DWR_R02DN
                        portNum = TCP_BOOT_R02DN_DEST_PORT
                    Case E_MODEL_TYPE_INDEX.DWR_P01DN_ETHER
                        portNum = TCP_BOOT_P01DN_DEST_PORT
                End Select

                'EV3の箱にソケット通信で接続する
                If ConnectTarget(tMyInfo.tComEther(indexCOM).ipAdr, portNum) = True Then

                    ' bolOpen is set as soon as the socket connects, so the socket is disconnected
                    ' both below and in ERR_, even if a later step fails.
                    bolOpen = True
                    'リードジョブに入る命令を送る
                    If BootEntryJob(tMyInfo.tComEther(indexCOM).ipAdr, portNum) = True Then

                        'リード
                        If Read_Ch_Plan_Ether(EepromData_Read) = True Then

                            'リードジョブ終了命令を送るRebootJobを呼ぶ
                            If RebootJob() = True Then

                                ' The Ethernet sequence is connect, boot entry, read, then reboot.
                                ' Model properties and the result are recorded only when all four
                                ' return True.
                                tMyInfo.tModelProperty.parentIndex = parentNodeIndex
                                tMyInfo.tModelProperty.childIndex = childNodeIndex
                                tMyInfo.tModelProperty.simukeIndex = tTreeView.parentNodeIndexTable(parentNodeIndex)

                                r = True
                                tResult(0).result = getResultCustomFlagFromEepRead(tMyInfo.tModelProperty.simukeIndex)
                                tResult(0).device = strDevice
                            Else

                                tResult(0).result = E_RESULT.NG
                                tResult(0).device = strDevice

                            End If
                        Else
                            tResult(0).result = E_RESULT.NG
                            tResult(0).device = strDevice
                        End If
                    Else
                        tResult(0).result = E_RESULT.NG
                        tResult(0).device = strDevice

                    End If

                Else
                    tResult(0).result = E_RESULT.NG
                    tResult(0).device = strDevice

                End If

                'ソケット通信を開いたのなら閉じる処理を行う
                If bolOpen = True Then
                    ' Every other outcome, including a failed connect, skips the disconnect
                    ' because no socket is open.
                    Call DisconnectTarget()
                End If

        End Select

        ' A comType other than USB or ETHERNET reaches this line with r still False.
        Read_Job = r

        Exit Function
ERR_:
        ' Cleanup here calls CloseComPort whichever connection type was in use, and disconnects
        ' only when a socket was opened.
        Call CloseComPort()
        If bolOpen = True Then
            Call DisconnectTarget()
        End If
        Read_Job = False

    End Function

    ''' <summary>
    ''' Classifies the image in EepromData_Read as OK when custom settings are flagged, and
    ''' OK_CUSTOM_NONE otherwise. Japanese V3 images keep one flag per band block. Every other case
    ''' reads a single flag at byte &amp;HE of page 3.
    ''' </summary>
    Private Function getResultCustomFlagFromEepRead( _
                                                        ByVal eSimukeIndex As E_SIMUKE_INDEX _
                                                    ) As E_RESULT
        Dim bolExists As Boolean
        Dim bytAry() As Byte
        Dim fnRtn As E_RESULT
        Dim i As Integer

        Select Case IniFileData.location
            Case E_LOCATION.JAPAN
                Select Case eSimukeIndex
                    Case E_SIMUKE_INDEX.WL_WM_WH, _
                         E_SIMUKE_INDEX.WH_B_J1_2G
                        ' bytAry gets one flag per band block. Any single ENABLE flag is enough
                        ' for OK.
                        Call GetCustomFlagFromEepRead_V3(bytAry)

                        For i = 0 To UBound(bytAry)
                            If bytAry(i) = E_TF_ENABLE.ENABLE Then
                                fnRtn = E_RESULT.OK
                                bolExists = E_TF_FLAG._TRUE
                                Exit For
                            End If
                        Next
                        ' An image with no band blocks gives an empty array, so the loop never
                        ' runs and the result is OK_CUSTOM_NONE.
                        If bolExists = E_TF_FLAG._FALSE Then
                            fnRtn = E_RESULT.OK_CUSTOM_NONE
                        End If
                    Case Else
                        ' This single-flag check repeats unchanged for the other Japanese simuke
                        ' indexes and for USA, Europe and China.
                        Dim flag As Short = EepromData_Read(3).data(&HE)
                        If flag = E_TF_FLAG._TRUE Then
                            fnRtn = E_RESULT.OK
                        Else
                            fnRtn = E_RESULT.OK_CUSTOM_NONE
                        End If
                End Select
            Case E_LOCATION.USA
                Dim flag As Short = EepromData_Read(3).data(&HE)
                If flag = E_TF_FLAG._TRUE Then
                    fnRtn = E_RESULT.OK
                Else
                    fnRtn = E_RESULT.OK_CUSTOM_NONE
                End If
            Case E_LOCATION.EUROPE
                Dim flag As Short = EepromData_Read(3).data(&HE)
                If flag = E_TF_FLAG._TRUE Then
                    fnRtn = E_RESULT.OK
                Else
                    fnRtn = E_RESULT.OK_CUSTOM_NONE
                End If
            Case E_LOCATION.CHINA
                Dim flag As Short = EepromData_Read(3).data(&HE)
                If flag = E_TF_FLAG._TRUE Then
                    fnRtn = E_RESULT.OK
                Else
                    fnRtn = E_RESULT.OK_CUSTOM_NONE
                End If
        End Select
        ' A location outside the four cases leaves fnRtn at the enum default.
        getResultCustomFlagFromEepRead = fnRtn

    End Function

    ''' <summary>
    ''' Fills pCustomFlag with one byte per band block of EepromData_Read. It uses the block count
    ''' and the low-then-high address table on page 0, the same layout getBandBlockSizeFor3BandBlock
    ''' reads.
    ''' </summary>
    Public Sub GetCustomFlagFromEepRead_V3( _
                                                ByRef pCustomFlag() As Byte _
                                          )
        Dim i As Integer
        Dim bytBandBlockNum As Byte

        ' Page 0 byte 0 is the band block count, so a count of 0 yields an empty array.
        bytBandBlockNum = EepromData_Read(0).data(0)

        'ポインタにBRACNH BandBlock1*BandBlock2*BandBlock3*3の数
        'つまり、フラグが存在している数をBRACNHFULLから読んで
        'それをpCustomFlag配列に入っている数 = 現在有効なBRACNH数と一致させる
        ReDim pCustomFlag(bytBandBlockNum - 1)

        Dim usAddress As UShort
        Dim BandBlockTopPage As Integer

        For i = 0 To UBound(pCustomFlag)
            ' Block i's address sits in bytes 1 + 2i (low) and 2 + 2i (high). For i = 1 that is
            ' data(3) + data(4) * 256.
            usAddress = EepromData_Read(0).data(1 + 2 * i) + EepromData_Read(0).data(2 + 2 * i) * 256
            BandBlockTopPage = GetEepRomTopPage(usAddress, EepromData_Read) 'JAC_CUSTOMBLOCK
            ' The flag is byte 14 of the fourth page of the block. An address with no matching
            ' page is not checked before this index is used.
            pCustomFlag(i) = EepromData_Read(BandBlockTopPage + 3).data(14)
        Next

    End Sub

    ''' <summary>
    ''' Maps a plan kind to an E_EEPSIZE value in two steps. It first chooses a size class 1, 2 or 3
    ''' for the location, then converts that class to SIZE1K, SIZE2K or SIZE4K. Read_Job uses the
    ''' result both as a page-array bound and to choose the base address.
    ''' </summary>
    Private Function getEepSizeFromChPlanKindIndex( _
                                                        ByVal eIndex As E_CH_PLAN_KIND_INDEX _
                                                    ) As Integer
        Dim eepromKind As Integer = 0
        Dim chKind As Integer = 0
        On Error GoTo ERR_

        Select Case IniFileData.location
            Case E_LOCATION.JAPAN
                Select Case eIndex
                    Case E_CH_PLAN_KIND_INDEX.JB_V1, _
                         E_CH_PLAN_KIND_INDEX.J34B_V1
                        chKind = 1
                    Case E_CH_PLAN_KIND_INDEX.JB_V2, _
                         E_CH_PLAN_KIND_INDEX.JAB_V2, _
                         E_CH_PLAN_KIND_INDEX.WL_V2, _
                         E_CH_PLAN_KIND_INDEX.WM_V2, _
                         E_CH_PLAN_KIND_INDEX.WH_V2, _
                         E_CH_PLAN_KIND_INDEX.J1_2G_V2
                        chKind = 2
                    Case E_CH_PLAN_KIND_INDEX.WL_WM_WH_V3, _
                         E_CH_PLAN_KIND_INDEX.WH_JB_J1_2G_V3
                        chKind = 3
                End Select

            Case E_LOCATION.USA
                Select Case eIndex
                    Case E_CH_PLAN_KIND_INDEX.JB_V1, _
                         E_CH_PLAN_KIND_INDEX.J34B_V1, _
                         E_CH_PLAN_KIND_INDEX.JB_V2
                        chKind = 1
                    Case E_CH_PLAN_KIND_INDEX.JAB_V2, _
                         E_CH_PLAN_KIND_INDEX.WL_V2, _
                         E_CH_PLAN_KIND_INDEX.WM_V2
                        chKind = 2
                End Select

            Case E_LOCATION.EUROPE
                Select Case eIndex
                    Case E_CH_PLAN_KIND_INDEX.JB_V1, _
                         E_CH_PLAN_KIND_INDEX.J34B_V1, _
                         E_CH_PLAN_KIND_INDEX.JB_V2, _
                         E_CH_PLAN_KIND_INDEX.JAB_V2
                        chKind = 1
                    Case E_CH_PLAN_KIND_INDEX.WL_V2, _
                         E_CH_PLAN_KIND_INDEX.WM_V2, _
                         E_CH_PLAN_KIND_INDEX.WH_V2, _
                         E_CH_PLAN_KIND_INDEX.J1_2G_V2
                        chKind = 2
                End Select

            Case E_LOCATION.CHINA
                Select Case eIndex
                    Case E_CH_PLAN_KIND_INDEX.JB_V1
                        chKind = 2
                End Select

        End Select

        ' An unlisted plan kind or location leaves chKind at 0, so eepromKind stays 0. SIZE_NONE
        ' is returned only from the error handler.
        Select Case chKind
            Case 1
                eepromKind = E_EEPSIZE.SIZE1K '1K version
            Case 2
                eepromKind = E_EEPSIZE.SIZE2K '2K version
            Case 3
                eepromKind = E_EEPSIZE.SIZE4K '4K version
        End Select

        getEepSizeFromChPlanKindIndex = eepromKind
        Exit Function

ERR_:
        getEepSizeFromChPlanKindIndex = E_EEPSIZE.SIZE_NONE

    End Function

    ''' <summary>
    ''' Resets the label for destIndex to its LD_Table text, then appends "*" when
    ''' CheckSrcFileAbleToWrite reports _FALSE for bytAry. Each call starts from the table text, so
    ''' repeated calls never stack asterisks.
    ''' </summary>
    Sub Add_Remove_Asterisk(ByVal locationIndex As Byte, _
                            ByVal destIndex As Byte, _
                            ByVal bytAry() As Byte)
        With Form_Top
            Select Case destIndex
                Case E_DEST.DEST1
                    .Lbl_Dest1.Text = LD_Table(locationIndex, destIndex)
                Case E_DEST.DEST2
                    .Lbl_Dest2.Text = LD_Table(locationIndex, destIndex)
                Case E_DEST.DEST3
                    .Lbl_Dest3.Text = LD_Table(locationIndex, destIndex)
                Case E_DEST.DEST4
                    .Lbl_Dest4.Text = LD_Table(locationIndex, destIndex)
                Case E_DEST.DEST5
                    .Lbl_Dest5.Text = LD_Table(locationIndex, destIndex)
            End Select

            ' The check runs even when destIndex matches no label, and in that case no text
            ' changes.
            If CheckSrcFileAbleToWrite(bytAry, destIndex) = E_TF_FLAG._FALSE Then

                Select Case destIndex
                    Case E_DEST.DEST1
                        .Lbl_Dest1.Text = .Lbl_Dest1.Text & "*"
                    Case E_DEST.DEST2
                        .Lbl_Dest2.Text = .Lbl_Dest2.Text & "*"
                    Case E_DEST.DEST3
                        .Lbl_Dest3.Text = .Lbl_Dest3.Text & "*"
                    Case E_DEST.DEST4
                        .Lbl_Dest4.Text = .Lbl_Dest4.Text & "*"
                    Case E_DEST.DEST5
                        .Lbl_Dest5.Text = .Lbl_Dest5.Text & "*"
                End Select

            End If
        End With
    End Sub

    ''' <summary>
    ''' Restores the label for destIndex to its plain LD_Table text. This removes any "*" that
    ''' Add_Remove_Asterisk added.
    ''' </summary>
    Sub Remove_Asterisk(ByVal locationIndex As Byte, ByVal destIndex As Integer)

        With Form_Top
            Select Case destIndex
                Case E_DEST.DEST1
                    .Lbl_Dest1.Text = LD_Table(locationIndex, destIndex)
                Case E_DEST.DEST2
                    .Lbl_Dest2.Text = LD_Table(locationIndex, destIndex)
                Case E_DEST.DEST3
                    .Lbl_Dest3.Text = LD_Table(locationIndex, destIndex)
                Case E_DEST.DEST4
                    .Lbl_Dest4.Text = LD_Table(locationIndex, destIndex)
                Case E_DEST.DEST5
                    .Lbl_Dest5.Text = LD_Table(locationIndex, destIndex)
            End Select

        End With
    End Sub

    ''' <summary>
    ''' Returns the index of the first page whose PageStartAddress equals destAdr, or _INVALID when
    ''' no page matches. Example: pages starting at 512, 544 and 576 give index 2 for address 576.
    ''' </summary>
    Public Function GetEepRomTopPage( _
                                        ByVal destAdr As UShort, _
                                        ByVal tEep() As T_EEPROM_DATA _
                                    ) As Integer
        On Error GoTo ERR_

        Dim i As Integer
        Dim fnRtn As Integer = E_TF_FLAG._INVALID

        ' This is a linear scan from page 0, so a duplicated start address always resolves to its
        ' lowest index.
        For i = 0 To UBound(tEep)
            If destAdr = tEep(i).PageStartAddress Then
                fnRtn = i
                Exit For
            End If
        Next

        GetEepRomTopPage = fnRtn
        Exit Function

ERR_:
        GetEepRomTopPage = E_TF_FLAG._INVALID

    End Function

    '2012/10/9 書き込み可能な カスタムグループ数の取得
    Public Function GetAbleToWriteCustomGroupNum(ByVal eChpIndex As E_CH_PLAN_KIND_INDEX) As Integer
        ' Plans that getEepSizeFromChPlanKindIndex maps to SIZE1K in each location take their
        ' limit from eeprom_v1, indexed by plan kind. Every other plan, and every China plan,
        ' allows 12. A location outside the four cases returns 0.
        Dim r As Integer
        Select Case IniFileData.location
            Case E_LOCATION.JAPAN
                Select Case eChpIndex
                    Case E_CH_PLAN_KIND_INDEX.JB_V1, _
                         E_CH_PLAN_KIND_INDEX.J34B_V1
                        r = tMyInfo.eeprom_v1(eChpIndex).maxGroupNum
                    Case Else
                        r = 12
                End Select

            Case E_LOCATION.USA
                Select Case eChpIndex
                    Case E_CH_PLAN_KIND_INDEX.JB_V1, _
                         E_CH_PLAN_KIND_INDEX.J34B_V1, _
                         E_CH_PLAN_KIND_INDEX.JB_V2
                        r = tMyInfo.eeprom_v1(eChpIndex).maxGroupNum
                    Case Else
                        r = 12
                End Select

            Case E_LOCATION.EUROPE
                Select Case eChpIndex
                    Case E_CH_PLAN_KIND_INDEX.JB_V1, _
                         E_CH_PLAN_KIND_INDEX.J34B_V1, _
                         E_CH_PLAN_KIND_INDEX.JB_V2, _
                         E_CH_PLAN_KIND_INDEX.JAB_V2
                        r = tMyInfo.eeprom_v1(eChpIndex).maxGroupNum
                    Case Else
                        r = 12
                End Select

            Case E_LOCATION.CHINA
                r = 12

        End Select

        GetAbleToWriteCustomGroupNum = r
    End Function

    Public Sub DrawLine_Top()
        Dim p As Pen
        p = New Pen(Color.Black, 1)

        With Form_Top
            Using g As Graphics = .CreateGraphics
                ' Draws a one-pixel black line at y = 423 from x = 0 to 737 on Form_Top. Drawing
                ' made through CreateGraphics is not kept when the form repaints.
                g.DrawLine(p, 0, 423, 737, 423)
            End Using
        End With

        p.Dispose()
    End Sub

End Module
