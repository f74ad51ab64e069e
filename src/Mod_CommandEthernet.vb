''' <summary>
''' Builds fixed-size command packets for a target device, sends them over UDP or TCP, checks each
''' reply for an ACK byte and copies reply fields into the caller's outputs. Two packet layouts are
''' used. A ten-byte header carries a read/write flag, the command, a length and a 16-bit checksum,
''' and serves the detection, connection and query commands. A shorter header carries a length, a
''' destination and the command, and serves the EEPROM page and main CPU commands. One module-level
''' sequence number goes into byte 1 of every packet and is advanced only after an ACK, so a failed
''' command leaves it unchanged for the next one. Channel plan writing chains the page commands
''' (write every page, read every page back, compare byte by byte), while BootEntryJob and RebootJob
''' send a main CPU command and then drop the TCP connection, with only BootEntryJob reconnecting.
''' </summary>
Module Mod_CommandEthernet
	' コマンド列（メインCPU側と義務される検証コード領域。呼びだし側では扱わないこと）
	' 呼びだし側で扱う定数。
	' バイト0の定数
	Public Const PACKET_KIND As Byte = &H1
	' バイト3の定数（将来オプションDATAを付加遠場合に利用）
	Public Const TARGET_TEST As Byte = &H3&
	Public Const TARGET_MAIN_CPU As Byte = &H5&
	' 06H:共通-Destination Code  データ １：Rx
	' Packet Kind. First Byte of Packet.
	Public Const PACKET_KIND_R01D As Byte = &H1
	Public Const PACKET_KIND_RMU_PRODUCTION As Byte = &H5
	'パケット通信チャネル
	Public Const PACKET_CH As Byte = &H0
	' R/W Direction
	Public Const PACKET_READ As Byte = &H0
	Public Const PACKET_WRITE As Byte = &H1


	' 以下、コマンドリスト============
	' Common to DT,Main,CC
	' コマンドコード(ブート用格納コマンドコード ETHER共通部)
	Public Const CMD_DETECT_DEVICE As Byte = &HA		' 0x0A fixed
	''' <summary>
	''' These two command codes go in byte 4 of the ten-byte header, and their replies are checked
	''' at byte 3.
	''' </summary>
	Public Const CMD_CONNECTION_REQUEST As Byte = &HB	' 0x0B fixed
	Public Const CMD_TEST_READ_RX_EEPROM_PAGE As Byte = &H5
	Public Const CMD_TEST_WRITE_RX_EEPROM_PAGE As Byte = &H6
	''' <summary>
	''' This code shares &amp;H5 with CMD_TEST_READ_RX_EEPROM_PAGE, and the next one shares &amp;H6
	''' with the write command. The senders pair them with different destination bytes in byte 4:
	''' TARGET_MAIN_CPU here and TARGET_TEST for the EEPROM commands.
	''' </summary>
	Public Const CMD_MAIN_CPU_REBOOT_REQUEST As Byte = &H5
	Public Const CMD_MAIN_CPU_ENTER_SELF_PROGRAM As Byte = &H6
	' コマンドコード(ブート後格納コマンドコード ETHER共通部)
	Public Const CMD_MODEL_CODE As Byte = &H1
	Public Const CMD_SYSTEM_VERSION As Byte = &H2
	Public Const CMD_DESTINATION_CODE As Byte = &H7

	' ============= Application End

	Public Enum E_CMD_RET As Short
		E_ACK = 0
		E_NAK
		E_NG
	End Enum

	Public Const WAIT_2SEC As Integer = 1
	Public Const WAIT_3SEC As Integer = 2
	Public Const WAIT_5SEC As Integer = 4

	''' <summary>
	''' Replies in the ten-byte layout carry this flag at byte 3, and replies in the short layout
	''' carry it at byte 6. Any other value, CMD_NAK included, makes the command return False.
	''' </summary>
	Public Const CMD_ACK As Byte = &H41
	Public Const CMD_NAK As Byte = &H4E

	Public Const MAX_CONNECT_CNT As Integer = 5

	' モデル指定（製品出荷検査の場合は同一です）
	Public Const MODEL_CODE_DWR_R01D As Integer = 1
	'----> プロトコル差し替え 2020/10/22 START ----------------------------
	Public Const MODEL_CODE_DWR_R02D As Integer = 3 ' モデルコードも変更
	Public Const MODEL_CODE_DWR_R02DN As Integer = 4
	Public Const MODEL_CODE_DWR_P01DN As Integer = 5
	'<---- プロトコル差し替え 2020/10/22  END ----------------------------

	' ＴＣＰの送受信タイムアウト[処理を中断するまでの時間]
	Public Const TCP_SEND_TIMEOUT As Integer = 10000
	Public Const TCP_RCV_TIMEOUT As Integer = 10000
	''' <summary>
	''' Shared by every command builder and starts at 0. It is advanced only after an ACK and stays
	''' within 0..255, so it always fits the packet byte.
	''' </summary>
	Private seqNo As Integer

	Public RcvData_Ether(1000) As Byte


	' シーケンス番号の更新
	Private Function incSeqNo(ByVal seq As Integer) As Integer
		' Wraps at the byte limit: 254 becomes 255, and 255 becomes 0.
		If seq = &HFF Then
			seq = 0
		Else
			seq = seq + 1
		End If
		Return seq
	End Function

	' チェックサムを計算
	' bData: 計算の対象となるデータゾーン
	' startAdr: データゾーンの先頭アドレス
	' calcSize: 計算するサイズ
	Public Function CalcCheckSum_Ether(ByVal bData() As Byte, ByVal startAdr As Integer, ByVal calcSize As Integer) As UShort

		' Any runtime error, such as an index past the array end, makes the function return 0
		' instead of raising.
		On Error GoTo L_EXIT_FAILURE


		Dim numVal As Integer
		numVal = 0

		Dim i As Integer

		' calcSize acts as an exclusive end index rather than a count, so the loop sums bytes
		' startAdr through calcSize - 1. The packet builders pass 0 and 8, which covers header
		' bytes 0 to 7.
		For i = startAdr To calcSize - 1
			numVal = numVal + bData(i)

			'--- バックアップ
			If numVal >= 65536 Then
				' Each byte adds at most 255 to a sum already below 65536, so a single subtraction
				' keeps the running total within 16 bits.
				numVal = numVal - 65536
			End If
		Next

		'--- バックアップ
		numVal = (65536 - numVal) And 65535
		' The result is the two's complement of the 16-bit sum, so sum plus checksum is 0 modulo
		' 65536. For example, bytes 1, 2 and 3 sum to 6 and give 65530 (&HFFFA), and a sum of 0
		' gives 0 after the mask.
		Return numVal

