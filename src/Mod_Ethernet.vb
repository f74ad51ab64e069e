' Exchanges packets with units over UDP and TCP, pumping window messages while it waits. UDP
' requests go to UDP_APL_DEST_PORT through the shared S state. A unicast send posts one
' asynchronous receive, whose callback fills UdpRcvData and UdpRcvSize and then sets UdpRcvState
' back to idle. A broadcast send keeps receives posted until the UDP_BC_SND timer expires, and the
' callback appends each valid detect reply's IPv4 address to tNic(NicIndex).tmpIp. TCP use runs
' ConnectTarget, then SendEthernetPacket request/response exchanges on the single objTcpClient,
' then DisconnectTarget; helpers list local IPv4 interfaces, derive broadcast addresses and map
' unit codes to display fields.
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Net
Imports TelsaZo.Mod_Top


''' <summary>
''' Carries the client and the destination endpoint together as the async state object, so the
''' receive callbacks can reach both through AR.AsyncState.
''' </summary>
Public Class UDPState

    Public u As UdpClient
    Public e As IPEndPoint

End Class


Module Mod_Ethernet

#Region "模组名称"
    Public Const STR_DWR_R01D As String = "DWR-R01D"
    Public Const STR_DWR_R02D As String = "DWR-R02D"
    Public Const STR_DWR_R02DN As String = "DWR-R02DN"
#End Region

