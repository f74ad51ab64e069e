'************************************************************************************************
' Stand-in for a receiver unit (the real device can't be had here), for tries and tests.
' It answers the program's Ethernet protocol, as its senders and parsers build and read it:
'   UDP 51010  detect (0A) and connection request (0B), replies with a checksum, to the sender
'   TCP 51000  destination code (07), model code (01), version (02): 7-byte header + data
'   TCP boot port of its model (50000 R01D, 50001 R02D, 50002 R02DN, 50003 P01DN_ETHER):
'              enter self-program (05/06), page read (03/05), page write (03/06), reboot (05/05)
'              on Store, a byte store indexed by page address (unwritten bytes are &HFF).
' UDP binds every address (the search sends the detect to a NIC's broadcast address, 127.0.0.3
' in the test namespace) but answers loopback senders only; TCP binds the reported address, a
' loopback one.
'************************************************************************************************
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class ReceiverUnit

    Public Const UDP_PORT As Integer = 51010
    Public Const APL_PORT As Integer = 51000
    Private Const ACK As Byte = &H41
    Private Const NAK As Byte = &H4E

    ' Settings: what the unit reports.
    Public ModelCode As Byte
    Public DestinationCode As Byte
    Public Version As String
    Public Address As IPAddress

    ' Page store, indexed by the 16-bit address the program sends (pages from &H200 or &H600).
    Public ReadOnly Store(65535) As Byte
    ' Page reads and writes are served only between enter self-program and reboot.
    Public InSelfProgram As Boolean
    ' One line per request when set (the console program sets Console.Out).
    Public Trace As IO.TextWriter
    ' Faults a unit or its network may show: a NAK to the connection request (0B), each TCP 51000
    ' reply's header sent in two parts, or the 51000 connection closed instead of a reply.
    Public RefuseConnection As Boolean
    Public SplitReplies As Boolean
    Public DropReplies As Boolean

    Private udp As UdpClient
    Private ReadOnly listeners As New List(Of TcpListener)
    Private ReadOnly clients As New List(Of TcpClient)

    Public Sub New(model As Byte, dest As Byte, ver As String, ip As IPAddress)
        ModelCode = model
        DestinationCode = dest
        Version = ver
        Address = ip
        For i = 0 To UBound(Store)
            Store(i) = &HFF
        Next
    End Sub

    ' Boot port the program connects to for a model code; 0 for other codes.
    Public Shared Function BootPort(model As Byte) As Integer
        Select Case model
            Case 1 : Return 50000
            Case 3 : Return 50001
            Case 4 : Return 50002
            Case 5 : Return 50003
        End Select
        Return 0
    End Function

    Public Sub Start()
        udp = New UdpClient(New IPEndPoint(IPAddress.Any, UDP_PORT))
        RunThread(AddressOf UdpLoop)
        Listen(APL_PORT, AddressOf ServeApl)
        If BootPort(ModelCode) <> 0 Then Listen(BootPort(ModelCode), AddressOf ServeBoot)
    End Sub

    Public Sub [Stop]()
        udp.Close()
        For Each l In listeners
            l.Stop()
        Next
        listeners.Clear()
        SyncLock clients
            For Each c In clients.ToArray()
                c.Close()
            Next
        End SyncLock
    End Sub

    Private Shared Sub RunThread(body As ThreadStart)
        Dim t As New Thread(body)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub Log(text As String)
        If Trace IsNot Nothing Then Trace.WriteLine(text)
    End Sub

    ' Checksum as CalcCheckSum_Ether: (&H10000 - sum of bytes 0..count-1) And &HFFFF.
    Private Shared Function CheckSum(b() As Byte, count As Integer) As Integer
        Dim sum As Integer = 0
        For i = 0 To count - 1
            sum += b(i)
        Next
        Return (&H10000 - (sum And &HFFFF)) And &HFFFF
    End Function

    ' Application reply: kind, seq, channel, ACK/NAK, command, length (big-endian), data.
    Private Shared Function AplReply(req() As Byte, ok As Boolean, data() As Byte) As Byte()
        Dim head() As Byte = {req(0), req(1), req(2), If(ok, ACK, NAK), req(4), data.Length \ 256, data.Length Mod 256}
        Return head.Concat(data).ToArray()
    End Function

    '--- UDP 51010 --------------------------------------------------------------------------------
    Private Sub UdpLoop()
        Do
            Dim from As New IPEndPoint(IPAddress.Any, 0)
            Dim req() As Byte
            Try
                req = udp.Receive(from)
            Catch ex As Exception
                Exit Sub                                    ' closed by Stop
            End Try
            ' Request: 01 SEQ 00 RW CMD LH LL data.. CKH CKL; a short or ill-summed one is dropped,
            ' and so is any from off the machine (only loopback senders get a reply).
            If req.Length < 9 OrElse Not IPAddress.IsLoopback(from.Address) Then Continue Do
            Dim n As Integer = req(5) * 256 + req(6)
            If req.Length < n + 9 OrElse CheckSum(req, n + 7) <> req(n + 7) * 256 + req(n + 8) Then Continue Do
            Dim data() As Byte
            Select Case req(4)
                Case &HA : data = Address.GetAddressBytes()  ' detect: the unit's own address
                Case &HB : data = New Byte() {}              ' connection request
                Case Else : Continue Do
            End Select
            Dim ok As Boolean = Not (req(4) = &HB AndAlso RefuseConnection)
            Dim rep() As Byte = AplReply(req, ok, data)
            Dim sum As Integer = CheckSum(rep, rep.Length)
            rep = rep.Concat(New Byte() {sum \ 256, sum Mod 256}).ToArray()
            udp.Send(rep, rep.Length, from)
            Log("UDP " & from.ToString() & " cmd " & req(4).ToString("X2") & " -> " & If(ok, "ACK", "NAK"))
        Loop
    End Sub

    '--- TCP --------------------------------------------------------------------------------------
    Private Sub Listen(port As Integer, serve As Func(Of NetworkStream, Boolean))
        Dim l As New TcpListener(Address, port)
        l.Start()
        listeners.Add(l)
        RunThread(Sub() AcceptLoop(l, serve))
    End Sub

    ' Accepts connection after connection; each is served on its own thread until the peer closes.
    Private Sub AcceptLoop(l As TcpListener, serve As Func(Of NetworkStream, Boolean))
        Do
            Dim c As TcpClient
            Try
                c = l.AcceptTcpClient()
            Catch ex As Exception
                Exit Sub                                    ' closed by Stop
            End Try
            SyncLock clients
                clients.Add(c)
            End SyncLock
            RunThread(Sub()
                          Try
                              Dim s As NetworkStream = c.GetStream()
                              Do While serve(s)
                              Loop
                          Catch ex As Exception
                          End Try
                          c.Close()
                          SyncLock clients
                              clients.Remove(c)
                          End SyncLock
                      End Sub)
        Loop
    End Sub

    ' Reads exactly count bytes; Nothing when the peer closes first.
    Private Shared Function ReadFully(s As NetworkStream, count As Integer) As Byte()
        Dim b(count - 1) As Byte
        Dim got As Integer = 0
        Do While got < count
            Dim r As Integer = s.Read(b, got, count - got)
            If r <= 0 Then Return Nothing
            got += r
        Loop
        Return b
    End Function

    ' TCP 51000: 01 SEQ 00 RW CMD LH LL data.. CKH CKL -> 01 SEQ 00 ACK CMD LH LL data, no more bytes
    ' than the length says (the next reply follows right after it).
    Private Function ServeApl(s As NetworkStream) As Boolean
        Dim head() As Byte = ReadFully(s, 7)
        If head Is Nothing OrElse DropReplies Then Return False
        Dim rest() As Byte = ReadFully(s, head(5) * 256 + head(6) + 2)
        If rest Is Nothing Then Return False
        Dim req() As Byte = head.Concat(rest).ToArray()
        Dim n As Integer = req.Length - 2
        Dim data() As Byte = Nothing
        If CheckSum(req, n) = req(n) * 256 + req(n + 1) Then
            Select Case req(4)
                Case &H7 : data = New Byte() {DestinationCode}
                Case &H1 : data = New Byte() {ModelCode}
                Case &H2 : data = Text.Encoding.ASCII.GetBytes(Version.PadRight(8).Substring(0, 8))
            End Select
        End If
        Dim rep() As Byte = AplReply(req, data IsNot Nothing, If(data, New Byte() {}))
        If SplitReplies Then
            s.Write(rep, 0, 3)
            Thread.Sleep(100)
            s.Write(rep, 3, rep.Length - 3)
        Else
            s.Write(rep, 0, rep.Length)
        End If
        Log("TCP " & APL_PORT & " cmd " & req(4).ToString("X2") & " -> " & If(data IsNot Nothing, "ACK", "NAK"))
        Return True
    End Function

    ' Boot port: 01 SEQ LH LL TGT CMD [AH AL [32 bytes]] -> 01 SEQ 00 LL TGT CMD ACK [32 bytes].
    Private Function ServeBoot(s As NetworkStream) As Boolean
        Dim head() As Byte = ReadFully(s, 4)
        If head Is Nothing Then Return False
        Dim body() As Byte = ReadFully(s, head(2) * 256 + head(3))
        If body Is Nothing Then Return False
        Dim ok As Boolean = False
        Dim data() As Byte = New Byte() {}
        Dim adr As Integer = -1
        Select Case body(0) * 256 + body(1)
            Case &H506                                      ' main CPU: enter self-program
                InSelfProgram = True
                ok = True
            Case &H505                                      ' main CPU: reboot request
                InSelfProgram = False
                ok = True
            Case &H305, &H306                               ' page read / page write
                adr = body(2) * 256 + body(3)
                ok = InSelfProgram AndAlso adr + 32 <= Store.Length
                If ok Then
                    SyncLock Store
                        If body(1) = &H5 Then
                            data = New Byte(31) {}
                            Array.Copy(Store, adr, data, 0, 32)
                        Else
                            Array.Copy(body, 4, Store, adr, 32)
                        End If
                    End SyncLock
                End If
        End Select
        Dim rep() As Byte = New Byte() {head(0), head(1), 0, 3 + data.Length, body(0), body(1), If(ok, ACK, NAK)}.Concat(data).ToArray()
        s.Write(rep, 0, rep.Length)
        Log("boot " & body(0).ToString("X2") & "/" & body(1).ToString("X2") & If(adr >= 0, " " & adr.ToString("X4"), "") & " -> " & If(ok, "ACK", "NAK"))
        Return True
    End Function

End Class