L_EXIT_FAILURE:
		Return 0
	End Function

	' ===================================================================================================
	'  機能：チャンネルプランの書込みを行う(Ether用)
	'  引数：入力：EEPROM page の配列
	'        出力：
	'  返り：True:成功　Fales:失敗
	'  機能説明：チャンネルプランファイルを読み込み、各パケットに分割した単位で処理を継続
	' ===================================================================================================
	Public Function Write_Ch_Plan_Ether(ByVal tEep() As T_EEPROM_DATA) As Boolean
		On Error GoTo L_EXIT_FAILURE

		' The read-back array has the same number of pages. Only its page addresses are set here;
		' readChPlan_Ether fills in its data.
		Dim rtEep(UBound(tEep)) As T_EEPROM_DATA

		Dim i As Integer

		For i = 0 To UBound(tEep)

			rtEep(i).Initialize()
			' The page count picks the base address, and page i lies EEPROM_PAGE_SIZE * i above
			' it. If the count matches none of the listed sizes, the address keeps whatever
			' Initialize gave it. The write uses each tEep element's own PageStartAddress, so the
			' read-back covers the same pages only when those addresses equal the ones computed
			' here.
			Select Case tEep.Length
				Case V1_TX_EEPROM_WRITE_SIZE, V2_TX_EEPROM_WRITE_SIZE
					rtEep(i).PageStartAddress = EEP_CNT_PAGE_NUM_0512 + (EEPROM_PAGE_SIZE * i)
				Case V3_TX_EEPROM_WRITE_SIZE
					rtEep(i).PageStartAddress = EEP_CNT_PAGE_NUM_1536 + (EEPROM_PAGE_SIZE * i)
			End Select
		Next

		' Write, read-back and compare run in this order. The first failure returns False, and
		' pages already written stay on the device.
		If Not writeChPlan_Ether(tEep) Then
			GoTo L_EXIT_FAILURE
		End If

		If Not readChPlan_Ether(rtEep) Then
			GoTo L_EXIT_FAILURE
		End If

		If Not verifyData_Ether(tEep, rtEep) Then
			GoTo L_EXIT_FAILURE
		End If

		Return True


L_EXIT_FAILURE:
		Return False

	End Function

	' ===============================================================================
	'  機能：チャンネルプランの読込を行う(Ether用)
	'  引数：入力：
	'        出力：EEPROM page 
	' ===============================================================================
	Public Function Read_Ch_Plan_Ether(ByRef ptEep() As T_EEPROM_DATA) As Boolean

		' Each element must already hold its PageStartAddress. Pages are read in array order into
		' the caller's array, so a failure part-way leaves the earlier elements filled.
		On Error GoTo L_EXIT_FAILURE

		' --- 読込処理
		If Not readChPlan_Ether(ptEep) Then
			GoTo L_EXIT_FAILURE
		End If

		Return True

