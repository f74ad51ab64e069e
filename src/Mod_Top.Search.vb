' Finds attached devices over USB serial ports and Ethernet, keeps those whose destination and
' MELMELOR version pass the checks, and shows them in the form's tree view. Search_Job drives the
' run: it probes each COM port, then broadcasts UDP detect requests on each network interface and
' connects by TCP to the devices found on the interface with the most replies, moving the progress
' bar through a USB range and then an Ethernet range. SoftJob copies the accepted devices into
' tMyInfo, ordered by port number or IP and then by destination index, and GetSortIndex merges the
' two lists into one display order. Devices rejected for their version are collected in
' Mod_Top.tResult, and GetSimukeIndexFromStrDest and Check_Destination_Ether read destination
' codes according to IniFileData.location.
Imports System.Net

Partial Module Mod_Top


    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' 機器を検索し、リスト表示する処理
    ''' </summary>
    ''' <returns>
    ''' 処理結果 True：正常終了　False：異常終了
    ''' </returns>
    ''' <remarks></remarks>
    ''' ----------------------------------------------------------------------------
    Public Function Search_Job() As Boolean
        ' Any runtime error jumps to the handler at the end, which returns False and skips every
        ' tree view, tMyInfo and tResult update that had not yet run.
        On Error GoTo ErrorHandler

        Dim strResult As String                 '編集エリア表示用文字列格納変数
        Dim response As Boolean                 '処理結果格納変数

        Dim comRet As Boolean                   '関数戻り値格納変数
        Dim retEthernetGetNIC As Integer        '関数戻り値格納変数

        Dim retGetComPort As Integer            '関数戻り値格納変数
        Dim intComCnt As Integer

        Dim intLoop As Integer
        Dim intLoop1 As Integer

        Dim byDest As Byte
        Dim byModelCode As Byte
        Dim byTmp() As Byte

        Dim trComUsb() As T_COM_USB
        Dim trComEther() As Mod_Define.T_COM_ETHER = Nothing

        Dim intUsbDeviceNo As Integer = 0
        Dim intEthernetDeviceNo As Integer = 0

        Dim modelTypeIndex As E_MODEL_TYPE_INDEX    '機種種別のインデックス値

        Dim ptDetectRet() As Integer
        Dim modelIndex As Integer                   'ループインデックス
        Dim strDest As String
        Dim strModelKind As String
        Dim strMelmelorVersion As String

        Dim tPcIp() As Mod_Ethernet.T_IP_INFO
        Dim tBroadCastIp() As System.Net.IPAddress

        Dim tDetectNum() As Integer
        Dim MaxNum As Integer
        Dim MaxNumIndex As Integer

        Dim intNicNum As Integer
        Dim breakRet As Boolean
        ' Stays True unless a detected device answers NAK or fails the MELMELOR version check; it
        ' becomes the function's return value.
        Dim NullOK As Boolean
        Dim tSort() As T_SORT

        '■初期化
        trComUsb = Nothing
        ReDim ptDetectRet(0)
        intComCnt = 0
        strResult = ""
        strDest = ""
        tPcIp = New Mod_Ethernet.T_IP_INFO(0) {}
        tBroadCastIp = Nothing
        tDetectNum = Nothing
        MaxNumIndex = 0
        strMelmelorVersion = ""
        strModelKind = ""

        byDest = 0
        byModelCode = 0

        ReDim byTmp(7)
        NullOK = True

        tSort = Nothing

        Mod_ProgressBar.ControlProgressValue(0)

        ' tResult starts with one empty slot. Each rejected device is written into the last slot,
        ' and the array then grows by one, so an empty slot always trails the list until the trim
        ' near the end.
        ReDim Mod_Top.tResult(0)

        Dim mf As Form_Top = Form_Top

        ' ■ USB 検索
        ' ::関数を呼ぶ
        '対象のポートの個数を取得する
        retGetComPort = Mod_SerialPort.GetComportNum(trComUsb)
        '　ポートがあれば、そのポートを開く
        If retGetComPort Then

            For intLoop = 0 To retGetComPort - 1

                ' modelTypeIndex picks the model's entries for the destination and version checks
                ' below and for the model name in the NG label.
                modelTypeIndex = trComUsb(intLoop).modelTypeIndex

                If Mod_SerialPort.OpenComPort(trComUsb(intLoop).strCOMName) Then

                    ' A port counts only if both the destination read and its check succeed.
                    ' Otherwise it is skipped without an NG entry and without changing NullOK.
                    If Mod_SerialPort.GetDestination(modelTypeIndex, ptDetectRet) Then
                        If Mod_SerialPort.CheckDestination(modelTypeIndex, trComUsb(intLoop).strCOMName, ptDetectRet, strDest) Then

                            ' Only NAK and OK are handled, so any other reply leaves the port
                            ' undetected with no NG entry.
                            Select Case Mod_SerialPort.GetMELMELORVersion_USB(modelTypeIndex, strMelmelorVersion)

                                Case E_RET_USB.NAK
                                    ' The NG label is the model's table name followed by the port
                                    ' in brackets, e.g. the name and "(COM3)".
                                    strModelKind = ModelKindNameTable(modelTypeIndex) & _
                                                    "(" & trComUsb(intLoop).strCOMName & ")"
                                    Mod_Top.tResult(UBound(Mod_Top.tResult)).result = E_CHK_RET.NG
                                    Mod_Top.tResult(UBound(Mod_Top.tResult)).device = strModelKind
                                    ReDim Preserve Mod_Top.tResult(UBound(Mod_Top.tResult) + 1)
                                    NullOK = False

                                Case E_RET_USB.OK
                                    If Mod_SerialPort.CheckMELMELORVersion(modelTypeIndex, strMelmelorVersion) = True Then
                                        ' useFlg is what SoftJob uses to pick entries later, and
                                        ' intUsbDeviceNo must count exactly the flagged entries
                                        ' because SoftJob sizes its arrays from it.
                                        trComUsb(intLoop).strDest = strDest
                                        ' ■宛先区分インデックス数値の格納
                                        trComUsb(intLoop).simukeIndex = Mod_Top.GetSimukeIndexFromStrDest(strDest)
                                        ' ■検知フラグON
                                        trComUsb(intLoop).useFlg = True
                                        intUsbDeviceNo += 1
                                    Else
                                        strModelKind = ModelKindNameTable(modelTypeIndex) & _
                                                       "(" & trComUsb(intLoop).strCOMName & ")"
                                        Mod_Top.tResult(UBound(Mod_Top.tResult)).result = E_CHK_RET.NG
                                        Mod_Top.tResult(UBound(Mod_Top.tResult)).device = strModelKind
                                        ReDim Preserve Mod_Top.tResult(UBound(Mod_Top.tResult) + 1)
                                        NullOK = False
                                    End If

                            End Select

                        End If
                    End If

                End If
                ' Runs for every port, including one that failed to open, so the next iteration
                ' starts with no port held.
                Mod_SerialPort.CloseComPort()

                ' Splits the USB range evenly over the ports. With 4 ports, finishing the third
                ' port sets the bar to three quarters of SEARCH_USB_MAX_VAL.
                Mod_ProgressBar.ControlProgressValue(CInt((intLoop + 1) * (SEARCH_USB_MAX_VAL / retGetComPort)))

            Next

        Else

            ' With no ports the bar jumps straight to the end of the USB range, so the Ethernet
            ' progress below starts from the same point either way.
            Mod_ProgressBar.ControlProgressValue(Mod_Top.SEARCH_USB_MAX_VAL)

        End If


        ' ■ Ethernet 検索

        ' ::関数を呼ぶ
        intNicNum = Mod_Ethernet.GetNetworkInterface(tPcIp)
        If intNicNum Then

            '初期化
            Call Mod_Ethernet.InitTmpIP(intNicNum)

            ' One broadcast address and one detect count per tPcIp entry, filled by index in the
            ' loops below.
            ReDim tBroadCastIp(UBound(tPcIp))
            ReDim tDetectNum(UBound(tPcIp))          '2010-09-04

            For intLoop = 0 To UBound(tPcIp)
                ' ■ブロードキャストアドレスの取得
                Mod_Ethernet.GetBroadCastAddress(tPcIp(intLoop), tBroadCastIp(intLoop))
            Next

            intComCnt = 0

            '10 NIC未対応
            For intLoop = 0 To intNicNum - 1

                ' GetDWRNum is zeroed and NicIndex set before this NIC's requests, and GetDWRNum
                ' is read after them as this NIC's detected count.
                GetDWRNum = 0

                NicIndex = intLoop
                ' ■自動検知
                ' ::検知モードに入る
                For intLoop1 = 0 To DETECT_DEVICE_NUM - 1

                    ' The detect broadcast is repeated DETECT_DEVICE_NUM times per NIC, and its
                    ' return value is not checked.
                    comRet = Mod_CommandEthernet.CmdUdpDetectDevice(tBroadCastIp(intLoop), 1, Mod_CommandEthernet.RcvData_Ether)

                    ' Ethernet progress is added on top of SEARCH_USB_MAX_VAL. With 2 NICs and a
                    ' DETECT_DEVICE_NUM of 3 there are 6 sends, and the third send sets the bar to
                    ' the USB maximum plus half of SEARCH_ETHER_MAX_VAL.
                    Mod_ProgressBar.ControlProgressValue(CInt((intComCnt + 1) / (DETECT_DEVICE_NUM * intNicNum) * SEARCH_ETHER_MAX_VAL + SEARCH_USB_MAX_VAL))
                    intComCnt = intComCnt + 1

                Next

                tDetectNum(intLoop) = GetDWRNum
                ' Shrinks this NIC's tmpIp array by one element, dropping its last slot.
                ReDim Preserve Mod_Top.tNic(intLoop).tmpIp(UBound(Mod_Top.tNic(intLoop).tmpIp) - 1)

            Next

            ' Picks the NIC with the most detected devices. The strict > keeps the earlier NIC on
            ' a tie, so counts {2, 5, 5} give MaxNumIndex 1. Devices seen only on other NICs are
            ' not connected to.
            For intLoop = 0 To intNicNum - 1
                If tDetectNum(intLoop) > MaxNum Then
                    MaxNum = tDetectNum(intLoop)
                    MaxNumIndex = intLoop
                End If
            Next

            ' trComEther is indexed the same way as that NIC's tmpIp, so slot n describes address
            ' n. Rejected slots keep useFlg False and are skipped by SoftJob.
            ReDim trComEther(MaxNum - 1)

            For intLoop = 0 To tDetectNum(MaxNumIndex) - 1

                ' breakRet records that the TCP connection opened, so DisconnectTarget runs only
                ' for connected targets, whatever the later checks return.
                breakRet = False
                If Mod_CommandEthernet.CmdUdpConnectionRequest(tNic(MaxNumIndex).tmpIp(intLoop), 1, Mod_CommandEthernet.RcvData_Ether) Then
                    If Mod_Ethernet.ConnectTarget(tNic(MaxNumIndex).tmpIp(intLoop), TCP_APL_DEST_PORT) Then
                        breakRet = True
                        ' 宛先の設定
                        If Mod_CommandEthernet.CmdDestinationCode(0, byDest) Then
                            ' 宛先チェック
                            If Mod_Top.Check_Destination_Ether(byDest) Then

                                ' 機種コード
                                If Mod_CommandEthernet.CmdModelCode(0, byModelCode) Then
                                    ' Converts the device's model byte into the same model index
                                    ' the USB path uses, so both paths share the version table and
                                    ' NG labels.
                                    modelTypeIndex = Mod_Ethernet.GetModelTypeIndexFromByteCode(byModelCode)

                                    If Mod_CommandEthernet.CmdSystemVersion(0, strMelmelorVersion) Then
                                        If (Mod_SerialPort.CheckMELMELORVersion(modelTypeIndex, strMelmelorVersion)) Then

                                            trComEther(intLoop).ipAdr = tNic(MaxNumIndex).tmpIp(intLoop)
                                            ' comIndex is the running count of accepted Ethernet
                                            ' devices, so it counts 0, 1, 2… over accepted devices
                                            ' only and can differ from the slot index.
                                            trComEther(intLoop).comIndex = intEthernetDeviceNo
                                            Mod_Ethernet.SetComEther(trComEther(intLoop), byDest, byModelCode)
                                            ' ■検知フラグON
                                            trComEther(intLoop).useFlg = True

                                            intEthernetDeviceNo += 1
                                        Else
                                            ' The NG label uses the device's IP text in place of a
                                            ' COM name.
                                            strModelKind = ModelKindNameTable(modelTypeIndex) & _
                                                "(" & Mod_Ethernet.GetStringIpAddressFromIpAddress(tNic(MaxNumIndex).tmpIp(intLoop)) & ")"
                                            Mod_Top.tResult(UBound(Mod_Top.tResult)).result = E_CHK_RET.NG
                                            Mod_Top.tResult(UBound(Mod_Top.tResult)).device = strModelKind
                                            ReDim Preserve Mod_Top.tResult(UBound(Mod_Top.tResult) + 1)
                                            NullOK = False
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    End If
                End If

                If breakRet = True Then
                    Mod_Ethernet.DisconnectTarget()
                End If

            Next
        End If


        '■ treeViewに書き込み
        If 0 < intEthernetDeviceNo Or 0 < intUsbDeviceNo Then

            ' ユニットが検知されれば、前回の表示を消去する
            mf.TreeView1.Nodes.Clear()
            'セットアップユニットパラメータの情報表示を初期化
            Clear_disp_treeView_Info()
            'ツリー情報の初期化
            Clear_treeview_info()

            ' SoftJob is given the accepted count for that interface type and fills the matching
            ' tMyInfo array.
            If 0 < intUsbDeviceNo Then
                ' USB検知結果を分別して格納
                SoftJob(E_COMTYPE.USB, trComUsb, trComEther, intUsbDeviceNo)
            End If
            If 0 < intEthernetDeviceNo Then
                ' イーサ検知結果を分別して格納
                SoftJob(E_COMTYPE.ETHERNET, trComUsb, trComEther, intEthernetDeviceNo)
            End If

            If 0 < intUsbDeviceNo Or 0 < intEthernetDeviceNo Then
                ' When only one interface type found devices, its array is already sorted by
                ' SoftJob and is added in that order.
                If 0 = intUsbDeviceNo Then
                    For intLoop = 0 To UBound(tMyInfo.tComEther)
                        Add_TreeView(mf.TreeView1, tMyInfo.tComUSB, tMyInfo.tComEther, intLoop, E_COMTYPE.ETHERNET)
                    Next intLoop
                ElseIf 0 = intEthernetDeviceNo Then
                    For intLoop = 0 To UBound(tMyInfo.tComUSB)
                        Add_TreeView(mf.TreeView1, tMyInfo.tComUSB, tMyInfo.tComEther, intLoop, E_COMTYPE.USB)
                    Next intLoop
                Else
                    ' The upper bound here equals the total count minus one. With 2 USB and 3
                    ' Ethernet devices it is 1 + 2 + 1 = 4, giving 5 slots, one per device.
                    ReDim tSort(UBound(tMyInfo.tComUSB) + UBound(tMyInfo.tComEther) + 1)
                    ' GetSortIndex depends on both arrays being already sorted by SoftJob.
                    Call Mod_Top.GetSortIndex(tMyInfo.tComUSB, tMyInfo.tComEther, tSort)

                    For intLoop = 0 To UBound(tSort)
                        Select Case (tSort(intLoop).type)
                            Case Mod_Top.E_COMTYPE.USB
                                Add_TreeView(mf.TreeView1, tMyInfo.tComUSB, tMyInfo.tComEther, tSort(intLoop).index, E_COMTYPE.USB)
                            Case Mod_Top.E_COMTYPE.ETHERNET
                                Add_TreeView(mf.TreeView1, tMyInfo.tComUSB, tMyInfo.tComEther, tSort(intLoop).index, E_COMTYPE.ETHERNET)
                        End Select
                    Next intLoop
                End If

            End If

            ' Font, button and info updates run after all nodes exist, so they see the complete
            ' tree.
            Update_TreeViewFont_All(mf.TreeView1)
            ' ■ 書き込み　消去ボタン　　Enabled更新
            Update_Enabled_BtnWrite_and_BtnErase()
            ' ■ 書き込み　消去の内容表示　Enabled更新
            Update_Enabled_Write_and_Erase_Info()

            mf.TreeView1.ExpandAll()

        Else

            ' ユニットが見つからない場合、前回の表示を消去する
            mf.TreeView1.Nodes.Clear()
            'セットアップユニットパラメータの情報表示を初期化
            Clear_disp_treeView_Info()
            'ツリー情報の初期化
            Clear_treeview_info()

            ' ■ 書き込み　消去ボタン　　Enabled更新
            Update_Enabled_BtnWrite_and_BtnErase()
            ' ■ 書き込み　消去の内容表示　Enabled更新
            Update_Enabled_Write_and_Erase_Info()


        End If

        ' Clears the interface type that found nothing, so tMyInfo holds no entries from an
        ' earlier search.
        If intUsbDeviceNo = 0 Then
            tMyInfo.tComUSB = Nothing
        End If
        If intEthernetDeviceNo = 0 Then
            tMyInfo.tComEther = Nothing
        End If

        mf = Nothing

        ' Drops the trailing empty slot. Two rejected devices give UBound 2, trimmed to 1. With
        ' none, UBound is 0 and the single empty element stays.
        If UBound(Mod_Top.tResult) <> 0 Then
            ReDim Preserve Mod_Top.tResult(UBound(Mod_Top.tResult) - 1)
        End If

        Return NullOK

