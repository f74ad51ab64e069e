' Backs the add-new-device dialog. Opening the dialog fills the IP box and the receiver-type list.
' Leaving the IP box normalises and range-checks the octets. OK rejects an address already held in
' tMyInfo.tComEther; otherwise it sets ProgressEvent and opens the progress dialog.
' AddNewDevice_Job parses the same IP text again, connects to the device, checks its destination,
' model and version, then rebuilds Form_Top's tree with the new Ethernet entry appended. Every
' public job traps run-time errors and returns False instead of raising them.
Option Strict Off
Option Explicit On
Module Mod_AddNewDevice
    '************************************************************************************************
    '機能               :新規機器追加画面のロード時のジョブ
    '返り値             :True   = 正常終了
    '                   :False  = 異常終了
    '************************************************************************************************
    Public Function Load_AddNewDevice_Job() As Boolean
        ' Errors raised inside init_Disp_AddNewDevice land here too, since it has no handler of
        ' its own, so the form is then left hidden and False is returned.
        On Error GoTo ErrorHandler
        'データのセット
        Call init_Disp_AddNewDevice()
        Form_AddNewDevice.Visible = True
        Load_AddNewDevice_Job = True
        Exit Function
ErrorHandler:
        Load_AddNewDevice_Job = False
    End Function

    '************************************************************************************************
    '機能   :OKボタンが押されたときのジョブ
    '返り値  :True   = 正常終了
    '       :False  = 異常終了
    '************************************************************************************************
    Public Function Btn_OK_AddNewDevice_Job() As Boolean
        On Error GoTo ErrorHandler

        Dim j As Integer
        Dim sData() As String
        Dim bByte(3) As Byte
        Dim ipAdr As System.Net.IPAddress = Nothing


        With Form_AddNewDevice
            ' Each dotted part fills one slot of the four-byte array; a fifth part, a blank part
            ' or a value over 255 raises an error and ends in ErrorHandler.
            sData = Split(Form_AddNewDevice.MTxt_IP.Text, ".") '入力があったIPアドレスを取得
            'Byte型に変換して入れる
            For j = 0 To UBound(sData)
                bByte(j) = CByte(sData(j))
            Next j

            ' The filled ipAdr from this call is what the duplicate check below compares against
            ' the existing Ethernet entries.
            Call GetIpAddressFormatFromBinaryData(bByte, ipAdr) 'IPフォーマット操作
            If isExistIpAddress(ipAdr) = False Then
                ' ProgressEvent is assigned before the modal dialog opens, so the dialog sees
                ' ADD_NEW_DEVICE while it runs.
                ProgressEvent = E_PROGRESS_EVENT.ADD_NEW_DEVICE
                Call Form_ProgressBar.ShowDialog()
            Else '既に存在している
                Call SubMsg(E_MSG_INDEX.ERR_IPADDRESS_CONFLICT, "", .Text)
            End If

            ' The dialog closes in both outcomes, after the progress dialog returns or after the
            ' conflict message.
            Call .Close()
        End With

        Btn_OK_AddNewDevice_Job = True
        Exit Function
ErrorHandler:
        Btn_OK_AddNewDevice_Job = False
    End Function

    '************************************************************************************************
    '機能   :キャンセルボタンが押されたときのジョブ
    '返り値  :True   = 正常終了
    '       :False  = 異常終了
    '************************************************************************************************
    Public Function Btn_Cancel_AddNewDevice_Job() As Boolean
        On Error GoTo ErrorHandler

        With Form_AddNewDevice
            Call .Close()
        End With

        Btn_Cancel_AddNewDevice_Job = True
        Exit Function