#Region "E-Thernet关联Parameters"
    ''' <summary>
    ''' Replaced on every send, the previous client closed first, so one UDP exchange is in
    ''' flight at a time.
    ''' </summary>
    Public S As UDPState
    ''' <summary>
    ''' Set by receivecallback from the length field in the reply header, not from the datagram
    ''' length: 7 header bytes, plus the payload length, plus 2 checksum bytes.
    ''' </summary>
    Public UdpRcvSize As Integer
    ''' <summary>
    ''' Holds UDP_UNI_PEND_RCV while a unicast reply is awaited; only receivecallback sets it back
    ''' to UDP_UNI_RCV_IDLE, and it does so after copying the data.
    ''' </summary>
    Public UdpRcvState As Integer
    ''' <summary>
    ''' Upper bound 1280 gives 1281 bytes, the largest datagram either callback accepts; a later
    ''' reply overwrites an earlier one in place.
    ''' </summary>
    Public UdpRcvData(1280) As Byte 'Unicast及Broadcast共用
    ''' <summary>
    ''' True while the broadcast loop has a receive posted; the broadcast callback clears it on
    ''' every exit path so the loop can post the next receive.
    ''' </summary>
    Private bBroadCastRcv As Boolean
    Public Const UDP_UNI_RCV_IDLE As Integer = 0
    Public Const UDP_UNI_PEND_RCV As Integer = 1

    '---00/03/08追加---START---
    Public Const DATA_DUMMY As Byte = 255
    Public Const CHECK_SUM_DUMMY As Byte = 170
    Public Const CHECK_SUM_SIZE As Byte = 2

    ''' <summary>
    ''' Both the unicast and the broadcast sends target this port.
    ''' </summary>
    Public Const UDP_APL_DEST_PORT As Integer = 51010           'User定義

    Public Const TCP_APL_DEST_PORT As Integer = 51000

    Public Const TCP_BOOT_R01D_DEST_PORT As Integer = 50000
    Public Const TCP_BOOT_R02D_DEST_PORT As Integer = 50001
    Public Const TCP_BOOT_R02DN_DEST_PORT As Integer = 50002
    Public Const TCP_BOOT_P01DN_DEST_PORT As Integer = 50003
    '---00/03/08追加---END---

#End Region

    ''' <summary>
    ''' Kept from the last SendEthernetPacket call; it comes from objTcpClient and is not closed
    ''' here.
    ''' </summary>
    Private objNetStream As NetworkStream
    Private objTcpClient As TcpClient

    ''' <summary>
    ''' Fixed header lengths read before the payload: 4 bytes for BOOT replies and 7 for APL
    ''' replies.
    ''' </summary>
    Private Const GET_RCV_SIZE_BOOT As Integer = 4
    Private Const GET_RCV_SIZE_APL As Integer = 7

    Public Enum E_TCP_SND_TYPE
        BOOT = 0
        APL
    End Enum

    ''' <summary>
    ''' Produced by GetNetworkInterface and consumed by GetBroadCastAddress, which needs both the
    ''' host address and its mask.
    ''' </summary>
    Public Structure T_IP_INFO
        Dim ipAdr As System.Net.IPAddress
        Dim maskAdr As System.Net.IPAddress
    End Structure

    ''' <summary>
    ''' Returns True when both the send and the posting of the receive succeed (sndError is True on
    ''' success). The reply is not returned here: it arrives later in UdpRcvData through
    ''' receivecallback, and the WAIT_FOR_ETHER timer started here times that wait.
    ''' </summary>
    Public Function UdpSendPacketUnicast(ByVal ipAdr As IPAddress, ByVal sndData() As Byte, ByVal sndSize As Integer, ByRef pRcvData() As Byte, ByRef pRcvSize As Integer) As Boolean
        Dim udpClnt As UdpClient
        Dim sndError As Boolean = True
        ' Closing the previous client ends any receive still posted on it, so a stale reply cannot
        ' land after the new request is sent.
        If S IsNot Nothing Then S.u.Close()
        S = New UDPState
        S.e = New IPEndPoint(ipAdr, UDP_APL_DEST_PORT)
        S.u = New UdpClient
        With S.u
            Try
                .Send(sndData, sndSize, S.e)
            Catch ex As Exception
                sndError = False
            End Try
        End With
        ' Receiving is armed only when the send did not throw; otherwise the function returns
        ' False with UdpRcvState untouched.
        If sndError = True Then
            With S.u
                Try
                    ClrTimer(E_TIMER_ID.WAIT_FOR_ETHER)                        'T300:受信待ち
                    StartTimer(E_TIMER_ID.WAIT_FOR_ETHER)
                    ' Set before BeginReceive because the callback can run before the next line
                    ' does; setting it afterward could overwrite an idle state the callback had
                    ' already written.
                    UdpRcvState = UDP_UNI_PEND_RCV
                    .BeginReceive(AddressOf receivecallback, S)
                Catch ex As Exception
                    sndError = False
                End Try
            End With
        End If

        Return (sndError)
    End Function

    ''' <summary>
    ''' Blocks for the UDP_BC_SND period while replies are gathered into tNic(NicIndex).tmpIp and
    ''' GetDWRNum. It returns False only if the send throws; a scan that ends with no replies still
    ''' returns True. On exit it closes the client and leaves S as Nothing.
    ''' </summary>
    Public Function UdpSendPacketBroadcast(ByVal ipAdr As IPAddress, ByVal sndData() As Byte, ByVal sndSize As Integer, ByRef pRcvData() As Byte, ByRef pRcvSize As Integer) As Boolean
        Dim udpClnt As UdpClient
        Dim sndError As Boolean = True
        Dim rcvState As Integer = 0
        Dim pRes2 As IAsyncResult = Nothing
        If S IsNot Nothing Then S.u.Close()
        S = New UDPState
        S.e = New IPEndPoint(ipAdr, UDP_APL_DEST_PORT)
        S.u = New UdpClient
        With S.u
            Try
                ' Cleared before sending so the first loop pass always posts a receive.
                bBroadCastRcv = False
                ClrTimer(E_TIMER_ID.UDP_BC_SND)
                StartTimer(E_TIMER_ID.UDP_BC_SND)
                .Send(sndData, sndSize, S.e)
            Catch ex As Exception
                sndError = False
            End Try
        End With
        If sndError = True Then
            ' Pumps messages until the UDP_BC_SND timer reaches UDP_BROADCAST_SEND_500MSEC. Replies are gathered by the
            ' callback meanwhile, and a timeout is the normal end of a scan.
            Do
                My.Application.DoEvents()
                Select Case rcvState
                    Case 0
                        If (GetTimer(E_TIMER_ID.UDP_BC_SND) >= UDP_BROADCAST_SEND_500MSEC) Then
                            StopTimer(E_TIMER_ID.UDP_BC_SND)
                            sndError = True
                            Exit Do
                        End If
                        With S.u
                            Try
                                ' Only one receive is outstanding at a time; once the callback
                                ' clears the flag, the next pass posts another, so several units'
                                ' replies are taken one after another.
                                If bBroadCastRcv = False Then
                                    bBroadCastRcv = True
                                    pRes2 = .BeginReceive(AddressOf receivecallback_BroadCast, S)
                                End If
                            Catch ex As Exception
                                ' When posting a receive fails, state 1 stops further receives and
                                ' simply waits for the timer, so the call still ends normally.
                                rcvState = 1
                            End Try
                        End With
                    Case 1
                        If (GetTimer(E_TIMER_ID.UDP_BC_SND) >= UDP_BROADCAST_SEND_500MSEC) Then
                            StopTimer(E_TIMER_ID.UDP_BC_SND)
                            sndError = True
                            Exit Do
                        End If
                End Select

            Loop
        End If

        ' Closing here also ends the receive that is still posted when the timer expires, and it
        ' raises no error in this thread.
        S.u.Close()
        S = Nothing

        Return (sndError)
    End Function

    ''' <summary>
    ''' Handles one broadcast reply. It accepts only an ACK at byte 3 with CMD_DETECT_DEVICE at byte
    ''' 4, a big-endian payload length in bytes 5 and 6, the payload from byte 7 whose first four
    ''' bytes are an IPv4 address, and a big-endian checksum in the two bytes after the payload. Any
    ''' exception is swallowed, and the flag is cleared at the end.
    ''' </summary>
    Private Sub receivecallback_BroadCast(ByVal AR As IAsyncResult)
        Dim cntId As Integer
        Dim lenData As UShort
        Dim chkID As UShort
        Dim chkSum As UShort
        Dim ipAdr As IPAddress
        Dim u As UdpClient = CType(AR.AsyncState, UDPState).u
        Dim e As IPEndPoint = CType(AR.AsyncState, UDPState).e
        Dim dataDst As IPAddress = e.Address
        Dim rData() As Byte
        Dim dataIp(3) As Byte
        ipAdr = Nothing
        Try
            rData = u.EndReceive(AR, e)
            ' Datagrams shorter than the 7-byte header or larger than UdpRcvData are dropped
            ' before anything is copied.
            If rData.Length < 7 OrElse rData.Length > UdpRcvData.Length Then
                bBroadCastRcv = False
                Exit Sub
            End If

            For cntId = 0 To UBound(rData)                          'Local変数に受信分データ格納
                UdpRcvData(cntId) = rData(cntId)
            Next cntId

            If UdpRcvData(3) = CMD_ACK Then
                Select Case UdpRcvData(4)
                    Case CMD_DETECT_DEVICE                                        'Get IP Address Response

                        ' Example: bytes 5 and 6 of 0x00 0x04 give a length of 4, so the address
                        ' sits in bytes 7 to 10 and the checksum in bytes 11 and 12.
                        lenData = CType(UdpRcvData(5) * 256, UInt16) + CType(UdpRcvData(6), UInt16)
                        ' Requires the datagram to hold at least lenData + 9 bytes, so that both
                        ' checksum bytes exist (with length 4, at least 13 bytes), and requires at
                        ' least 4 payload bytes for the address.
                        If CInt(lenData) + 8 > UBound(rData) OrElse lenData < 4 Then
                            Exit Select
                        End If
                        ' The stored checksum is read from the two bytes right after the payload
                        ' and compared with the value CalcCheckSum_Ether computes from the
                        ' received header and payload.
                        chkID = CType(UdpRcvData(lenData + 7) * 256, UInt16) + CType(UdpRcvData(lenData + 8), UInt16)
                        chkSum = CalcCheckSum_Ether(UdpRcvData, 0, 7 + lenData)

                        If chkID = chkSum Then
                            For cntId = 0 To UBound(dataIp)         'Ref Param.に受信分データ格納
                                dataIp(cntId) = UdpRcvData(7 + cntId)
                            Next cntId
                            If GetIpAddressFormatFromBinaryData(dataIp, ipAdr) Then
                                ' A repeated address is counted once: it is appended to the list
                                ' and GetDWRNum rises only when the address is new.
                                If Not IsThereIPAdr(tNic(NicIndex).tmpIp, ipAdr) Then
                                    SetIPAdr(tNic(NicIndex).tmpIp, ipAdr)
                                    GetDWRNum += 1
                                End If
                            End If
                        End If
                End Select

            End If


        Catch ex As Exception
        End Try
        bBroadCastRcv = False
    End Sub


    ''' <summary>
    ''' Completes the single receive posted by UdpSendPacketUnicast and publishes the reply through
    ''' the module fields.
    ''' </summary>
    Private Sub receivecallback(ByVal AR As IAsyncResult)
        'UDP Uni-Cast用Callback
        Dim u As UdpClient = CType(AR.AsyncState, UDPState).u
        Dim e As IPEndPoint = CType(AR.AsyncState, UDPState).e
        Dim rData() As Byte
        ' A reset from the unit, or the client closed by the next send, ends the receive with an
        ' error; UdpRcvState then stays pending and the waiting command times out.
        Try
            rData = u.EndReceive(AR, e)
        Catch ex As Exception
            Exit Sub
        End Try
        Dim dataDst As IPAddress = e.Address
        Dim cntId As Integer

        ' An undersized or oversized datagram is ignored, leaving UdpRcvState pending until the
        ' waiting side times out.
        If rData.Length < 7 OrElse rData.Length > UdpRcvData.Length Then
            Exit Sub
        End If
        ' Example: bytes 5 and 6 of 0x00 0x0A give 10 + 2 + 7 = 19. The size is taken from the
        ' header even when the datagram is longer, and it is not checked against rData.Length.
        UdpRcvSize = CType(rData(5) * 256, UInt16) + CType(rData(6), UInt16) + 2 + 7
        For cntId = 0 To UBound(rData)
            UdpRcvData(cntId) = rData(cntId)
        Next cntId
        ' Written after the copy so that whoever sees idle finds the whole reply already in
        ' UdpRcvData.
        UdpRcvState = UDP_UNI_RCV_IDLE

    End Sub

    Public Function TrimStrIp(ByVal strIP As String) As String
        Dim IP1, IP2, IP3, IP4 As String
        IP1 = Mid(strIP, 1, 3)
        IP2 = Mid(strIP, 5, 3)
        IP3 = Mid(strIP, 9, 3)
        IP4 = Mid(strIP, 13, 3)
        IP1 = CStr(CInt(IP1))
        IP2 = CStr(CInt(IP2))
        IP3 = CStr(CInt(IP3))
        IP4 = CStr(CInt(IP4))
        TrimStrIp = IP1 & "." & IP2 & "." & IP3 & "." & IP4
    End Function


    ''' <summary>
    ''' Pings the target with a 500 ms timeout before connecting. Each failed ping waits through a
    ''' SoftWait(1) and then tries again, up to MAX_CONNECT_CNT + 1 pings in all. Any exception from
    ''' the ping or from Connect returns False, and the Ping object is disposed on both exits.
    ''' </summary>
    Public Function ConnectTarget(ByVal ipAdr As System.Net.IPAddress, ByVal intPort As Integer) As Boolean
        Dim ping As New System.Net.NetworkInformation.Ping
        Dim pingRep As PingReply
        Dim cnt As Integer
        ' Replaces objTcpClient on every call without closing the previous one, so
        ' DisconnectTarget acts only on the most recent connection.
        objTcpClient = New TcpClient
        Do
            My.Application.DoEvents()
            With objTcpClient
                Try
                    pingRep = ping.Send(ipAdr, 500)
                    If pingRep.Status = IPStatus.Success Then
                        .Connect(ipAdr, intPort)
                        Exit Do
                    Else
                        ' cnt starts at 0 and is tested before it is incremented, so with
                        ' MAX_CONNECT_CNT = 3 the fourth failed ping ends the attempt.
                        If cnt >= MAX_CONNECT_CNT Then
                            GoTo RET_ERR
                        End If
                        cnt = cnt + 1
                        SoftWait(1)
                    End If
                Catch ex As Exception
                    GoTo RET_ERR
                End Try
            End With
        Loop
        ping.Dispose()
        ConnectTarget = True
        Exit Function
