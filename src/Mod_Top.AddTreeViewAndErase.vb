' Builds the device tree shown in a TreeView and erases the custom channel settings on every
' listed device, reporting a result for each. Add_TreeView is called once per device. It uses the
' shared tDispTreeViewInfo table and the TreeViewParentIndex counter to decide whether to create a
' root node for the device's simuke index or to add a child under an existing root, then calls
' make_treeview_info to record what was added. Erase_Job handles the tMyInfo USB devices first and
' the Ethernet devices second. For each device, getResourseType and getEepType turn the model and
' destination into a resource type and an EEPROM size, and that resource is loaded into the shared
' EepromData_Erase buffer and written once the destination is reconfirmed. Results go into tResult
' and progress goes into tProgress and the progress label; the function returns False if any
' device cleared flg or a runtime error was raised.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Module Mod_Top

    '-------------------------------------------------------
    ' ツリー構成に必要な情報を格納する変数
    '-------------------------------------------------------

    ' 実行結果メッセージ
    '----------------------------------------------------------------------------------------
    ' 関数名    ：Add_TreeView
    '----------------------------------------------------------------------------------------
    Public Sub Add_TreeView(ByRef obj As System.Windows.Forms.TreeView, _
                            ByVal tComUsb() As T_COM_USB, _
                            ByVal tComEther() As T_COM_ETHER, _
                            ByVal comIndex As Integer, _
                            ByVal comType As E_COMTYPE)

        ' Adds one device to the tree. The device's simuke index, not its destination text, picks
        ' the root node. The first device seen for an index creates a root at position
        ' TreeViewParentIndex and advances that counter, and every later device with the same
        ' index is added as a child under the stored parentIndex. Nodes.Add appends at the end, so
        ' TreeViewParentIndex must equal obj.Nodes.Count whenever a root is added. If the tree is
        ' cleared without also clearing bMakeChild and the counter, obj.Nodes(nParentIndex) names
        ' the wrong node or goes out of range.
        Dim simukeIndex As E_SIMUKE_INDEX                               '仕向けインデックス（tDispTreeViewInfoの配列に基づく）
        Dim nParentIndex As Integer                                     'parent index
        Dim dest As String = ""

        ' ツリーに親が追加されて居るか
        Select Case IniFileData.location
            ' The four location branches differ only in how the root label is formed from dest. A
            ' location that matches none of them adds no node and records nothing.
            Case LOCATION_INDEX.COM_EAST
                '東日本エリアの場合
                Select Case comType
                    ' Device fields are read from whichever array comType names, so comIndex only
                    ' has to be in range for that array; the other array is not read.
                    Case E_COMTYPE.USB 'USB
                        dest = tComUsb(comIndex).strDest

                        ' simuke indexの取得
                        simukeIndex = tComUsb(comIndex).simukeIndex

                    Case E_COMTYPE.ETHERNET 'Ether
                        dest = tComEther(comIndex).strDest

                        ' simuke indexの取得
                        simukeIndex = tComEther(comIndex).simukeIndex
                End Select

                ' Example: with TreeViewParentIndex at 0, the first device whose simukeIndex is 2
                ' takes the False branch. It gets parentIndex 0, moves the counter to 1 and sets
                ' nextChildIndex to 1. A second device with simukeIndex 2 takes the True branch,
                ' is added under obj.Nodes(0) and raises nextChildIndex to 2.
                Select Case tDispTreeViewInfo(simukeIndex).bMakeChild
                    Case False
                        ' 親子情報の設定
                        tDispTreeViewInfo(simukeIndex).bMakeChild = True                          '子を追加した印
                        ' parentIndex is captured before the counter is incremented, so it is the
                        ' position the new root is about to be appended at.
                        tDispTreeViewInfo(simukeIndex).parentIndex = TreeViewParentIndex          '親ツリーのインデックスを設定

                        ' 親、子階層の追加
                        nParentIndex = tDispTreeViewInfo(simukeIndex).parentIndex                   'nodes項目（データモデル）のindex
                        TreeViewParentIndex += 1                                                    '次のindex
                        ' nextChildIndex counts the children under this root: it is 1 after the
                        ' first child and goes up by one for each later child.
                        tDispTreeViewInfo(simukeIndex).nextChildIndex = 1                           'Nodes子階層依存のindex初期化

                        ' The root label comes from the first device seen for this simuke index.
                        ' Later devices with the same index but another dest only add children and
                        ' never change the label.
                        Select Case dest
                            Case "JB", "J34B" ' J34Bの場合はTreeviewにはJABと表示する
                                ' Both JB and J34B give a root labelled JAB.
                                obj.Nodes.Add("JAB")

                            Case Else
                                ' 親（仕向け先）の追加
                                obj.Nodes.Add(dest) ' 親(Nodes)に追加

                        End Select

                        ' 子の追加
                        Select Case comType
                            Case E_COMTYPE.USB ' Usb
                                ' The child text is the model kind followed by the COM port name
                                ' in parentheses for USB, or by the IP address for Ethernet.
                                obj.Nodes(nParentIndex).Nodes.Add(tComUsb(comIndex).strModelKind & "(" & tComUsb(comIndex).strCOMName & ")")

                            Case E_COMTYPE.ETHERNET ' Ether
                                obj.Nodes(nParentIndex).Nodes.Add(tComEther(comIndex).strModelKind & "(" & tComEther(comIndex).strIP & ")")
                        End Select

                        ' Tree情報の記録（親）
                        Call make_treeview_info(tComUsb, tComEther, comIndex, E_MAKE_TYPE.PARENT, simukeIndex, comType)

                    ' A root for this simuke index already exists, so only a child is added and
                    ' TreeViewParentIndex is left alone.
                    Case True
                        ' すでに親が存在している場合
                        nParentIndex = tDispTreeViewInfo(simukeIndex).parentIndex                   'nodes項目（データモデル）のindex

                        ' 子の追加
                        Select Case comType
                            Case E_COMTYPE.USB ' Usb
                                obj.Nodes(nParentIndex).Nodes.Add(tComUsb(comIndex).strModelKind & "(" & tComUsb(comIndex).strCOMName & ")")

                            Case E_COMTYPE.ETHERNET ' Ether
                                obj.Nodes(nParentIndex).Nodes.Add(tComEther(comIndex).strModelKind & "(" & tComEther(comIndex).strIP & ")")
                        End Select

                        tDispTreeViewInfo(simukeIndex).nextChildIndex += 1                          'Nodes子階層依存のindex更新

                        ' Tree情報の記録（子）
                        Call make_treeview_info(tComUsb, tComEther, comIndex, E_MAKE_TYPE.CHILD, simukeIndex, comType)
                End Select

            Case LOCATION_INDEX.COM_WEST
                '西日本エリアの場合
                Select Case comType
                    Case E_COMTYPE.USB 'USB
                        dest = tComUsb(comIndex).strDest

                        ' simuke indexの取得
                        simukeIndex = tComUsb(comIndex).simukeIndex

                    Case E_COMTYPE.ETHERNET 'Ether
                        dest = tComEther(comIndex).strDest

                        ' simuke indexの取得
                        simukeIndex = tComEther(comIndex).simukeIndex
                End Select

                Select Case tDispTreeViewInfo(simukeIndex).bMakeChild
                    Case False
                        ' 親子情報の設定
                        tDispTreeViewInfo(simukeIndex).bMakeChild = True                          '子を追加した印
                        tDispTreeViewInfo(simukeIndex).parentIndex = TreeViewParentIndex          '親ツリーのインデックスを設定

                        ' 親、子階層の追加
                        nParentIndex = tDispTreeViewInfo(simukeIndex).parentIndex                   'nodes項目（データモデル）のindex
                        TreeViewParentIndex += 1                                                    '次のindex
                        tDispTreeViewInfo(simukeIndex).nextChildIndex = 1                           'Nodes子階層依存のindex初期化

                        Select Case dest
                            ' Three raw western destinations fold into each of three root labels.
                            ' For example, a first device with dest U3436 makes a root named
                            ' U3040.
                            Case "U1416", "U1820", "U2224" ' U1424と表示する
                                obj.Nodes.Add("U1424")

                            Case "U3032", "U3436", "U3840" ' U3040と表示する
                                obj.Nodes.Add("U3040")

                            Case "U4244", "U4648", "U5051" ' U4250と表示する
                                obj.Nodes.Add("U4250")

                            Case Else
                                ' 親（仕向け先）の追加
                                obj.Nodes.Add(dest) ' 親(Nodes)に追加

                        End Select

                        ' 子の追加
                        Select Case comType
                            Case E_COMTYPE.USB ' Usb
                                obj.Nodes(nParentIndex).Nodes.Add(tComUsb(comIndex).strModelKind & "(" & tComUsb(comIndex).strCOMName & ")")

                            Case E_COMTYPE.ETHERNET ' Ether
                                obj.Nodes(nParentIndex).Nodes.Add(tComEther(comIndex).strModelKind & "(" & tComEther(comIndex).strIP & ")")
                        End Select

                        ' Tree情報の記録（親）
                        Call make_treeview_info(tComUsb, tComEther, comIndex, E_MAKE_TYPE.PARENT, simukeIndex, comType)

                    Case True
                        ' すでに親が存在している場合
                        nParentIndex = tDispTreeViewInfo(simukeIndex).parentIndex                   'nodes項目（データモデル）のindex

                        ' 子の追加
                        Select Case comType
                            Case E_COMTYPE.USB ' Usb
                                obj.Nodes(nParentIndex).Nodes.Add(tComUsb(comIndex).strModelKind & "(" & tComUsb(comIndex).strCOMName & ")")

                            Case E_COMTYPE.ETHERNET ' Ether
                                obj.Nodes(nParentIndex).Nodes.Add(tComEther(comIndex).strModelKind & "(" & tComEther(comIndex).strIP & ")")
                        End Select

                        tDispTreeViewInfo(simukeIndex).nextChildIndex += 1                          'Nodes子階層依存のindex更新

                        ' Tree情報の記録（子）
                        Call make_treeview_info(tComUsb, tComEther, comIndex, E_MAKE_TYPE.CHILD, simukeIndex, comType)
                End Select

            Case LOCATION_INDEX.COM_KIDOU
                Select Case comType
                    Case E_COMTYPE.USB 'USB
                        dest = tComUsb(comIndex).strDest

                        ' simuke indexの取得
                        simukeIndex = tComUsb(comIndex).simukeIndex

                    Case E_COMTYPE.ETHERNET 'Ether
                        dest = tComEther(comIndex).strDest

                        ' simuke indexの取得
                        simukeIndex = tComEther(comIndex).simukeIndex
                End Select

                Select Case tDispTreeViewInfo(simukeIndex).bMakeChild
                    Case False
                        ' 親子情報の設定
                        tDispTreeViewInfo(simukeIndex).bMakeChild = True                          '子を追加した印
                        tDispTreeViewInfo(simukeIndex).parentIndex = TreeViewParentIndex          '親ツリーのインデックスを設定

                        ' 親、子階層の追加
                        nParentIndex = tDispTreeViewInfo(simukeIndex).parentIndex                   'nodes項目（データモデル）のindex
                        TreeViewParentIndex += 1                                                    '次のindex
                        tDispTreeViewInfo(simukeIndex).nextChildIndex = 1                           'Nodes子階層依存のindex初期化

                        Select Case dest
                            Case "CE62", "CE65", "CE67"
                                ' CE62, CE65 and CE67 all give a root labelled CE6267.
                                obj.Nodes.Add("CE6267") '名前を併せる
                            Case Else
                                ' 親（仕向け先）の追加
                                obj.Nodes.Add(dest) ' 親(Nodes)に追加
                        End Select

                        ' 子の追加
                        Select Case comType
                            Case E_COMTYPE.USB ' Usb
                                obj.Nodes(nParentIndex).Nodes.Add(tComUsb(comIndex).strModelKind & "(" & tComUsb(comIndex).strCOMName & ")")

                            Case E_COMTYPE.ETHERNET ' Ether
                                obj.Nodes(nParentIndex).Nodes.Add(tComEther(comIndex).strModelKind & "(" & tComEther(comIndex).strIP & ")")
                        End Select

                        ' Tree情報の記録（親）
                        Call make_treeview_info(tComUsb, tComEther, comIndex, E_MAKE_TYPE.PARENT, simukeIndex, comType)

                    Case True
                        ' すでに親が存在している場合
                        nParentIndex = tDispTreeViewInfo(simukeIndex).parentIndex                   'nodes項目（データモデル）のindex

                        ' 子の追加
                        Select Case comType
                            Case E_COMTYPE.USB ' Usb
                                obj.Nodes(nParentIndex).Nodes.Add(tComUsb(comIndex).strModelKind & "(" & tComUsb(comIndex).strCOMName & ")")

                            Case E_COMTYPE.ETHERNET ' Ether
                                obj.Nodes(nParentIndex).Nodes.Add(tComEther(comIndex).strModelKind & "(" & tComEther(comIndex).strIP & ")")
                        End Select

                        tDispTreeViewInfo(simukeIndex).nextChildIndex += 1                          'Nodes子階層依存のindex更新

                        ' Tree情報の記録（子）
                        Call make_treeview_info(tComUsb, tComEther, comIndex, E_MAKE_TYPE.CHILD, simukeIndex, comType)
                End Select

            ' Here the raw dest string is used as the root label, with no folding.
            Case LOCATION_INDEX.COM_NOT_DEFINE ' 特に定めがない場合

                ' システムで情報群を生成する
                Select Case comType
                    Case E_COMTYPE.USB 'USB
                        dest = tComUsb(comIndex).strDest

                        ' simuke indexの取得
                        simukeIndex = tComUsb(comIndex).simukeIndex

                    Case E_COMTYPE.ETHERNET 'Ether
                        dest = tComEther(comIndex).strDest

                        ' simuke indexの取得
                        simukeIndex = tComEther(comIndex).simukeIndex
                End Select

                Select Case tDispTreeViewInfo(simukeIndex).bMakeChild

                    Case False
                        ' 親子情報の設定
                        tDispTreeViewInfo(simukeIndex).bMakeChild = True                          '子を追加した印
                        tDispTreeViewInfo(simukeIndex).parentIndex = TreeViewParentIndex          '親ツリーのインデックスを設定

                        ' 親、子階層の追加
                        nParentIndex = tDispTreeViewInfo(simukeIndex).parentIndex                   'nodes項目（データモデル）のindex
                        TreeViewParentIndex += 1                                                    '次のindex
                        tDispTreeViewInfo(simukeIndex).nextChildIndex = 1                           'Nodes子階層依存のindex初期化

                        ' 親（仕向け先）の追加
                        obj.Nodes.Add(dest) ' 親(Nodes)に追加

                        ' 子の追加
                        Select Case comType
                            Case E_COMTYPE.USB ' Usb
                                obj.Nodes(nParentIndex).Nodes.Add(tComUsb(comIndex).strModelKind & "(" & tComUsb(comIndex).strCOMName & ")")

                            Case E_COMTYPE.ETHERNET ' Ether
                                obj.Nodes(nParentIndex).Nodes.Add(tComEther(comIndex).strModelKind & "(" & tComEther(comIndex).strIP & ")")
                        End Select

                        ' Tree情報の記録（親）
                        Call make_treeview_info(tComUsb, tComEther, comIndex, E_MAKE_TYPE.PARENT, simukeIndex, comType)

                    Case True
                        ' すでに親が存在している場合
                        nParentIndex = tDispTreeViewInfo(simukeIndex).parentIndex                   'nodes項目（データモデル）のindex

                        ' 子の追加
                        Select Case comType
                            Case E_COMTYPE.USB ' Usb
                                obj.Nodes(nParentIndex).Nodes.Add(tComUsb(comIndex).strModelKind & "(" & tComUsb(comIndex).strCOMName & ")")

                            Case E_COMTYPE.ETHERNET ' Ether
                                obj.Nodes(nParentIndex).Nodes.Add(tComEther(comIndex).strModelKind & "(" & tComEther(comIndex).strIP & ")")
                        End Select

                        tDispTreeViewInfo(simukeIndex).nextChildIndex += 1                          'Nodes子階層依存のindex更新

                        ' Tree情報の記録（子）
                        Call make_treeview_info(tComUsb, tComEther, comIndex, E_MAKE_TYPE.CHILD, simukeIndex, comType)
                End Select

        End Select

    End Sub

    '-------------------------------------------------------------------------------
    '   機能：カスタムデータを全消去する
    ' 引数：なし
    '   戻：True  --> 成功
    '     ：False --> 失敗
    '-------------------------------------------------------------------------------
    Public Function Erase_Job()

        ' Any runtime error jumps to ErrorHandler, which returns False. Entries already written to
        ' tResult for earlier devices stay as they are, and the remaining devices are not
        ' processed.
        On Error GoTo ErrorHandler

        Dim flg As Boolean = True
        Dim isConnected As Boolean = False
        Dim recType As Byte
        Dim eepType As Byte
        Dim strRead As String = ""
        Dim sendData As String
        Dim msg As String
        Dim model As String
        Dim now_Number_USB As Integer
        Dim now_Number_Ether As Integer
        Dim ether_port As Integer = 0
        Dim totalNumOfUSB As Integer
        Dim totalNumOfEther As Integer

        '生成済みの場合は、一旦削除する (再スキャン対応)
        If tMyInfo.tComUSB Is Nothing Then
            ' A Nothing device array counts as zero devices, so the loop for that kind of device
            ' is skipped.
            totalNumOfUSB = 0
        Else
            totalNumOfUSB = tMyInfo.tComUSB.Length
        End If

        If tMyInfo.tComEther Is Nothing Then
            totalNumOfEther = 0
        Else
            totalNumOfEther = tMyInfo.tComEther.Length
        End If

        ' tResult holds one slot per device: USB devices at 0 to totalNumOfUSB-1, then Ethernet
        ' devices offset by totalNumOfUSB. With 2 USB and 3 Ethernet devices the array runs 0 to 4
        ' and the second Ethernet device writes slot 3. With no devices at all, the bounds 0 To -1
        ' give an empty array.
        ReDim tResult(0 To totalNumOfUSB + totalNumOfEther - 1)

        ' Progressを初期化
        ControlProgressValue(0)

        ' 操作の種類
        tProgress.operation = E_PROGRESS.OPE_ERASE

        '一旦ポインタを初期化
        tProgress.totalNum = totalNumOfUSB + totalNumOfEther '合計デバイス数
        ' totalStep is each device's share of the 100-point progress scale; four devices give 25.
        tProgress.totalStep = 100 / tProgress.totalNum '合計ステップ数

        With Form_Top

            If totalNumOfUSB > 0 Then

                '確認(控えめな確認) & 仕向け先も一致なら削除実行
                msg = "Now erasing custom setting...  "
                ' USB devices run one at a time: read the resource, convert it into
                ' EepromData_Erase, open the port, reconfirm the destination, write the channel
                ' plan, then reset the CPU. Each step runs only after the one before it succeeded.
                For now_Number_USB = 0 To totalNumOfUSB - 1 Step 1

                    '現在までの処理番号をカウントアップする
                    tProgress.currentNum = now_Number_USB

                    'データ書き込み中
                    sendData = "( " & (now_Number_USB + 1).ToString() & " / " & (totalNumOfUSB + totalNumOfEther).ToString & " )" & vbCrLf '送るデータ
                    ' The label shows a one-based position over all devices, such as ( 1 / 5 ) for
                    ' the first of five, followed by the model kind and COM port name. The same
                    ' text is stored as the device name in tResult.
                    model = tMyInfo.tComUSB(now_Number_USB).strModelKind & "(" & tMyInfo.tComUSB(now_Number_USB).strCOMName & ")"
                    ControlLabel_ProgressBar(msg & sendData & model)

                    '機種名と仕向け地からリソース種を読み取る
                    recType = getResourseType(tMyInfo.tComUSB(now_Number_USB).modelTypeIndex, tMyInfo.tComUSB(now_Number_USB).strDest)
                    ' strRead receives the resource text for recType. A failed read, or an EEPROM
                    ' size of EEPROM_SIZE_NONE, skips every later step for this device.
                    If Read_Resource(recType, strRead) = True Then

                        'リソース種からeepromタイプを定める
                        eepType = getEepType(recType)
                        If eepType <> EEPROM_SIZE_NONE Then 'EepromのTypeは0が存在しない

                            '文字列をeeprom_template型へ読み込み
                            Conv_Str2EEPROM_Data(eepType, EepromData_Erase, strRead) '所定場所にデータを格納する

                            ' EepromData_Erase is a single buffer shared by all devices, so the
                            ' conversion above must refill it before each device's write. The
                            ' reconfirmation, write and reset calls below all run only while the
                            ' port opened here is open.
                            If OpenComPort(tMyInfo.tComUSB(now_Number_USB).strCOMName) Then 'ポートオープン成功

                                ' 機種情報を基に仕向け先をリコンファームする
                                Select Case reConfirmDestinationForUSB(now_Number_USB)

                                    ' Only an OK reconfirmation leads to the write. A
                                    ' communication error is recorded as ERR_WRITE_EEPROM and a
                                    ' destination mismatch as ERR_DEST_UNMATCH; in both cases the
                                    ' loop moves on to the next device.
                                    Case E_DEST_CHECK.OK ' 処理続行

                                        ' CHインデックス全消去を実施
                                        If SubWriteChannelPlan(EepromData_Erase, tMyInfo.tComUSB(now_Number_USB).modelTypeIndex) Then ' 成功

                                            ' The reset runs only after a successful write. Its
                                            ' failure is recorded as ERR_RESET, which keeps it
                                            ' apart from a failed write.
                                            If SubResetMainCPU(tMyInfo.tComUSB(now_Number_USB).strCOMName) Then '成功
                                                tResult(now_Number_USB).result = RESULT_INFO.OK
                                                tResult(now_Number_USB).device = model
                                            Else '失敗
                                                tResult(now_Number_USB).result = RESULT_INFO.ERR_RESET
                                                tResult(now_Number_USB).device = model
                                                flg = False '失敗したらフラグを立てておいて
                                            End If

                                        Else '失敗
                                            tResult(now_Number_USB).result = RESULT_INFO.ERR_WRITE_EEPROM
                                            tResult(now_Number_USB).device = model
                                            flg = False '失敗したらフラグを立てておいて
                                        End If

                                    Case E_DEST_CHECK.ERR_COMM_ERROR ' 通信エラーの場合

                                        tResult(now_Number_USB).result = RESULT_INFO.ERR_WRITE_EEPROM
                                        tResult(now_Number_USB).device = model
                                        flg = False '失敗したらフラグを立てておいて

                                    Case E_DEST_CHECK.ERR_DEST_UNMATCH ' 仕向け異なり

                                        ' 失敗したらフラグを立てておいて
                                        tResult(now_Number_USB).result = RESULT_INFO.ERR_DEST_UNMATCH
                                        tResult(now_Number_USB).device = model
                                        ' 処理を継続(中断してはいけない)

                                        flg = False
                                End Select

                            Else
                                ' Failure to open the COM port is reported as ERR_WRITE_EEPROM,
                                ' the same code used for a failed write or a communication error.
                                tResult(now_Number_USB).result = RESULT_INFO.ERR_WRITE_EEPROM
                                tResult(now_Number_USB).device = model
                                flg = False '失敗したらフラグを立てておいて

                            End If

                        End If

                    End If
                    ' CloseComPort runs after every USB device, whether or not the port was opened
                    ' in this pass.
                    CloseComPort()
                Next

            End If

            If totalNumOfEther > 0 Then
                '確認 & 仕向け先も一致なら書き込み実行
                msg = "Now erasing custom setting...  "
                ' Ethernet devices go through the same resource and reconfirmation steps as USB,
                ' but connect over TCP. Their progress and result numbering continues after the
                ' USB devices.
                For now_Number_Ether = 0 To totalNumOfEther - 1 Step 1 '複数のターゲット、かつ仕向けが一致している場合

                    ' isConnected is cleared for each device, so DisconnectTarget at the end of
                    ' the pass runs only when ConnectTarget succeeded for this device.
                    isConnected = False ' 念のため初期化

                    '現在までの処理番号をカウントアップする
                    tProgress.currentNum = now_Number_Ether + totalNumOfUSB

                    'データ書き込み中
                    sendData = "( " & (totalNumOfUSB + now_Number_Ether + 1).ToString() & " / " & (totalNumOfUSB + totalNumOfEther).ToString & " )" & vbCrLf '送るデータ
                    ' The device name in the label and in tResult is the model kind plus the IP
                    ' address. With 2 USB and 3 Ethernet devices, the first Ethernet device shows
                    ' ( 3 / 5 ).
                    model = tMyInfo.tComEther(now_Number_Ether).strModelKind & "(" & tMyInfo.tComEther(now_Number_Ether).strIP & ")"
                    ControlLabel_ProgressBar(msg & sendData & model)

                    '機種名と仕向け地からリソース種を読み取る
                    recType = getResourseType(tMyInfo.tComEther(now_Number_Ether).modelTypeIndex, tMyInfo.tComEther(now_Number_Ether).strDest)
                    If Read_Resource(recType, strRead) = True Then

                        'リソース種からeepromタイプを定める
                        eepType = getEepType(recType)
                        If eepType <> EEPROM_SIZE_NONE Then 'EepromのTypeは0が存在しない

                            '文字列をeeprom_template型へ読み込み
                            Conv_Str2EEPROM_Data(eepType, EepromData_Erase, strRead)

                            ' The TCP port is chosen by model. A model not listed here leaves
                            ' ether_port at its value from the previous Ethernet device, or at 0
                            ' for the first one.
                            Select Case tMyInfo.tComEther(now_Number_Ether).modelTypeIndex
                                Case E_MODEL_TYPE_INDEX.DWR_R01D
                                    ether_port = TCP_BOOT_R01D_DEST_PORT
                                Case E_MODEL_TYPE_INDEX.DWR_R02D
                                    ether_port = TCP_BOOT_R02D_DEST_PORT
                                Case E_MODEL_TYPE_INDEX.DWR_R02DN
                                    ether_port = TCP_BOOT_R02DN_DEST_PORT
                                Case E_MODEL_TYPE_INDEX.DWR_P01DN_ETHER
                                    ether_port = TCP_BOOT_P01DN_DEST_PORT
                            End Select

                            ' 機種情報を基に仕向け先をリコンファームする
                            Select Case reConfirmDestinationForEther(now_Number_Ether)

                                Case E_DEST_CHECK.OK ' 処理続行

                                    ' A failed connection is reported as ERR_WRITE_EEPROM. isConnected
                                    ' stays False, so no disconnect is attempted.
                                    If ConnectTarget(tMyInfo.tComEther(now_Number_Ether).ipAdr, ether_port) Then  'ポートオープン成功
                                        isConnected = True
                                        ' Steps run in order: connect, boot entry, channel plan
                                        ' write, reboot. Each runs only if the one before
                                        ' succeeded; a failed write is recorded as
                                        ' ERR_WRITE_EEPROM, a failed boot entry or reboot as
                                        ' ERR_RESET.
                                        If BootEntryJob(tMyInfo.tComEther(now_Number_Ether).ipAdr, ether_port) Then 'BOOT世界

                                            If Write_Ch_Plan_Ether(EepromData_Erase) Then

                                                '再起動実施
                                                If RebootJob() Then
                                                    tResult(totalNumOfUSB + now_Number_Ether).result = RESULT_INFO.OK
                                                    tResult(totalNumOfUSB + now_Number_Ether).device = model
                                                Else
                                                    tResult(totalNumOfUSB + now_Number_Ether).result = RESULT_INFO.ERR_RESET
                                                    tResult(totalNumOfUSB + now_Number_Ether).device = model
                                                    flg = False '失敗したらフラグを立てておいて
                                                End If

                                            Else
                                                tResult(totalNumOfUSB + now_Number_Ether).result = RESULT_INFO.ERR_WRITE_EEPROM
                                                tResult(totalNumOfUSB + now_Number_Ether).device = model
                                                flg = False '失敗したらフラグを立てておいて
                                            End If

                                        Else '失敗

                                            tResult(totalNumOfUSB + now_Number_Ether).result = RESULT_INFO.ERR_RESET
                                            tResult(totalNumOfUSB + now_Number_Ether).device = model
                                            flg = False '失敗したらフラグを立てておいて

                                        End If

                                    Else '失敗
                                        tResult(totalNumOfUSB + now_Number_Ether).result = RESULT_INFO.ERR_WRITE_EEPROM
                                        tResult(totalNumOfUSB + now_Number_Ether).device = model
                                        flg = False '失敗したらフラグを立てておいて

                                    End If

                                ' A communication error during reconfirmation is recorded as
                                ' ERR_WRITE_EEPROM, and no connection is opened for this device.
                                Case E_DEST_CHECK.ERR_COMM_ERROR ' 通信エラーの場合

                                    tResult(totalNumOfUSB + now_Number_Ether).result = RESULT_INFO.ERR_WRITE_EEPROM
                                    tResult(totalNumOfUSB + now_Number_Ether).device = model
                                    flg = False '失敗したらフラグを立てておいて

                                    Exit Select

                                ' A destination mismatch is recorded and flg is cleared, but the
                                ' loop carries on with the next device.
                                Case E_DEST_CHECK.ERR_DEST_UNMATCH ' 仕向け異なり

                                    '失敗したらフラグを立てておいて
                                    tResult(totalNumOfUSB + now_Number_Ether).result = RESULT_INFO.ERR_DEST_UNMATCH
                                    tResult(totalNumOfUSB + now_Number_Ether).device = model
                                    ' 処理を継続(中断してはいけない)

                                    flg = False
                            End Select

                        End If
                    End If

                    If isConnected Then DisconnectTarget() 'とりあえず切断

                Next

            End If

        End With

        ' flg is True only if no device cleared it; the detail for each device is left in tResult
        ' for the caller.
        Return flg