L_EXIT_FAILURE:
		Return False

	End Function
	''' <summary>
	''' Sends one CmdTestWriteRxEepromPage per page in index order and stops at the first page that
	''' is not acknowledged.
	''' </summary>
	Private Function writeChPlan_Ether(ByVal tEep() As T_EEPROM_DATA) As Boolean
		On Error GoTo L_EXIT_FAILURE

		Dim i As Integer

		For i = 0 To UBound(tEep)

			' Lets pending UI events run between pages so the progress bar can update during the
			' transfer.
			My.Application.DoEvents()

			''プログレスバーを制御
			ControlProgressValue(GetProgessValue(E_SUB_PROGRESS.OPE_WRITE, i, UBound(tEep)))

			If Not CmdTestWriteRxEepromPage(tEep(i)) Then
				GoTo L_EXIT_FAILURE
			End If
		Next
		Return True

L_EXIT_FAILURE:
		Return False

	End Function

	''' <summary>
	''' Fills each element in place through the ByRef array, using one CmdTestReadRxEepromPage per
	''' page.
	''' </summary>
	Private Function readChPlan_Ether(ByRef ptEep() As T_EEPROM_DATA) As Boolean

		On Error GoTo L_EXIT_FAILURE

		Dim i As Integer

		For i = 0 To UBound(ptEep)

			My.Application.DoEvents()

			''プログレスバーを制御
			ControlProgressValue(GetProgessValue(E_SUB_PROGRESS.OPE_READ, i, UBound(ptEep)))

			If Not CmdTestReadRxEepromPage(ptEep(i)) Then
				GoTo L_EXIT_FAILURE
			End If
		Next

		Return True

L_EXIT_FAILURE:
		Return False

	End Function

	''' <summary>
	''' Switches the main CPU into self-programming, drops the TCP connection, pauses with
	''' SoftWait(2) and reconnects to ipAdr and intPort. If the first step fails, the connection is
	''' left untouched.
	''' </summary>
	Public Function BootEntryJob(ByVal ipAdr As System.Net.IPAddress,
		ByVal intPort As Integer) As Boolean

		On Error GoTo L_EXIT_FAILURE


		'======================================
		'--- TM1627送出
		'======================================

		'  main cpuの再起動
		If Not CmdMainCpuEnterSelfProgram() Then
			GoTo L_EXIT_FAILURE
		End If

		'  TCPコネクション切断
		If Not DisconnectTarget() Then
			GoTo L_EXIT_FAILURE
		End If

		SoftWait(2)

		If Not ConnectTarget(ipAdr, intPort) Then
			GoTo L_EXIT_FAILURE
		End If

		Return True

L_EXIT_FAILURE:
		Return False
	End Function

	''' <summary>
	''' Sends the reboot request and then disconnects. Unlike BootEntryJob it does not reconnect, so
	''' the target is left disconnected and reconnecting is up to the caller.
	''' </summary>
	Public Function RebootJob() As Boolean

		On Error GoTo L_EXIT_FAILURE

		'======================================
		'--- TM1627送出
		'======================================

		'  main cpuの再起動
		If Not CmdMainCpuRebootRequest() Then
			GoTo L_EXIT_FAILURE
		End If

		'  TCPコネクション切断
		If Not DisconnectTarget() Then
			GoTo L_EXIT_FAILURE
		End If

		SoftWait(2)

		Return True

L_EXIT_FAILURE:
		Return False
	End Function
	''' <summary>
	''' Compares EEPROM_PAGE_SIZE bytes of every page, using tWrite's bounds to index tRead. A
	''' shorter tRead raises an index error, which also ends in False, as does the first mismatching
	''' byte.
	''' </summary>
	Private Function verifyData_Ether(ByVal tWrite() As T_EEPROM_DATA,
									  ByVal tRead() As T_EEPROM_DATA) As Boolean
		On Error GoTo L_EXIT_FAILURE

		Dim x As Integer

		Dim i As Integer

		For i = 0 To UBound(tWrite)

			For x = 0 To EEPROM_PAGE_SIZE - 1
				My.Application.DoEvents()
				If tWrite(i).data(x) <> tRead(i).data(x) Then
					GoTo L_EXIT_FAILURE
				End If
			Next
		Next

		Return True