RET_ERR:
        ping.Dispose()
        ConnectTarget = False
    End Function

    ''' <summary>
    ''' Closes the current objTcpClient. If ConnectTarget has never run, the Nothing reference
    ''' raises inside the Try and the result is False.
    ''' </summary>
    Public Function DisconnectTarget() As Boolean
        With objTcpClient
            Try
                .Close()
            Catch ex As Exception
                GoTo RET_ERR
            End Try
        End With
        DisconnectTarget = True
        Exit Function
RET_ERR:
        DisconnectTarget = False
    End Function

    ''' <summary>
    ''' Returns False rather than raising when objTcpClient is Nothing. Connected reflects the
    ''' socket's state as of its last operation.
    ''' </summary>
    Public Function IsConnect() As Boolean
        On Error GoTo RET_ERR
        IsConnect = objTcpClient.Connected
        Exit Function
RET_ERR:
        IsConnect = False
    End Function

    ''' <summary>
    ''' Sends sndSize bytes, then reads one framed reply into pRcvData: first the fixed header for
    ''' eType, then exactly the payload length the header declares. pRcvSize becomes header size
    ''' plus payload size. False means a closed peer, a timeout, a reply too large for pRcvData or
    ''' any other stream error.
    ''' </summary>
    Public Function SendEthernetPacket(ByVal eType As E_TCP_SND_TYPE, ByVal sndData() As Byte, ByVal sndSize As Integer, ByRef pRcvData() As Byte, ByRef pRcvSize As Integer) As Boolean
        Dim cntRead As Integer
        Dim rcvSizeRef As Integer
        Dim readSize As Integer
        Dim state As Integer = 0
        Dim totalReadSize As Integer = 0
        Dim headReadSize As Integer = 0
        ' objTcpClient is used here before the Try, so ConnectTarget must have set it first.
        objTcpClient.SendTimeout = TCP_SEND_TIMEOUT
        objTcpClient.ReceiveTimeout = TCP_RCV_TIMEOUT
        With objTcpClient
            Try
                ' A successful Write only means the bytes were handed to the socket; any failure
                ' shows up as an exception and goes to RET_ERR.
                objNetStream = .GetStream()
                With objNetStream
                    .Write(sndData, 0, sndSize)
                    Do
                        My.Application.DoEvents()
                        Select Case state
                            Case 0
                                Select Case eType
                                    Case E_TCP_SND_TYPE.BOOT
                                        ' The header carries the payload length: 4 bytes with
                                        ' length in bytes 2 and 3 for boot, 7 bytes with length in
                                        ' bytes 5 and 6 for application. It may come in several
                                        ' reads; a read of zero bytes means the peer closed.
                                        readSize = .Read(pRcvData, headReadSize, GET_RCV_SIZE_BOOT - headReadSize)
                                        If readSize <= 0 Then GoTo RET_ERR
                                        headReadSize = headReadSize + readSize
                                        If headReadSize = GET_RCV_SIZE_BOOT Then
                                            rcvSizeRef = CType(pRcvData(2) * 256, UInt16) + CType(pRcvData(3), UInt16)
                                            ' Checked before any payload is read, so the reply can
                                            ' never be written past the end of pRcvData. Example
                                            ' for APL: a length of 256 needs pRcvData to hold at
                                            ' least 263 bytes.
                                            If GET_RCV_SIZE_BOOT + rcvSizeRef > pRcvData.Length Then
                                                GoTo RET_ERR
                                            End If
                                            state = 1
                                        End If
                                    Case E_TCP_SND_TYPE.APL
                                        readSize = .Read(pRcvData, headReadSize, GET_RCV_SIZE_APL - headReadSize)
                                        If readSize <= 0 Then GoTo RET_ERR
                                        headReadSize = headReadSize + readSize
                                        If headReadSize = GET_RCV_SIZE_APL Then
                                            rcvSizeRef = CType(pRcvData(5) * 256, UInt16) + CType(pRcvData(6), UInt16)
                                            If GET_RCV_SIZE_APL + rcvSizeRef > pRcvData.Length Then
                                                GoTo RET_ERR
                                            End If
                                            state = 1
                                        End If
                                End Select
                            Case 1
                                Select Case eType
                                    Case E_TCP_SND_TYPE.BOOT
                                        readSize = .Read(pRcvData, GET_RCV_SIZE_BOOT + totalReadSize, rcvSizeRef - totalReadSize)
                                        ' When the header declares a zero length, the zero-byte
                                        ' read is not treated as a close: totalReadSize already
                                        ' equals rcvSizeRef, and pRcvSize becomes the header size
                                        ' alone.
                                        If readSize <= 0 AndAlso rcvSizeRef > totalReadSize Then
                                            GoTo RET_ERR
                                        End If
                                        totalReadSize = totalReadSize + readSize
                                        ' Payload reads continue at GET_RCV_SIZE_BOOT +
                                        ' totalReadSize, so partial reads are put together in
                                        ' order right after the header.
                                        If totalReadSize = rcvSizeRef Then
                                            pRcvSize = GET_RCV_SIZE_BOOT + rcvSizeRef
                                            Exit Do
                                        End If
                                    Case E_TCP_SND_TYPE.APL
                                        readSize = .Read(pRcvData, GET_RCV_SIZE_APL + totalReadSize, rcvSizeRef - totalReadSize)
                                        If readSize <= 0 AndAlso rcvSizeRef > totalReadSize Then
                                            GoTo RET_ERR
                                        End If
                                        totalReadSize = totalReadSize + readSize
                                        If totalReadSize = rcvSizeRef Then
                                            pRcvSize = GET_RCV_SIZE_APL + rcvSizeRef
                                            Exit Do
                                        End If
                                End Select
                        End Select

                    Loop

                End With
            Catch ex As Exception
                ' A read or write that exceeds TCP_RCV_TIMEOUT or TCP_SEND_TIMEOUT throws and ends
                ' here, returning False.
                GoTo RET_ERR
            End Try
        End With
        SendEthernetPacket = True
        Exit Function