ErrorHandler:
        Return False

    End Function


    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' List内操作処理
    ''' </summary>
    ''' <param name="comType">インターフェース種別 1:USB 2:Ethernet</param>
    ''' <param name="tComUsb">USB検知データ格納情報</param>
    ''' <param name="tComEther">Ethernet検知データ格納情報</param>
    ''' <param name="aryLength">配列要素数</param>
    ''' <remarks></remarks>
    ''' <history>
    '''   Log.001 2022.03.18
    '''     システム再起動まで毎回(MELMELOR)の機器が変わる順番を固定する
    ''' </history>
    ''' ----------------------------------------------------------------------------
    Public Sub SoftJob(ByVal comType As E_COMTYPE, _
                       ByVal tComUsb() As T_COM_USB, _
                       ByVal tComEther() As Mod_Define.T_COM_ETHER, _
                       ByVal aryLength As Integer)

        ' Errors end the sub through the empty handler, possibly leaving the tMyInfo array only
        ' partly filled.
        On Error GoTo ErrorHandler

        Select Case comType

            Case Mod_Top.E_COMTYPE.USB
                ReDim tMyInfo.tComUSB(aryLength - 1)

                Dim flagLog() As Boolean
                Dim intMin As E_SIMUKE_INDEX
                Dim intIndex As Integer
                Dim strSortCom() As Integer
                Dim tSwapComInfo() As Mod_Define.T_COM_USB
                Dim intUsedLogCom() As Integer

                ReDim strSortCom(aryLength - 1)
                ReDim tSwapComInfo(aryLength - 1)
                ReDim flagLog(aryLength - 1)
                ReDim intUsedLogCom(aryLength - 1)

                Dim intUsedLogComCnt As Integer = 0
                ' Collects the indexes of flagged entries. aryLength must equal the number of
                ' flagged entries, or an index goes out of range and the handler ends the sub.
                For intLoop1 As Integer = 0 To UBound(tComUsb)
                    If tComUsb(intLoop1).useFlg Then
                        intUsedLogCom(intUsedLogComCnt) = intLoop1
                        intUsedLogComCnt += 1
                    End If
                Next intLoop1
                For intLoop1 As Integer = 0 To aryLength - 1
                    'COM番号を数値に変換する
                    strSortCom(intLoop1) = CInt(Replace(tComUsb(intUsedLogCom(intLoop1)).strCOMName, "COM", ""))
                Next
                'COM番号の昇順に並び替え
                Array.Sort(strSortCom)

                'COM番号との紐付け
                For intLoop2 As Integer = 0 To aryLength - 1
                    ' Matches each sorted number back to its entry, so tSwapComInfo is in
                    ' ascending COM order.
                    For intLoop3 As Integer = 0 To aryLength - 1
                        If strSortCom(intLoop2) = CInt(Replace(tComUsb(intUsedLogCom(intLoop3)).strCOMName, "COM", "")) Then
                            tSwapComInfo(intLoop2) = tComUsb(intUsedLogCom(intLoop3))
                            Exit For
                        End If
                    Next
                Next

                '　ソートフラグの初期化
                For intLoop4 As Integer = 0 To aryLength - 1
                    ' flagLog marks entries not yet placed in the output.
                    flagLog(intLoop4) = True
                Next
                '　並び替え処理
                '　宛先順に並び替え
                For intLoop5 As Integer = 0 To aryLength - 1
                    intMin = E_SIMUKE_INDEX.NONE
                    For intLoop6 As Integer = 0 To aryLength - 1
                        'フラグがTrueかつ、ソート中で最小の値が次の値より大きければ入れ替える
                        If flagLog(intLoop6) AndAlso intMin > tSwapComInfo(intLoop6).simukeIndex Then
                            intMin = tSwapComInfo(intLoop6).simukeIndex
                            intIndex = intLoop6
                        End If
                    Next
                    tMyInfo.tComUSB(intLoop5) = tSwapComInfo(intIndex)
                    flagLog(intIndex) = False
                Next

            Case Mod_Top.E_COMTYPE.ETHERNET

                ' The Ethernet branch follows the USB steps, with the IPv4 address as the first
                ' sort key in place of the COM number.
                ReDim tMyInfo.tComEther(aryLength - 1)

                Dim ip() As ULong
                Dim flagLog() As Boolean
                Dim intMin As E_SIMUKE_INDEX
                Dim intIndex As Integer
                Dim byIp() As Byte
                Dim intIpInt() As ULong
                Dim tSwapComInfo() As Mod_Define.T_COM_ETHER
                Dim intUsedLogCom() As Integer

                ReDim ip(aryLength - 1)
                ReDim intIpInt(aryLength - 1)
                ReDim tSwapComInfo(aryLength - 1)
                ReDim flagLog(aryLength - 1)
                ReDim intUsedLogCom(aryLength - 1)

                Dim intUsedLogComCnt As Integer = 0
                For intLoop1 As Integer = 0 To UBound(tComEther)
                    If tComEther(intLoop1).useFlg Then
                        intUsedLogCom(intUsedLogComCnt) = intLoop1
                        intUsedLogComCnt += 1
                    End If
                Next intLoop1

                For intLoop1 As Integer = 0 To aryLength - 1
                    byIp = tComEther(intUsedLogCom(intLoop1)).ipAdr.GetAddressBytes
                    ' Packs the four address bytes into one number with the first byte most
                    ' significant. Bytes 1, 2, 3, 4 give 16777216 + 131072 + 768 + 4 = 16909060,
                    ' so numeric order matches address order.
                    ip(intLoop1) = CType((CType(byIp(0), Decimal) * 16777216) + (CType(byIp(1), Decimal) * 65536) + (CType(byIp(2), Decimal) * 256) + CType(byIp(3), Decimal), System.UInt64)
                Next

                Array.Sort(ip)

                For intLoop2 As Integer = 0 To aryLength - 1

                    ' Recomputes each entry's number and takes the first entry matching the sorted
                    ' value, placing entries in ascending address order.
                    For intLoop3 As Integer = 0 To aryLength - 1
                        byIp = tComEther(intUsedLogCom(intLoop3)).ipAdr.GetAddressBytes
                        intIpInt(intLoop3) = CType((CType(byIp(0), Decimal) * 16777216) + (CType(byIp(1), Decimal) * 65536) + (CType(byIp(2), Decimal) * 256) + CType(byIp(3), Decimal), System.UInt64)

                        If ip(intLoop2) = intIpInt(intLoop3) Then
                            tSwapComInfo(intLoop2) = tComEther(intUsedLogCom(intLoop3))
                            Exit For
                        End If
                    Next
                Next

                For intLoop4 As Integer = 0 To aryLength - 1
                    flagLog(intLoop4) = True
                Next

                ' Same stable selection by simukeIndex as the USB branch, so ties stay in address
                ' order.
                For intLoop5 As Integer = 0 To aryLength - 1
                    intMin = E_SIMUKE_INDEX.NONE
                    For intLoop6 As Integer = 0 To aryLength - 1
                        If flagLog(intLoop6) AndAlso intMin > tSwapComInfo(intLoop6).simukeIndex Then
                            intMin = tSwapComInfo(intLoop6).simukeIndex
                            intIndex = intLoop6
                        End If
                    Next
                    tMyInfo.tComEther(intLoop5) = tSwapComInfo(intIndex)
                    flagLog(intIndex) = False
                Next


        End Select

        Exit Sub


' The handler is empty, so an error simply ends the sub.
ErrorHandler:

    End Sub

    ''' <summary>
    ''' Merges the sorted USB and Ethernet lists into one order by simukeIndex, writing each slot's
    ''' interface type and index into ptSortIndex. The caller must size ptSortIndex to the total
    ''' device count.
    ''' </summary>
    Public Sub GetSortIndex(ByVal tComUsb() As T_COM_USB, ByVal tComEther() As Mod_Define.T_COM_ETHER, ByRef ptSortIndex() As T_SORT)
        Dim flagLogUsb() As Boolean
        Dim flagLogEther() As Boolean
        ReDim flagLogUsb(UBound(tComUsb))
        ReDim flagLogEther(UBound(tComEther))

        Dim intLoop As Integer
        Dim intLoop1 As Integer
        Dim intMin As E_SIMUKE_INDEX
        Dim intIndex As Integer
        Dim intIndexEther As Integer

        Dim eType As E_COMTYPE

        For intLoop = 0 To UBound(tComUsb)
            flagLogUsb(intLoop) = True
        Next
        For intLoop = 0 To UBound(tComEther)
            flagLogEther(intLoop) = True
        Next

        For intLoop = 0 To UBound(ptSortIndex)
            intMin = E_SIMUKE_INDEX.NONE
            ' Takes the first unplaced USB entry below NONE and jumps out. Because SoftJob sorted
            ' the list, that entry has the lowest remaining value.
            For intLoop1 = 0 To UBound(tComUsb)
                If flagLogUsb(intLoop1) AndAlso intMin > tComUsb(intLoop1).simukeIndex Then
                    intMin = tComUsb(intLoop1).simukeIndex
                    intIndex = intLoop1
                    eType = E_COMTYPE.USB
                    GoTo 10
                End If
            Next