L_EXIT_FAILURE:
		Return False

	End Function

	''' <summary>
	''' Broadcasts the ten-byte detection packet. The result only reflects whether
	''' UdpSendPacketBroadcast succeeded: no reply field is inspected and seqNo is not advanced.
	''' </summary>
	Public Function CmdUdpDetectDevice(ByVal ipAdr As System.Net.IPAddress,
									   ByVal rw As Byte, ByRef pDataDetail() As Byte) As Boolean

		Dim pE As Boolean
		Dim pSize As Integer		' パケットサイズ
		Dim pCmdSize As Integer	' コマンドサイズ

		Dim wLen As UShort
		Dim pSND() As Byte
		ReDim pSND(10)
		Dim pRET() As Byte
		ReDim pRET(1280)
		On Error GoTo L_EXIT_FAILURE


		'--- サイズ算出（ペイロード）
		pCmdSize = UBound(pSND)

		'======================================
		'--- TM1627送出
		'======================================

		' パケットにパック
		' >>>>>>>>>>>>>>>>>> v1.305 変更開始 >>>>>>>>>>>>>>>>>>>>>>>
		'  種別（ 1:TM1627とのやりとり ）
		pSND(0) = PACKET_KIND
		'  パケットシーケンス番号(v1.305)
		pSND(1) = seqNo
		'  PKTCH
		pSND(2) = PACKET_CH
		'  R/W
		pSND(3) = rw
		'  コマンドコード
		pSND(4) = CMD_DETECT_DEVICE
		'  データ長
		pSND(5) = (pCmdSize - 9) \ 256
		' UBound is 10, so pCmdSize - 9 is 1 and length bytes 5 and 6 become 0 and 1.
		pSND(6) = (pCmdSize - 9) Mod 256
		pSND(7) = &HFF
		'  チェックサム
		wLen = CalcCheckSum_Ether(pSND, 0, pCmdSize - 2)
		' The checksum covers bytes 0 to 7 (end index pCmdSize - 2 = 8) and is stored high byte
		' first in bytes 8 and 9. Index 10 stays 0 and lies past the send length of 10.
		pSND(8) = wLen \ 256
		pSND(9) = wLen Mod 256
		' <<<<<<<<<<<<<<<<<< v1.305 変更終了 <<<<<<<<<<<<<<<<<<<<<<<

		If UdpSendPacketBroadcast(ipAdr, pSND, pCmdSize, pRET, pSize) Then
			pE = True
		End If


L_EXIT_SUCCESS:
		CmdUdpDetectDevice = pE
		' The receive buffer is cleared on both exits so that leftover bytes cannot be read as the
		' next UDP command's reply.
		clearUdpRcvBuff()
		Exit Function
L_EXIT_FAILURE:
		CmdUdpDetectDevice = False
		clearUdpRcvBuff()
	End Function

	''' <summary>
	''' Sends the same ten-byte header by unicast with CMD_CONNECTION_REQUEST, then polls for the
	''' reply.
	''' </summary>
	Public Function CmdUdpConnectionRequest(ByVal ipAdr As System.Net.IPAddress,
											ByVal rw As Byte,
											ByRef pDataDetail() As Byte) As Boolean

		Dim pE As Boolean
		Dim pSize As Integer		' 受信パケットサイズ
		Dim pCmdSize As Integer	' コマンドサイズ

		Dim pPos As Integer
		Dim wLen As UShort
		Dim pSND() As Byte
		ReDim pSND(10)
		Dim pRET() As Byte
		ReDim pRET(1280)

		'------------------------------
		'  ユニキャスト通信に関する処理
		On Error GoTo L_EXIT_FAILURE

		'--- サイズ算出（ペイロード）
		pCmdSize = UBound(pSND)

		' >>>>>>>>>>>>>>>>>> v1.305 変更開始 >>>>>>>>>>>>>>>>>>>>>>>
		'  種別（ 1:TM1627とのやりとり ）
		pSND(0) = PACKET_KIND
		'  パケットシーケンス番号(v1.305)
		pSND(1) = seqNo
		'  PKTCH
		pSND(2) = PACKET_CH
		'  R/W
		pSND(3) = rw
		'  コマンドコード
		pSND(4) = CMD_CONNECTION_REQUEST
		'  データ長
		pSND(5) = (pCmdSize - 9) \ 256
		pSND(6) = (pCmdSize - 9) Mod 256
		pSND(7) = &HFF
		'  チェックサム
		wLen = CalcCheckSum_Ether(pSND, 0, pCmdSize - 2)
		pSND(8) = wLen \ 256
		pSND(9) = wLen Mod 256
		' <<<<<<<<<<<<<<<<<< v1.305 変更終了 <<<<<<<<<<<<<<<<<<<<<<<

		If UdpSendPacketUnicast(ipAdr, pSND, pCmdSize, pRET, pSize) Then


			'====================================
			'  レスポンス待ち
			Do
				' While the state is UDP_UNI_PEND_RCV, the loop pumps events and gives up with
				' False once the WAIT_FOR_ETHER timer reaches 3. On UDP_UNI_RCV_IDLE it evaluates
				' the received bytes once and leaves.
				Select Case UdpRcvState
					Case UDP_UNI_PEND_RCV
						My.Application.DoEvents()
						If GetTimer(E_TIMER_ID.WAIT_FOR_ETHER) >= 3 Then
							pE = False
							GoTo L_EXIT_SUCCESS
						End If
					Case UDP_UNI_RCV_IDLE
						' &H41 is CMD_ACK. The loop copies UBound(pDataDetail) + 1 bytes from byte
						' 7, so the caller sizes the array to the reply it expects. Any other reply
						' (a NAK) fails the request.
						If UdpRcvData(3) = CMD_ACK Then
							For pPos = 0 To UBound(pDataDetail)
								pDataDetail(pPos) = UdpRcvData(7 + pPos)
							Next
							seqNo = incSeqNo(seqNo)
							pE = True
						End If
						GoTo L_EXIT_SUCCESS
				End Select
			Loop
		End If