RET_ERR:
        SendEthernetPacket = False
    End Function

    ''' <summary>
    ''' Busy-waits until GetTimer reports at least waitSec, pumping messages so the UI stays
    ''' responsive. It clears and restarts the same WAIT_FOR_ETHER timer that UdpSendPacketUnicast
    ''' starts, so calling it during a unicast wait resets that wait's timing.
    ''' </summary>
    Public Sub SoftWait(ByVal waitSec As Integer)
        ClrTimer(E_TIMER_ID.WAIT_FOR_ETHER)                        'T300:受信待ち
        StartTimer(E_TIMER_ID.WAIT_FOR_ETHER)
        Do
            My.Application.DoEvents()
            If waitSec <= GetTimer(E_TIMER_ID.WAIT_FOR_ETHER) Then
                StopTimer(E_TIMER_ID.WAIT_FOR_ETHER)
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Fills ptIP with the IPv4 addresses and masks of interfaces that are up and are neither
    ''' loopback nor tunnel, and returns how many it found. ptIP must already hold at least one
    ''' element, because each entry is written before the array grows. An error returns 0 and leaves
    ''' the array as far as it got.
    ''' </summary>
    Public Function GetNetworkInterface(ByRef ptIP() As T_IP_INFO) As Integer
        On Error GoTo RET_ERR
        Dim retCnt As Integer
        Dim listOfInterface() As Net.NetworkInformation.NetworkInterface = Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces() 'Get the List of Interface in the Local Machine
        Dim netCard As Net.NetworkInformation.NetworkInterface
        Dim ipProperties As Net.NetworkInformation.IPInterfaceProperties
        Dim unicastAddress As Net.NetworkInformation.UnicastIPAddressInformation

        retCnt = 0
        For Each netCard In listOfInterface
            ' Only operational, non-loopback, non-tunnel adapters are kept, and within them only
            ' InterNetwork (IPv4) addresses.
            If netCard.OperationalStatus = _
            Net.NetworkInformation.OperationalStatus.Up AndAlso netCard.NetworkInterfaceType <> _
            Net.NetworkInformation.NetworkInterfaceType.Loopback AndAlso netCard.NetworkInterfaceType <> _
            Net.NetworkInformation.NetworkInterfaceType.Tunnel Then
                ipProperties = netCard.GetIPProperties() 'Get the IPInterfaceProperties for every active interface with at least One IP address and its Gateway
                If Not ipProperties Is Nothing Then
                    For Each unicastAddress In ipProperties.UnicastAddresses 'Get all IpAddress object
                        If unicastAddress.Address.AddressFamily = AddressFamily.InterNetwork Then
                            ' Writes into the spare last slot, then grows the array by one, so a
                            ' spare slot always remains at the end.
                            ptIP(retCnt).ipAdr = unicastAddress.Address
                            ptIP(retCnt).maskAdr = unicastAddress.IPv4Mask
                            ReDim Preserve ptIP(UBound(ptIP) + 1)
                            retCnt = retCnt + 1
                        End If
                    Next
                End If
            End If
        Next
        ' Removes the spare slot. Starting from one element, the array ends with exactly retCnt
        ' entries, and with none when no address was found.
        ReDim Preserve ptIP(UBound(ptIP) - 1)
        Return (retCnt)
RET_ERR:
        Return (0)
    End Function


    ''' <summary>
    ''' Builds the broadcast address by keeping the host's bits inside the mask prefix and setting
    ''' every bit after it. Returns False when the mask bytes contain no clear bit, since isEnded is
    ''' then never set and no address is produced.
    ''' </summary>
    Public Function GetBroadCastAddress(ByVal ipInfo As T_IP_INFO, ByRef pIP As System.Net.IPAddress) As Boolean
        On Error GoTo RET_ERR
        Dim ipDatHost() As Byte
        Dim ipDatMask() As Byte
        Dim ipDatBrdCst() As Byte
        Dim cntId As Integer
        Dim cntIdBit As Integer
        Dim isEnded As Boolean = False
        Dim retSts As Boolean = False
        Dim maskCnt As Integer
        Dim maskCntIP As Integer

        ipDatHost = ipInfo.ipAdr.GetAddressBytes
        ipDatMask = ipInfo.maskAdr.GetAddressBytes
        ReDim ipDatBrdCst(UBound(ipDatHost))

        maskCnt = 0
        ' Counts the mask's leading set bits, testing each byte from Bit8Value(7) down to
        ' Bit8Value(0) and stopping at the first clear bit; any set bits after that point do not
        ' affect maskCnt.
        For cntId = 0 To UBound(ipDatMask)                          'Setting > Mask値 > IP換算'
            For cntIdBit = 0 To UBound(Bit8Value)
                If (ipDatMask(cntId) And Bit8Value(7 - cntIdBit)) <> 0 Then
                    maskCnt = maskCnt + 1
                Else
                    isEnded = True
                    Exit For
                End If
            Next cntIdBit
            If isEnded Then Exit For
        Next cntId
        If isEnded Then
            maskCntIP = 0                                           'Getting初期化
            For cntId = 0 To UBound(ipDatHost)                      'Getting Loop
                For cntIdBit = 0 To UBound(Bit8Value)
                    maskCntIP = maskCntIP + 1
                    ' Bit positions numbered past maskCnt are forced on, and positions within the
                    ' prefix copy the host bit. The result starts as all zeros, so each bit is
                    ' decided only here.
                    If maskCntIP > maskCnt Then ipDatBrdCst(cntId) = ipDatBrdCst(cntId) Or Bit8Value(7 - cntIdBit) _
                    Else ipDatBrdCst(cntId) = ipDatBrdCst(cntId) Or (ipDatHost(cntId) And Bit8Value(7 - cntIdBit))
                Next
            Next
            If GetIpAddressFormatFromBinaryData(ipDatBrdCst, pIP) Then
                retSts = True
            End If
        End If
        Return (retSts)