10:
            ' The Ethernet candidate must be strictly below the USB one, so a tie goes to USB.
            For intLoop1 = 0 To UBound(tComEther)
                If flagLogEther(intLoop1) AndAlso intMin > tComEther(intLoop1).simukeIndex Then
                    intMin = tComEther(intLoop1).simukeIndex
                    intIndexEther = intLoop1
                    eType = E_COMTYPE.ETHERNET
                    GoTo 20
                End If
            Next


            '最小値を決定し、eTypeを返却

20:
            ' With USB values 0 and 2 and one Ethernet value 1, the slots come out as USB 0,
            ' Ethernet 0, USB 1.
            Select Case eType

                Case E_COMTYPE.USB
                    ptSortIndex(intLoop).type = E_COMTYPE.USB
                    ptSortIndex(intLoop).index = intIndex
                    flagLogUsb(intIndex) = False
                Case E_COMTYPE.ETHERNET
                    ptSortIndex(intLoop).type = E_COMTYPE.ETHERNET
                    ptSortIndex(intLoop).index = intIndexEther
                    flagLogEther(intIndexEther) = False

            End Select

        Next

    End Sub
    ''' <summary>
    ''' 文字列で表現されているDestから、自身の保有DestIndexへのキャストを行う関数
    ''' </summary>
    ''' <param name="strDest">引数</param>
    ''' <returns>変換されたindex値</returns>
    ''' <remarks></remarks>
    Public Function GetSimukeIndexFromStrDest(ByVal strDest As String) As E_SIMUKE_INDEX

        ' Errors, an unknown location and an unlisted string all yield NONE.
        On Error GoTo ErrorHandler

        Dim destIndex As E_SIMUKE_INDEX = E_SIMUKE_INDEX.NONE

        ' The same destination string can mean different things per location, so the table is
        ' chosen by IniFileData.location first.
        Select Case IniFileData.location

            Case E_LOCATION.JAPAN
                Select Case strDest

                    Case "WL"
                        destIndex = E_SIMUKE_INDEX.WL
                    Case "WM"
                        destIndex = E_SIMUKE_INDEX.WM
                    Case "WH"
                        destIndex = E_SIMUKE_INDEX.WH
                    ' Several strings map to one index, so they sort and display as the same
                    ' destination.
                    Case "JAB", "JB", "J34B"
                        destIndex = E_SIMUKE_INDEX.JAB
                    Case "1.2G"
                        destIndex = E_SIMUKE_INDEX.J1_2G
                    Case "WL/WM/WH"
                        destIndex = E_SIMUKE_INDEX.WL_WM_WH
                    Case "WH/B/1.2G"
                        destIndex = E_SIMUKE_INDEX.WH_B_J1_2G

                End Select

            Case E_LOCATION.USA

                Select Case strDest

                    ' For this location, four codes each fall into each of the WL, WM and WH
                    ' groups.
                    Case "U1424", "U1416", "U1820", "U2224"
                        destIndex = E_SIMUKE_INDEX.WL
                    Case "U3040", "U3032", "U3436", "U3840"
                        destIndex = E_SIMUKE_INDEX.WM
                    Case "U4250", "U4244", "U4648", "U5051"
                        destIndex = E_SIMUKE_INDEX.WH

                End Select

            Case E_LOCATION.EUROPE

                Select Case strDest

                    Case "CE3338"
                        destIndex = E_SIMUKE_INDEX.WL
                    Case "CE4248"
                        destIndex = E_SIMUKE_INDEX.WM
                    Case "CE5157"
                        destIndex = E_SIMUKE_INDEX.WH
                    Case "CE62", "CE65", "CE67", "CE6267"     'CE6267は非公開
                        destIndex = E_SIMUKE_INDEX.JAB

                End Select

            Case E_LOCATION.CHINA

                Select Case strDest

                    Case "CN2935"
                        destIndex = E_SIMUKE_INDEX.WL

                End Select

        End Select

        Return destIndex