' Control reaches here after a reply, a timeout or a failed send, and pE is True only after an
' ACK. The timer is stopped and the buffer cleared on every exit.
L_EXIT_SUCCESS:
		StopTimer(E_TIMER_ID.WAIT_FOR_ETHER)
		clearUdpRcvBuff()

		Return pE
L_EXIT_FAILURE:
		StopTimer(E_TIMER_ID.WAIT_FOR_ETHER)
		clearUdpRcvBuff()
		Return False
	End Function

	'----> プロトコル差し替え 2020/10/22 START ----------------------------
	Private Sub clearUdpRcvBuff()
		Dim pPos As Integer
		' Zeroes every byte so that a later check of byte 3 cannot match an ACK left over from an
		' earlier reply.
		For pPos = 0 To UBound(UdpRcvData)
			UdpRcvData(pPos) = 0
		Next
	End Sub
	'<---- プロトコル差し替え 2020/10/22  END ----------------------------

	' モデルコード取得
	Public Function CmdModelCode(ByVal rw As Byte,
								 ByRef pDat As Byte) As Boolean
		Dim pSndPacket() As Byte	' 送信パケット
		ReDim pSndPacket(10)
		Dim pRcvPacket() As Byte	' 受信パケット
		ReDim pRcvPacket(50)
		Dim pSndPacketSize As Integer	' 送信パケットサイズ
		Dim pCmdSize As Integer	' コマンドサイズ
		Dim pRcvPacketSize As Integer	' 受信パケットサイズ
		Dim wLen As UShort

		On Error GoTo L_EXIT_FAILURE

		'--- サイズ算出（ペイロード）
		pCmdSize = UBound(pSndPacket)

		'======================================
		'--- TM1627送出
		'======================================

		' パケットにパック
		' >>>>>>>>>>>>>>>>>> v1.305 変更開始 >>>>>>>>>>>>>>>>>>>>>>>
		'  種別（ 1:TM1627とのやりとり ）
		pSndPacket(0) = PACKET_KIND
		'  パケットシーケンス番号
		pSndPacket(1) = seqNo
		'  PKTCH
		pSndPacket(2) = PACKET_CH
		'  R/W
		pSndPacket(3) = rw
		'  コマンドコード
		pSndPacket(4) = CMD_MODEL_CODE
		'  データ長
		pSndPacket(5) = (pCmdSize - 9) \ 256
		pSndPacket(6) = (pCmdSize - 9) Mod 256
		pSndPacket(7) = &HFF
		'  チェックサム
		wLen = CalcCheckSum_Ether(pSndPacket, 0, pCmdSize - 2)
		pSndPacket(8) = wLen \ 256
		pSndPacket(9) = wLen Mod 256
		' <<<<<<<<<<<<<<<<<< v1.305 変更終了 <<<<<<<<<<<<<<<<<<<<<<<

		If SendEthernetPacket(E_TCP_SND_TYPE.APL, pSndPacket, pCmdSize, pRcvPacket, pRcvPacketSize) Then

			' 応答チェック
			If pRcvPacket(3) <> CMD_ACK Then Return False

			' In the ten-byte layout the reply's ACK flag sits at byte 3 and the one-byte result
			' at byte 7. A NAK returns False before seqNo advances, so the next command reuses the
			' same number.
			pDat = pRcvPacket(7)

			seqNo = incSeqNo(seqNo)

			Return True
		End If