ErrorHandler:
        Btn_Cancel_AddNewDevice_Job = False
    End Function

    '************************************************************************************************
    '機能               :MTxt_IPのフォーカスが外れたときに表示するメッセージを出す
    '返り値             :True   = 正常終了
    '                   :False  = 異常終了
    '************************************************************************************************
    Public Function MTxt_IP_LostFocus_Job() As Boolean
        On Error GoTo ErrorHandler

        Dim i As Integer
        Dim sData() As String
        Dim InputSetString As String = ""
        Dim InputCheck As Boolean = True

        With Form_AddNewDevice
            ' Each part is stripped of spaces and turned into a three-digit string, e.g. " 5"
            ' becomes "005"; an empty part makes CInt fail and the job returns False.
            sData = Split(.MTxt_IP.Text, ".")
            For i = 0 To UBound(sData)
                sData(i) = Replace(sData(i), Chr(32), "")
                sData(i) = Format(CInt(sData(i)), "000")
            Next i

            '範囲チェックと範囲内修正
            For i = 0 To UBound(sData)
                Select Case i
                    Case 0
                        ' The first octet must be 1..223; zero or anything larger is replaced by
                        ' 223.
                        If (CInt(sData(i)) = 0) Or (CInt(sData(i)) > 223) Then 'IPアドレスの範囲は1～223
                            InputCheck = False
                            sData(i) = "223"
                        End If
                    Case 1, 2
                        If (CInt(sData(i)) > 255) Then
                            InputCheck = False
                            sData(i) = "255"
                        End If
                    Case 3
                        ' The last octet must be 1..254, so zero is not kept as-is but becomes
                        ' 254.
                        If (CInt(sData(i)) = 0) Or (CInt(sData(i)) > 254) Then 'IPアドレスの範囲は1～254
                            InputCheck = False
                            sData(i) = "254"
                        End If
                End Select
            Next i

            '入力する値の設定
            'First clear
            .MTxt_IP.Text = ""
            ' The padded parts are joined with no dots between them, giving e.g. "223001001254"
            ' for the example above.
            For i = 0 To UBound(sData)
                InputSetString = InputSetString & sData(i)
            Next i
            .MTxt_IP.Text = InputSetString

            ' The error message appears once, after the corrected value has already been written
            ' back to the box.
            If InputCheck = False Then
                Call SubMsg(E_MSG_INDEX.ERR_IPADDRESS_INPUT, "", .Text)
            End If
        End With

        MTxt_IP_LostFocus_Job = True
        Exit Function