ErrorHandler:
        Return E_SIMUKE_INDEX.NONE

    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' 飛び先の種類を取得する
    ''' </summary>
    ''' <returns>飛び先の種類 True：対応している機種　False：対応してない機種</returns>
    ''' <remarks></remarks>
    ''' ----------------------------------------------------------------------------
    Public Function Check_Destination_Ether(ByVal destCode As Byte) As Boolean
        On Error GoTo ErrorHandler

        Dim retBool As Boolean = False

        ' The Japan branch compares literal byte values, while the other locations compare against
        ' E_DIR_MODULE members; an unlisted location returns False.
        Select Case (IniFileData.location)

            Case E_LOCATION.JAPAN
                Select Case destCode
                    Case 3, 6, 101, 105, 110, 114, 115, 116

                        retBool = True

                    Case Else
                        retBool = False
                End Select

            Case E_LOCATION.USA
                Select Case destCode
                    Case E_DIR_MODULE.WL_SIMU, _
                         E_DIR_MODULE.WM_SIMU, _
                         E_DIR_MODULE.WH_SIMU
                        retBool = True

                    Case Else
                        retBool = False
                End Select

            Case E_LOCATION.EUROPE

                Select Case destCode
                    Case E_DIR_MODULE.WL_CE, _
                         E_DIR_MODULE.WM_CE, _
                         E_DIR_MODULE.WH_CE, _
                         E_DIR_MODULE.JAB_CE
                        retBool = True

                    Case Else
                        retBool = False
                End Select

            Case E_LOCATION.CHINA
                Select Case destCode
                    Case E_DIR_MODULE.WL_CHASER
                        retBool = True

                    Case Else
                        retBool = False
                End Select

        End Select

        Return retBool

ErrorHandler:
        Return False

    End Function

End Module