ErrorHandler:

        Return False

    End Function

    '-------------------------------------------------------------------------------
    '   機能：入力文字列からリソース種を定義する
    ' 引数：入力文字列
    '   戻：リソース種＝1～255
    '     ：リソース種＝0 入力文字列にマッチする機種無し
    '-------------------------------------------------------------------------------
    Private Function getResourseType(ByVal modelTypeIndex As E_MODEL_TYPE_INDEX, _
                                     ByVal strDest As String) As Byte

        ' Names must match exactly, and models are grouped by which destination names they accept.
        ' An unlisted model, or a destination not listed for that model, leaves TYPE_NONE. For
        ' example, DWR_S01D with U1424 gives TYPE_U1424_V1, while DWT_B01 with U1424 gives
        ' TYPE_NONE because its group lists no U1424. The names here are folded forms such as
        ' U3040 and CE6267, so a raw name such as U3436 finds no match.
        On Error GoTo ErrorHandler

        Dim rType As Byte = TYPE_NONE

        Select Case modelTypeIndex

            ' B01 and P01 share a list of four destinations.
            Case E_MODEL_TYPE_INDEX.DWT_B01, _
                 E_MODEL_TYPE_INDEX.DWT_P01 'P01またはB01

                Select Case strDest
                    Case "JB"
                        rType = TYPE_JB_V1
                    Case "U3040"
                        rType = TYPE_U3040_V1
                    Case "U4250"
                        rType = TYPE_U4250_V1
                    Case "CE6267"
                        rType = TYPE_CE6267_V1
                End Select

            Case E_MODEL_TYPE_INDEX.DWR_S01D
                Select Case strDest
                    Case "JB"
                        rType = TYPE_JB_V1
                    Case "U1424"
                        rType = TYPE_U1424_V1
                    Case "U3040"
                        rType = TYPE_U3040_V1
                    Case "U4250"
                        rType = TYPE_U4250_V1
                    Case "CE6267"
                        rType = TYPE_CE6267_V1
                End Select

            ' DWR_S02D is the only model here that maps J34B, CE3338, CE4248 and CE5157 to _V1
            ' types.
            Case E_MODEL_TYPE_INDEX.DWR_S02D
                Select Case strDest
                    Case "J34B"
                        rType = TYPE_J34B_V1
                    Case "JB"
                        rType = TYPE_JB_V1
                    Case "U1424"
                        rType = TYPE_U1424_V1
                    Case "U3040"
                        rType = TYPE_U3040_V1
                    Case "U4250"
                        rType = TYPE_U4250_V1
                    Case "CE3338"
                        rType = TYPE_CE3338_V1
                    Case "CE4248"
                        rType = TYPE_CE4248_V1
                    Case "CE5157"
                        rType = TYPE_CE5157_V1
                    Case "CE6267"
                        rType = TYPE_CE6267_V1
                End Select

            ' These models all use the _V2 resource types, including names absent from the _V1
            ' lists such as WL, WM, WH, JAB, 1.2G and CN2935.
            Case E_MODEL_TYPE_INDEX.DWM_01, _
                E_MODEL_TYPE_INDEX.DWT_B01_E, _
                E_MODEL_TYPE_INDEX.DWT_P01_E, _
                E_MODEL_TYPE_INDEX.DWM_02, _
                E_MODEL_TYPE_INDEX.DWT_B01N, _
                E_MODEL_TYPE_INDEX.DWM_02N, _
                E_MODEL_TYPE_INDEX.DWR_S02DN, _
                E_MODEL_TYPE_INDEX.DWR_P01DN_USB, _
                E_MODEL_TYPE_INDEX.DWM_03N, _
                E_MODEL_TYPE_INDEX.DWR_R01D, _
                E_MODEL_TYPE_INDEX.DWR_R02D, _
                E_MODEL_TYPE_INDEX.DWR_P01DN_ETHER

                Select Case strDest
                    Case "WL"
                        rType = TYPE_WL_V2
                    Case "WM"
                        rType = TYPE_WM_V2
                    Case "WH"
                        rType = TYPE_WH_V2
                    Case "JAB"
                        rType = TYPE_JAB_V2
                    Case "1.2G"
                        rType = TYPE_1_2G_V2
                    Case "JB"
                        rType = TYPE_JB_V2
                    Case "U1424"
                        rType = TYPE_U1424_V2
                    Case "U3040"
                        rType = TYPE_U3040_V2
                    Case "U4250"
                        rType = TYPE_U4250_V2
                    Case "CE3338"
                        rType = TYPE_CE3338_V2
                    Case "CE4248"
                        rType = TYPE_CE4248_V2
                    Case "CE5157"
                        rType = TYPE_CE5157_V2
                    Case "CE6267"
                        rType = TYPE_CE6267_V2
                    Case "CN2935"
                        rType = TYPE_CN2935_V2
                End Select

            ' DWR_R02DN takes only the two combined destination strings and maps them to the _V3
            ' types; a single name such as WL finds no match.
            Case E_MODEL_TYPE_INDEX.DWR_R02DN
                Select Case strDest
                    Case "WL/WM/WH"
                        rType = TYPE_WL_WM_WH_V3
                    Case "WH/B/1.2G"
                        rType = TYPE_WH_JB_1_2G_V3
                End Select

        End Select

        Return rType

ErrorHandler:
        ' Any runtime error gives TYPE_NONE, the same value as no match.
        Return TYPE_NONE
    End Function

    ''' <summary>
    ''' Maps a resource type number to an EEPROM size by range. 1 to 3 and 5 to 15 give
    ''' EEPROM_SIZE_V1, 129 to 142 give EEPROM_SIZE_V2, and 143 or 144 give EEPROM_SIZE_V3. Every
    ''' other value, including 4, 16 to 128 and anything above 144, gives EEPROM_SIZE_NONE, which
    ''' makes Erase_Job skip the device. For example, 130 gives EEPROM_SIZE_V2.
    ''' </summary>
    Private Function getEepType(ByVal rsrcType As Byte) As Byte

        On Error GoTo ErrorHandler

        Dim ret As Byte = EEPROM_SIZE_NONE

        Select Case rsrcType
            Case 1 To 3, 5 To 15
                ret = EEPROM_SIZE_V1

            Case 129 To 142
                ret = EEPROM_SIZE_V2

            Case 143 To 144
                ret = EEPROM_SIZE_V3

        End Select

        Return ret

ErrorHandler:
        Return EEPROM_SIZE_NONE
    End Function

End Module