' Control also reaches here when SendEthernetPacket reports failure.
L_EXIT_FAILURE:
		Return False
	End Function

	' システムバージョン取得
	Public Function CmdSystemVersion(ByVal rw As Byte, ByRef pstrVer As String) As Boolean

		Dim pSND() As Byte	' 送信パケット
		ReDim pSND(10)
		Dim pRET() As Byte	' 受信パケット
		ReDim pRET(50)
		Dim pSize As Integer	' 送信パケットサイズ
		Dim pCmdSize As Integer	' コマンドサイズ

		Dim pI As Integer
		Dim wLen As UShort
		Dim pRetSize As Integer	' 受信パケットサイズ

		On Error GoTo L_EXIT_FAILURE

		'--- サイズ算出（ペイロード）(システムバージョンはAA.BBCC.DD.EEの８バイト)
		pCmdSize = UBound(pSND)

		'======================================
		'--- TM1627送出
		'======================================

		' パケットにパック
		' >>>>>>>>>>>>>>>>>> v1.305 変更開始 >>>>>>>>>>>>>>>>>>>>>>>
		'  種別（ 1:TM1627とのやりとり ）
		pSND(0) = PACKET_KIND
		'  パケットシーケンス番号
		pSND(1) = seqNo
		'  PKTCH
		pSND(2) = PACKET_CH
		'  R/W
		pSND(3) = rw
		'  コマンドコード
		pSND(4) = CMD_SYSTEM_VERSION
		'  データ長
		pSND(5) = (pCmdSize - 9) \ 256
		pSND(6) = (pCmdSize - 9) Mod 256
		pSND(7) = &HFF
		'  チェックサム
		wLen = CalcCheckSum_Ether(pSND, 0, pCmdSize - 2)
		pSND(8) = wLen \ 256
		pSND(9) = wLen Mod 256
		' <<<<<<<<<<<<<<<<<< v1.305 変更終了 <<<<<<<<<<<<<<<<<<<<<<<

		If SendEthernetPacket(E_TCP_SND_TYPE.APL, pSND, pCmdSize, pRET, pRetSize) Then

			' 応答チェック
			If pRET(3) <> CMD_ACK Then Return False

			' バージョンの文字列化
			pstrVer = ""
			' The eight reply bytes from byte 7 onward become eight characters through Chr, one
			' per byte, with no separators added.
			For pI = 0 To 7
				pstrVer = pstrVer & Chr(pRET(7 + pI))
			Next

			seqNo = incSeqNo(seqNo)

			Return True
		End If

L_EXIT_FAILURE:
		Return False
	End Function
	''' <summary>
	''' Same exchange as CmdModelCode but with CMD_DESTINATION_CODE, again taking the result from
	''' reply byte 7.
	''' </summary>
	Public Function CmdDestinationCode(ByVal rw As Byte,
									   ByRef pDat As Byte) As Boolean
		Dim pSndPacket() As Byte	' 送信パケット
		ReDim pSndPacket(10)
		Dim pRcvPacket() As Byte	' 受信パケット
		ReDim pRcvPacket(50)
		Dim pSndPacketSize As Integer	' 送信パケットサイズ
		Dim pCmdSize As Integer	' コマンドサイズ
		Dim pRcvPacketSize As Integer	' 受信パケットサイズ
		Dim wLen As UShort

		On Error GoTo L_EXIT_FAILURE

		'--- サイズ算出（ペイロード）
		pCmdSize = UBound(pSndPacket)

		'======================================
		'--- TM1627送出
		'======================================

		' パケットにパック
		' >>>>>>>>>>>>>>>>>> v1.305 変更開始 >>>>>>>>>>>>>>>>>>>>>>>
		'  種別（ 1:TM1627とのやりとり ）
		pSndPacket(0) = PACKET_KIND
		'  パケットシーケンス番号
		pSndPacket(1) = seqNo
		'  PKTCH
		pSndPacket(2) = PACKET_CH
		'  R/W
		pSndPacket(3) = rw
		'  コマンドコード
		pSndPacket(4) = CMD_DESTINATION_CODE
		'  データ長
		pSndPacket(5) = (pCmdSize - 9) \ 256
		pSndPacket(6) = (pCmdSize - 9) Mod 256
		pSndPacket(7) = &HFF
		'  チェックサム
		wLen = CalcCheckSum_Ether(pSndPacket, 0, pCmdSize - 2)
		pSndPacket(8) = wLen \ 256
		pSndPacket(9) = wLen Mod 256
		' <<<<<<<<<<<<<<<<<< v1.305 変更終了 <<<<<<<<<<<<<<<<<<<<<<<

		If SendEthernetPacket(E_TCP_SND_TYPE.APL, pSndPacket, pCmdSize, pRcvPacket, pRcvPacketSize) Then

			' 応答チェック
			If pRcvPacket(3) <> CMD_ACK Then Return False

			pDat = pRcvPacket(7)

			seqNo = incSeqNo(seqNo)

			Return True
		End If