ErrorHandler:
        MTxt_IP_LostFocus_Job = False
    End Function

    '************************************************************************************************
    '機能               :画面要素の初期化
    '返り値             :なし
    '機能説明           :iniファイルの内容を画面に表示する情報に変換する
    '備考               :なし
    '************************************************************************************************
    Private Sub init_Disp_AddNewDevice()
        Dim p As Integer
        Dim addLocation As Byte
        addLocation = IniFileData.location

        With Form_AddNewDevice
            ' The default IP text comes from the application setting AddNewDeviceIP, overwriting
            ' anything left in the box.
            .MTxt_IP.Text = Configuration.ConfigurationManager.AppSettings("AddNewDeviceIP")

            '機器種類一覧の初期化
            .Cmb_ReceiverType.Items.Clear()
            'Iniファイルのデータを画面表示するテキストに変換する。
            For p = 0 To UBound(IniFileData.addReceiverKind)
                ' Each location hides exactly one model from the list: Japan hides "DWR-R02D",
                ' while USA, Europe and China hide "DWR-R02DN". A location matching no case adds
                ' nothing.
                Select Case addLocation
                    Case E_LOCATION.JAPAN
                        If IniFileData.addReceiverKind(p) <> "DWR-R02D" Then
                            .Cmb_ReceiverType.Items.Add(IniFileData.addReceiverKind(p))
                        End If
                    Case E_LOCATION.USA
                        If IniFileData.addReceiverKind(p) <> "DWR-R02DN" Then
                            .Cmb_ReceiverType.Items.Add(IniFileData.addReceiverKind(p))
                        End If
                    Case E_LOCATION.EUROPE
                        If IniFileData.addReceiverKind(p) <> "DWR-R02DN" Then
                            .Cmb_ReceiverType.Items.Add(IniFileData.addReceiverKind(p))
                        End If
                    Case E_LOCATION.CHINA
                        If IniFileData.addReceiverKind(p) <> "DWR-R02DN" Then
                            .Cmb_ReceiverType.Items.Add(IniFileData.addReceiverKind(p))
                        End If
                End Select
            Next p
            ' If no item was added, setting index 0 raises an error, which reaches
            ' Load_AddNewDevice_Job's handler.
            .Cmb_ReceiverType.SelectedIndex = 0 '最初のIndexを０に設定
        End With
    End Sub

    '************************************************************************************************
    '機能   :機器追加
    '返り値 :True   = 編集ジョブフラグON
    '       :False  = 編集ジョブフラグOFF
    '機能説明:①機器追加
    '       :②機器情報読込み
    '************************************************************************************************
    Public Function AddNewDevice_Job() As Boolean
        Dim byDestinationCode As Byte  '送信先コード(ether)
        Dim byModelCode As Byte        '機器種類(ether)
        On Error GoTo ErrorHandler

        Dim bDisconFlg As Boolean       '切断フラグ(TRUE = 処理が実行されたタイミングで、DISCON、FALSE = DISCONしない）
        Dim bAddReceiverFlg As Boolean    '機器追加フラグ(TRUE = 追加された、FALSE = 追加できなかった場合）
        Dim ipData() As String          'IPアドレス用
        Dim InputIPDigits() As Byte     'IPアドレス用
        Dim sVersion As String = ""     'バージョン情報
        Dim ipAdr As System.Net.IPAddress

        Dim MelmelorKind As E_MODEL_TYPE_INDEX   'DWX種類
        Dim DispKindName As String        '機器種類名+(IPアドレス)
        Dim i As Integer
        Dim idx As Integer
        Dim wCountEther As Integer
        Dim wCountUSB As Integer
        Dim Sort() As T_SORT             'ソート用配列
        Dim wEtherComTemp As T_COM_ETHER
        Dim wEtherCom() As T_COM_ETHER
        Dim wUsbCom() As T_COM_USB

        ' bDisconFlg is never cleared, so the disconnect below runs after every attempt whose IP
        ' converted, whatever the outcome.
        bDisconFlg = True
        bAddReceiverFlg = False

        ReDim wEtherCom(0)
        ReDim wUsbCom(0)
        ipAdr = Nothing
        ReDim InputIPDigits(3)

        wEtherComTemp = New T_COM_ETHER

        '対象機器確認
        MelmelorKind = E_MODEL_TYPE_INDEX.DWT_B01

        ipData = Split(Form_AddNewDevice.MTxt_IP.Text, ".") '入力があったIPアドレスを取得

        'Byte型に変換して入れる
        For i = 0 To UBound(ipData)
            ' The IP text is parsed again here rather than reused from the OK job, with the same
            ' four-part limit.
            InputIPDigits(i) = CByte(ipData(i))
        Next i

        ' tResult is reset to a single entry, which is only filled when the version check rejects
        ' the device.
        ReDim tResult(0)

        If GetIpAddressFormatFromBinaryData(InputIPDigits, ipAdr) = True Then
            ' AndAlso stops at the first failing step: UDP request, TCP connect, destination code,
            ' destination check, model code. A later command therefore runs only on an open,
            ' verified connection.
            If (CmdUdpConnectionRequest(ipAdr, 1, RcvData_Ether) = True) AndAlso
               (ConnectTarget(ipAdr, TCP_APL_DEST_PORT) = True) AndAlso
               (CmdDestinationCode(0, byDestinationCode) = True) AndAlso
               (Check_Destination_Ether(byDestinationCode) = True) AndAlso
               (CmdModelCode(0, byModelCode) = True) Then
                ' The byte code from CmdModelCode picks the model type used by the version check
                ' and by the failure label.
                MelmelorKind = GetModelTypeIndexFromByteCode(byModelCode)

                If (CmdSystemVersion(0, sVersion) = True) Then '対象機器がDWXかどうかバージョンを取得する。
                    If CheckMELMELORVersion(MelmelorKind, sVersion) = True Then '対象機器のDWX判断

                        'DWXならば機器の追加
                        wEtherComTemp.ipAdr = ipAdr

                        If tMyInfo.tComEther Is Nothing Then
                            wEtherComTemp.comIndex = 0
                        Else
                            ' comIndex is set to the current entry count, which is the index the
                            ' new entry will get once appended; e.g. three existing entries give
                            ' 3.
                            wEtherComTemp.comIndex = tMyInfo.tComEther.Length
                        End If

                        Call SetComEther(wEtherComTemp, byDestinationCode, byModelCode)
                        wEtherComTemp.useFlg = True 'コネクション使用中とする
                        bAddReceiverFlg = True
                    Else
                        DispKindName = ModelKindNameTable(MelmelorKind) & "(" & GetStringIpAddressFromIpAddress(ipAdr) & ")"
                        tResult(0).result = E_RESULT_INDEX.RESULT_NO_GOOD
                        tResult(0).device = DispKindName
                    End If
                End If

            End If

            ' Disconnecting here ends the probing connection before the tree is rebuilt.
            If bDisconFlg Then  'Disconnectを行うことになっていたら
                Call DisconnectTarget()
            End If

        End If '------------------Ether処理終了------------------------


        '追加処理
        If bAddReceiverFlg Then
            With Form_Top
                'いったんクリア (Ether,USB)
                .TreeView1.Nodes.Clear()
                Clear_disp_treeView_Info()                'TreeView1 表示要素一覧クリア
                Clear_treeview_info()                     'tComEther(),tComUsb()クリア

                'tComEtherとtComUsbからツリーを作成
                If tMyInfo.tComEther Is Nothing Then
                    ReDim wEtherCom(0)
                    wEtherCom(0) = wEtherComTemp
                    wCountEther = 1
                Else
                    'ComEtherに追加
                    ReDim wEtherCom(UBound(tMyInfo.tComEther) + 1)
                    wCountEther = wEtherCom.Length
                    For idx = 0 To UBound(tMyInfo.tComEther) + 1
                        If idx = UBound(tMyInfo.tComEther) + 1 Then
                            wEtherCom(idx) = wEtherComTemp
                        Else
                            wEtherCom(idx) = tMyInfo.tComEther(idx)
                        End If
                    Next idx
                End If

                'wEtherComにudpコネクションを解除
                'SoftJobを呼び出すことで使用中コネクションを解放
                Call SoftJob(E_COMTYPE.ETHERNET, wUsbCom, wEtherCom, wCountEther)

                ' The tree loops below read tMyInfo.tComUSB and tMyInfo.tComEther, not wEtherCom,
                ' so they rely on the state present after SoftJob returns.
                If tMyInfo.tComUSB Is Nothing Then
                    wCountUSB = 0
                Else
                    wCountUSB = tMyInfo.tComUSB.Length
                End If

                ' With no USB entries, only Ethernet nodes are added in index order. Otherwise
                ' both kinds go through the sorted list so they interleave by name.
                If (wCountUSB > 0) Or (wCountEther > 0) Then  'USBまたはEthernetに追加
                    If wCountUSB = 0 Then  'Ether追加
                        For idx = 0 To UBound(tMyInfo.tComEther)
                            Call Add_TreeView(.TreeView1, tMyInfo.tComUSB, tMyInfo.tComEther, idx, E_COMTYPE.ETHERNET)
                        Next idx
                    ElseIf wCountEther = 0 Then 'USB追加
                        For idx = 0 To UBound(tMyInfo.tComUSB)
                            Call Add_TreeView(.TreeView1, tMyInfo.tComUSB, tMyInfo.tComEther, idx, E_COMTYPE.USB)
                        Next idx
                    Else  'USBとEther追加の時
                        ' The sum of the two upper bounds plus one is the total count minus one,
                        ' e.g. 2 USB and 3 Ethernet give 1+2+1 = 4, i.e. five slots.
                        ReDim Sort(UBound(tMyInfo.tComUSB) + UBound(tMyInfo.tComEther) + 1)     'ソート用配列サイズ設定
                        Call GetSortIndex(tMyInfo.tComUSB, tMyInfo.tComEther, Sort)     '「名前」でソートする。(BusyまたはDisconectedの時にソートかかるため）
                        For idx = 0 To UBound(Sort)  '順番にツリーを作成
                            Select Case Sort(idx).type
                                Case E_COMTYPE.USB  'USB
                                    ' Sort(idx).index is the position inside the array named by
                                    ' Sort(idx).type, not a position in the merged list.
                                    Call Add_TreeView(.TreeView1, tMyInfo.tComUSB, tMyInfo.tComEther, Sort(idx).index, E_COMTYPE.USB)
                                Case E_COMTYPE.ETHERNET  'Ethernet
                                    Call Add_TreeView(.TreeView1, tMyInfo.tComUSB, tMyInfo.tComEther, Sort(idx).index, E_COMTYPE.ETHERNET)
                            End Select
                        Next idx
                    End If
                End If

                '全てのフォントの設定
                Call Update_TreeViewFont_All(.TreeView1)

                '編集機器有無によるWriterボタンの色の設定
                Call Update_Enabled_BtnWrite_and_BtnErase()
                ' Button states are refreshed after the tree is rebuilt so they reflect the newly
                ' added device.
                Call Update_Enabled_Write_and_Erase_Info()
                .TreeView1.ExpandAll()   'ツリー表示を全て表示
                ' True is returned only on this path, meaning the device was added and the tree
                ' redrawn.
                AddNewDevice_Job = True
            End With
        End If

        Exit Function
ErrorHandler:
        AddNewDevice_Job = False
    End Function

    ''' <summary>
    ''' Returns True when some existing Ethernet entry holds the same address. A missing array or
    ''' any error gives False.
    ''' </summary>
    Private Function isExistIpAddress(ByVal ipAdr As System.Net.IPAddress) As Boolean
        On Error GoTo ErrorHandler

        Dim i As Integer

        isExistIpAddress = False

        If tMyInfo.tComEther Is Nothing Then
            isExistIpAddress = False
        Else
            For i = 0 To UBound(tMyInfo.tComEther)
                ' Object.Equals treats two Nothing values as equal and otherwise uses IPAddress's
                ' value comparison, so separate objects for the same address still match.
                If Object.Equals(tMyInfo.tComEther(i).ipAdr, ipAdr) Then
                    isExistIpAddress = True
                    Exit For
                End If
            Next i
        End If

        Exit Function
ErrorHandler:
        isExistIpAddress = False
    End Function
End Module