RET_ERR:
        Return (False)
    End Function

    ''' <summary>
    ''' Uses only the first four bytes of bDat. Fewer than four bytes, or a parse failure, returns
    ''' False and leaves pIpAdr unchanged.
    ''' </summary>
    Public Function GetIpAddressFormatFromBinaryData(ByVal bDat() As Byte, ByRef pIpAdr As IPAddress) As Boolean
        On Error GoTo RET_ERR
        Dim strIPAdr As String
        strIPAdr = bDat(0).ToString + "."
        strIPAdr = strIPAdr + bDat(1).ToString + "."
        strIPAdr = strIPAdr + bDat(2).ToString + "."
        strIPAdr = strIPAdr + bDat(3).ToString
        pIpAdr = Net.IPAddress.Parse(strIPAdr)
        Return (True)
RET_ERR:
        Return (False)
    End Function

    ''' <summary>
    ''' Formats the first four address bytes as dotted decimal; a Nothing address or fewer than four
    ''' bytes returns an empty string.
    ''' </summary>
    Public Function GetStringIpAddressFromIpAddress(ByVal ipAdr As IPAddress) As String
        On Error GoTo RET_ERR
        Dim ipDat() As Byte
        Dim strIp As String = ""
        ipDat = ipAdr.GetAddressBytes()
        strIp = strIp + ipDat(0).ToString + "."
        strIp = strIp + ipDat(1).ToString + "."
        strIp = strIp + ipDat(2).ToString + "."
        strIp = strIp + ipDat(3).ToString
        Return (strIp)