L_EXIT_FAILURE:
		Return False
	End Function

	''' <summary>
	''' Uses the short layout with the BOOT send type: kind, sequence, a two-byte length,
	''' destination TARGET_TEST, command and a two-byte page address. This layout carries no
	''' checksum.
	''' </summary>
	Public Function CmdTestReadRxEepromPage(ByRef ptEep As T_EEPROM_DATA) As Boolean

		Dim pSND() As Byte	' 送信パケット
		ReDim pSND(8)
		Dim pRET() As Byte	' 受信パケット
		ReDim pRET(50)
		Dim pSize As Integer	' 送信パケットサイズ
		Dim pCmdSize As Integer	' コマンドサイズ

		Dim pI As Integer
		Dim pRetSize As Integer	' 受信パケットサイズ
		Dim pStartAdr As Long

		On Error GoTo L_EXIT_FAILURE

		'アドレス指定（page指定）
		pStartAdr = ptEep.PageStartAddress

		'--- サイズ算出（ペイロード）
		pCmdSize = UBound(pSND)

		'======================================
		'--- 送出
		'======================================

		' パケットにパック
		' >>>>>>>>>>>>>>>>>> v1.305 変更開始 >>>>>>>>>>>>>>>>>>>>>>>
		'  種別（ 1:TM1627とのやりとり ）
		pSND(0) = PACKET_KIND
		'  パケットシーケンス番号
		pSND(1) = seqNo
		'  データ長
		pSND(2) = (pCmdSize - 4) \ 256
		' pCmdSize is 8 (the UBound of a nine-element array), so the length field is 4, which
		' spans bytes 4 to 7, and bytes 0 to 7 make up the packet.
		pSND(3) = (pCmdSize - 4) Mod 256
		'  宛先ID
		pSND(4) = TARGET_TEST
		'  コマンドコード
		pSND(5) = CMD_TEST_READ_RX_EEPROM_PAGE
		'  Start-address
		pSND(6) = pStartAdr \ 256
		' The address is split high byte first, so &H0210 gives 2 and &H10. An address of 65536 or
		' more pushes the high byte past 255, the Byte conversion raises an error, and the
		' function returns False.
		pSND(7) = pStartAdr Mod 256
		' <<<<<<<<<<<<<<<<<< v1.305 変更終了 <<<<<<<<<<<<<<<<<<<<<<<

		If KibanType = KIBAN_GENRI Then '1.116 MOD
			' UC01の場合アドレスが4000を超える場合は実行しない
			If pStartAdr >= &H4000& Then
				' For KibanType KIBAN_GENRI, pages at 16384 and above report success without any exchange
				' and leave the page data untouched. With 976 pages that is index 464 onward.
				' seqNo is not advanced for them.
				Return True	'4000を超えるアドレスは実行しない
			End If
		End If

		If SendEthernetPacket(E_TCP_SND_TYPE.BOOT, pSND, pCmdSize, pRET, pRetSize) Then

			' 応答チェック
			If pRET(6) <> CMD_ACK Then Return False
			' In this layout the ACK flag is at byte 6 and page data begins at byte 7.
			' EEPROM_PAGE_SIZE bytes are copied into the caller's page.
			For pI = 0 To EEPROM_PAGE_SIZE - 1
				ptEep.data(pI) = pRET(7 + pI)
			Next

			seqNo = incSeqNo(seqNo)

			Return True
		End If

L_EXIT_FAILURE:
		Return False
	End Function

	''' <summary>
	''' Same short layout as the page read, with the page data appended after the address bytes.
	''' </summary>
	Public Function CmdTestWriteRxEepromPage(ByVal tEep As T_EEPROM_DATA) As Boolean

		Dim pSND() As Byte	' 送信パケット
		ReDim pSND(40)
		Dim pRET() As Byte	' 受信パケット
		ReDim pRET(20)
		Dim pSize As Integer	' 送信パケットサイズ
		Dim pCmdSize As Integer	' コマンドサイズ

		Dim pI As Integer
		Dim pRetSize As Integer	' 受信パケットサイズ
		Dim pStartAdr As Long
		On Error GoTo L_EXIT_FAILURE

		'アドレス指定（page指定）
		pStartAdr = tEep.PageStartAddress

		'--- サイズ算出（ペイロード）
		pCmdSize = UBound(pSND)

		'======================================
		'--- 送出
		'======================================

		' パケットにパック
		' >>>>>>>>>>>>>>>>>> v1.305 変更開始 >>>>>>>>>>>>>>>>>>>>>>>
		'  種別（ 1:TM1627とのやりとり ）
		pSND(0) = PACKET_KIND
		'  パケットシーケンス番号
		pSND(1) = seqNo
		'  データ長
		pSND(2) = (pCmdSize - 4) \ 256
		' pCmdSize is 40, so the length field is 36 and bytes 0 to 39 form the packet: eight
		' header bytes followed by 32 payload bytes.
		pSND(3) = (pCmdSize - 4) Mod 256
		'  宛先ID
		pSND(4) = TARGET_TEST
		'  コマンドコード
		pSND(5) = CMD_TEST_WRITE_RX_EEPROM_PAGE
		'  Start-address
		pSND(6) = pStartAdr \ 256
		pSND(7) = pStartAdr Mod 256
		For pI = 0 To EEPROM_PAGE_SIZE - 1
			pSND(8 + pI) = tEep.data(pI)
		Next
		' <<<<<<<<<<<<<<<<<< v1.305 変更終了 <<<<<<<<<<<<<<<<<<<<<<<


		If KibanType = KIBAN_GENRI Then '1.116 MOD
			' UC01の場合アドレスが4000を超える場合は実行しない
			If pStartAdr >= &H4000& Then
				' A page skipped on a KIBAN_GENRI board is reported as written, so
				' writeChPlan_Ether moves on to the next page without sending anything.
				Return True	'4000を超えるアドレスは実行しない
			End If
		End If

		If SendEthernetPacket(E_TCP_SND_TYPE.BOOT, pSND, pCmdSize, pRET, pRetSize) Then

			' 応答チェック
			If pRET(6) <> CMD_ACK Then Return False

			' Only the ACK at byte 6 is checked; nothing else from the reply is used.
			seqNo = incSeqNo(seqNo)

			Return True
		End If