RET_ERR:
        Return ("")
    End Function

    ''' <summary>
    ''' Linear search with Equals. Lists built by SetIPAdr end in an empty slot, and reaching it
    ''' raises an error that the handler turns into False, the same answer as not found.
    ''' </summary>
    Public Function IsThereIPAdr(ByVal SrcIpAdr() As IPAddress, ByVal DstIpAdr As IPAddress) As Boolean
        On Error GoTo RET_ERR
        Dim cntId As Integer
        IsThereIPAdr = False
        For cntId = 0 To UBound(SrcIpAdr)
            If (SrcIpAdr(cntId).Equals(DstIpAdr)) Then
                IsThereIPAdr = True
                Exit Function
            End If
        Next cntId
        Exit Function
RET_ERR:
        Return (False)
    End Function

    ''' <summary>
    ''' Fills the trailing empty slot and then adds a new one, so the number of stored addresses is
    ''' always Length - 1. Example: after InitTmpIP the list is one empty slot; the first address
    ''' goes to index 0 and the length becomes 2.
    ''' </summary>
    Public Function SetIPAdr(ByRef pSrcIpAdr() As IPAddress, ByVal DstIpAdr As IPAddress) As Boolean
        On Error GoTo RET_ERR
        SetIPAdr = False
        pSrcIpAdr(UBound(pSrcIpAdr)) = DstIpAdr
        ReDim Preserve pSrcIpAdr(UBound(pSrcIpAdr) + 1)
        Return (True) 'Comp
RET_ERR:
        Return (False)
    End Function

    ''' <summary>
    ''' Leaves tNic with nicNum elements, each with a tmpIp holding one empty slot, ready for
    ''' SetIPAdr. When nicNum is 0, both loops are skipped and tNic is not touched.
    ''' </summary>
    Public Sub InitTmpIP(ByVal nicNum As Integer)
        Dim cntId As Integer
        Dim cntNic As Integer
        ' Each ReDim without Preserve discards the previous array, so only the last pass, which
        ' gives nicNum elements, matters.
        For cntId = 0 To nicNum - 1
            ReDim tNic(cntId)
        Next cntId
        For cntNic = 0 To nicNum - 1
            ReDim tNic(cntNic).tmpIp(0)
        Next cntNic

    End Sub

    ''' <summary>
    ''' Fills the destination label, its simuke index and destCode from bDest according to the
    ''' configured location, and the model index and name from bModel. Codes that match no case,
    ''' including the listed empty ones, leave those fields as they were. strIP is always recomputed
    ''' from ptComEther.ipAdr, so ipAdr should be set before the call.
    ''' </summary>
    Public Sub SetComEther(ByRef ptComEther As Mod_Define.T_COM_ETHER, ByVal bDest As Byte, ByVal bModel As Byte)
        Select Case IniFileData.location
            Case E_LOCATION.JAPAN
                Select Case bDest
                    Case 101
                        ptComEther.strDest = "WL"
                        ptComEther.simukeIndex = GetSimukeIndexFromStrDest(ptComEther.strDest)
                        ptComEther.destCode = bDest
                    Case 105
                        ptComEther.strDest = "WM"
                        ptComEther.simukeIndex = GetSimukeIndexFromStrDest(ptComEther.strDest)
                        ptComEther.destCode = bDest
                    Case 110
                        ptComEther.strDest = "WH"
                        ptComEther.simukeIndex = GetSimukeIndexFromStrDest(ptComEther.strDest)
                        ptComEther.destCode = bDest
                    Case 6
                        ptComEther.strDest = "JAB"
                        ptComEther.simukeIndex = GetSimukeIndexFromStrDest(ptComEther.strDest)
                        ptComEther.destCode = bDest
                    Case 114
                        ptComEther.strDest = "1.2G"
                        ptComEther.simukeIndex = GetSimukeIndexFromStrDest(ptComEther.strDest)
                        ptComEther.destCode = bDest
                    Case 115
                        ptComEther.strDest = "WL/WM/WH"
                        ptComEther.simukeIndex = GetSimukeIndexFromStrDest(ptComEther.strDest)
                        ptComEther.destCode = bDest
                    Case 116
                        ptComEther.strDest = "WH/B/1.2G"
                        ptComEther.simukeIndex = GetSimukeIndexFromStrDest(ptComEther.strDest)
                        ptComEther.destCode = bDest
                End Select

            Case E_LOCATION.USA
                Select Case bDest
                    Case E_DIR_MODULE.WL_SIMU
                        ptComEther.strDest = "U1424"
                        ptComEther.simukeIndex = GetSimukeIndexFromStrDest(ptComEther.strDest)
                        ptComEther.destCode = bDest
                    Case E_DIR_MODULE.WM_SIMU
                        ptComEther.strDest = "U3040"
                        ptComEther.simukeIndex = GetSimukeIndexFromStrDest(ptComEther.strDest)
                        ptComEther.destCode = bDest
                    Case E_DIR_MODULE.WH_SIMU
                        ptComEther.strDest = "U4250"
                        ptComEther.simukeIndex = GetSimukeIndexFromStrDest(ptComEther.strDest)
                        ptComEther.destCode = bDest
                    ' These codes are matched on purpose so that they assign nothing, leaving the
                    ' destination fields unchanged.
                    Case 25, 26, 27, 28

                End Select

            Case E_LOCATION.EUROPE
                Select Case bDest
                    Case E_DIR_MODULE.WL_CE
                        ptComEther.strDest = "CE3338"
                        ptComEther.simukeIndex = GetSimukeIndexFromStrDest(ptComEther.strDest)
                        ptComEther.destCode = bDest
                    Case E_DIR_MODULE.WM_CE
                        ptComEther.strDest = "CE4248"
                        ptComEther.simukeIndex = GetSimukeIndexFromStrDest(ptComEther.strDest)
                        ptComEther.destCode = bDest
                    Case E_DIR_MODULE.WH_CE
                        ptComEther.strDest = "CE5157"
                        ptComEther.simukeIndex = GetSimukeIndexFromStrDest(ptComEther.strDest)
                        ptComEther.destCode = bDest
                    Case E_DIR_MODULE.JAB_CE
                        ptComEther.strDest = "CE6267"
                        ptComEther.simukeIndex = GetSimukeIndexFromStrDest(ptComEther.strDest)
                        ptComEther.destCode = bDest
                    Case 37, 38, 39, 41, 42, 43, 45, 46, 47

                End Select

            Case E_LOCATION.CHINA

                Select Case bDest
                    Case E_DIR_MODULE.WL_CHASER
                        ptComEther.strDest = "CN2935"
                        ptComEther.simukeIndex = GetSimukeIndexFromStrDest(ptComEther.strDest)
                        ptComEther.destCode = bDest
                End Select

        End Select

        ' Uses the same code mapping as GetModelTypeIndexFromByteCode, and also stores the display
        ' name from ModelKindNameTable.
        Select Case bModel
            Case MODEL_CODE_DWR_R01D
                ptComEther.modelTypeIndex = E_MODEL_TYPE_INDEX.DWR_R01D
                ptComEther.strModelKind = ModelKindNameTable(E_MODEL_TYPE_INDEX.DWR_R01D)
            Case MODEL_CODE_DWR_R02D
                ptComEther.modelTypeIndex = E_MODEL_TYPE_INDEX.DWR_R02D
                ptComEther.strModelKind = ModelKindNameTable(E_MODEL_TYPE_INDEX.DWR_R02D)
            Case MODEL_CODE_DWR_R02DN
                ptComEther.modelTypeIndex = E_MODEL_TYPE_INDEX.DWR_R02DN
                ptComEther.strModelKind = ModelKindNameTable(E_MODEL_TYPE_INDEX.DWR_R02DN)
            Case MODEL_CODE_DWR_P01DN
                ptComEther.modelTypeIndex = E_MODEL_TYPE_INDEX.DWR_P01DN_ETHER
                ptComEther.strModelKind = ModelKindNameTable(E_MODEL_TYPE_INDEX.DWR_P01DN_ETHER)
        End Select
        ' Becomes an empty string when ipAdr is Nothing.
        ptComEther.strIP = GetStringIpAddressFromIpAddress(ptComEther.ipAdr)
    End Sub

    ''' <summary>
    ''' Maps the model byte in the same way as SetComEther; an unknown code returns the enum's zero
    ''' value.
    ''' </summary>
    Public Function GetModelTypeIndexFromByteCode(ByVal bModel As Byte) As E_MODEL_TYPE_INDEX
        Dim model As Mod_Top.E_MODEL_TYPE_INDEX = 0

        Select Case bModel
            Case MODEL_CODE_DWR_R01D
                model = E_MODEL_TYPE_INDEX.DWR_R01D
            Case MODEL_CODE_DWR_R02D
                model = E_MODEL_TYPE_INDEX.DWR_R02D
            Case MODEL_CODE_DWR_R02DN
                model = E_MODEL_TYPE_INDEX.DWR_R02DN
            Case MODEL_CODE_DWR_P01DN
                model = E_MODEL_TYPE_INDEX.DWR_P01DN_ETHER
        End Select
        Return (model)
    End Function

End Module