L_EXIT_FAILURE:
		Return False
	End Function

	''' <summary>
	''' Sends a six-byte short-layout packet to TARGET_MAIN_CPU. pCmdSize is 6, so the length field
	''' is 2 (destination and command), and there are no address or data bytes.
	''' </summary>
	Public Function CmdMainCpuRebootRequest() As Boolean
		Dim pSndPacket() As Byte	' 送信パケット
		ReDim pSndPacket(6)
		Dim pRcvPacket() As Byte	' 受信パケット
		ReDim pRcvPacket(1280)
		Dim pSndPacketSize As Integer	' 送信パケットサイズ
		Dim pCmdSize As Integer	' コマンドサイズ
		Dim pRcvPacketSize As Integer	' 受信パケットサイズ
		On Error GoTo L_EXIT_FAILURE

		'--- サイズ算出（ペイロード）
		pCmdSize = UBound(pSndPacket)

		'======================================
		'--- TM1627送出
		'======================================

		' パケットにパック
		' >>>>>>>>>>>>>>>>>> v1.305 変更開始 >>>>>>>>>>>>>>>>>>>>>>>
		'  種別（ 1:TM1627とのやりとり ）
		pSndPacket(0) = PACKET_KIND
		'  パケットシーケンス番号
		pSndPacket(1) = seqNo
		'  データ長
		pSndPacket(2) = (pCmdSize - 4) \ 256
		pSndPacket(3) = (pCmdSize - 4) Mod 256
		'  宛先ID
		pSndPacket(4) = TARGET_MAIN_CPU
		'  コマンドコード
		pSndPacket(5) = CMD_MAIN_CPU_REBOOT_REQUEST

		' <<<<<<<<<<<<<<<<<< v1.305 変更終了 <<<<<<<<<<<<<<<<<<<<<<<

		If SendEthernetPacket(E_TCP_SND_TYPE.BOOT, pSndPacket, pCmdSize, pRcvPacket, pRcvPacketSize) Then

			' 応答チェック
			If pRcvPacket(6) <> CMD_ACK Then Return False

			seqNo = incSeqNo(seqNo)

			Return True
		End If

L_EXIT_FAILURE:
		Return False

	End Function

	''' <summary>
	''' Identical to CmdMainCpuRebootRequest apart from the command byte. BootEntryJob drops the
	''' connection only after this function returns True.
	''' </summary>
	Public Function CmdMainCpuEnterSelfProgram() As Boolean
		Dim pSndPacket() As Byte	' 送信パケット
		ReDim pSndPacket(6)
		Dim pRcvPacket() As Byte	' 受信パケット
		ReDim pRcvPacket(1280)
		Dim pSndPacketSize As Integer	' 送信パケットサイズ
		Dim pCmdSize As Integer	' コマンドサイズ
		Dim pRcvPacketSize As Integer	' 受信パケットサイズ


		On Error GoTo L_EXIT_FAILURE

		'--- サイズ算出（ペイロード）
		pCmdSize = UBound(pSndPacket)

		'======================================
		'--- TM1627送出
		'======================================

		' パケットにパック
		' >>>>>>>>>>>>>>>>>> v1.305 変更開始 >>>>>>>>>>>>>>>>>>>>>>>
		'  種別（ 1:TM1627とのやりとり ）
		pSndPacket(0) = PACKET_KIND
		'  パケットシーケンス番号
		pSndPacket(1) = seqNo
		'  データ長
		pSndPacket(2) = (pCmdSize - 4) \ 256
		pSndPacket(3) = (pCmdSize - 4) Mod 256
		'  宛先ID
		pSndPacket(4) = TARGET_MAIN_CPU
		'  コマンドコード
		pSndPacket(5) = CMD_MAIN_CPU_ENTER_SELF_PROGRAM

		' <<<<<<<<<<<<<<<<<< v1.305 変更終了 <<<<<<<<<<<<<<<<<<<<<<<

		If SendEthernetPacket(E_TCP_SND_TYPE.BOOT, pSndPacket, pCmdSize, pRcvPacket, pRcvPacketSize) Then

			' 応答チェック
			If pRcvPacket(6) <> CMD_ACK Then Return False

			seqNo = incSeqNo(seqNo)

			Return True
		End If

L_EXIT_FAILURE:
		Return False

	End Function
End Module
