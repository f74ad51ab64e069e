' Drives a device over the Form_Top serial port with framed binary commands: reading the firmware
' version and band code, reading and writing EEPROM pages of the main CPU and of the transmitter
' or receiver, writing and verifying a channel plan page by page, and resetting the main CPU
' through boot-loader commands. Every command builds a byte frame, clears the shared RxBuffer and
' resets RxReceivedIndex and ReadRequestByteCount, then hands the frame to fncSendBinary.
' fncSendBinary writes the frame and waits for a reply whose status at offset 3 is ACK or NAK,
' retrying up to MAX_SEND_RETRY times. Callers then read payload bytes from RxBuffer starting at
' offset 4. Every command except the boot-loader one closes the port when fncSendBinary reports
' failure. The model index picks the command byte, and for channel plans the S-series receivers
' are handled on two channels.
Option Strict Off
Option Explicit On
Module Mod_CommandUSB

    ''' <summary>
    ''' Number of NAK or timed-out attempts fncSendBinary makes before it returns RCV_FAIL; an ACK
    ''' ends the loop at once.
    ''' </summary>
    Public Const MAX_SEND_RETRY As Short = 10

    ''' <summary>
    ''' Status byte of a reply: the same ACK and NAK codes as the Ethernet side.
    ''' </summary>
    Public Const ACK_OK As Byte = CMD_ACK
    Public Const ACK_NG As Byte = CMD_NAK

    ''' <summary>
    ''' Command bytes placed at frame offset 4; which one is sent depends on the model index or on
    ''' the channel-plan target.
    ''' </summary>
    Private Const CMD_READ_MAIN_CPU_VERSION As Byte = &H0
    Private Const CMD_READ_MAIN_CPU_VERSION_FOR_S0XD As Byte = &H3A
    Private Const CMD_READ_BAND_CODE As Byte = &H39
    Private Const CMD_READ_MAIN_EEPROM_PAGE As Byte = &H7
    Private Const CMD_WRITE_MAIN_EEPROM_PAGE As Byte = &H8
    Private Const CMD_TX_READ_EEPROM_PAGE As Byte = &H9
    Private Const CMD_RX1_READ_EEPROM_PAGE As Byte = &H1D

    ''' <summary>
    ''' Channel-plan targets passed to the page read and write helpers, each of which maps a target
    ''' to its own read or write command byte.
    ''' </summary>
    Public Const CMD_TARGET_CHANNEL_PLAN_TX As Byte = &H4
    Public Const CMD_TARGET_CHANNEL_PLAN_RX1 As Byte = &H5
    Public Const CMD_TARGET_CHANNEL_PLAN_RX2 As Byte = &H6

    ''' <summary>
    ''' Mode values understood by subSendEnterBootLoaderForMainCpu; SubResetMainCPU sends the first
    ''' before the reset and the second after the port reopens.
    ''' </summary>
    Public Const MODE_ENTER_BOOT_LOADER As Short = 8
    Public Const MODE_ENTER_APPLY As Short = 9

    ''' <summary>
    ''' Bytes per page: 8 for the main-CPU EEPROM, 32 for a transmitter or receiver page. The copy
    ''' loops fill exactly this many entries, so a shorter buffer raises an index error, which the
    ''' On Error handlers turn into False.
    ''' </summary>
    Public Const MAX_MAIN_EEPROM_PAGE As Integer = 8
    Public Const MAX_TX_EEPROM_PAGE As Integer = 32

    ''' <summary>
    ''' Return codes of fncSendBinary: RCV_ACK after an acknowledged reply, RCV_FAIL after the
    ''' retries run out or after an exception.
    ''' </summary>
    Public Const RCV_ACK As Short = &H0
    Public Const RCV_FAIL As Short = &H1
    ''' <summary>
    ''' Result of the version and band-code reads: NAK when the device's last reply carried ACK_NG,
    ''' NG for any other failure.
    ''' </summary>
    Public Enum E_RET_USB
        OK = &H0
        NAK = &H1
        NG = &H2
    End Enum

    ''' <summary>
    ''' Shared wait state of fncSendBinary, set to Sts_Wait before each attempt and moved to Sts_ACK
    ''' or Sts_NAK by the reply check. Sts_TimeOut is not set in this module, so the wait ends on a
    ''' timeout only when code outside it writes that value.
    ''' </summary>
    Public ComStatus As Short

    Public Const Sts_Send As Short = &H0
    Public Const Sts_Wait As Short = &H1
    Public Const Sts_RcvCR As Short = &H2
    Public Const Sts_ACK As Short = &H3
    Public Const Sts_NAK As Short = &H4
    Public Const Sts_TimeOut As Short = &H5

    ''' <summary>
    ''' Used twice by SubResetMainCPU: as the timer count to wait through after the reset, and as
    ''' the limit on port-open attempts.
    ''' </summary>
    Public Const MAX_RETRY_PORT_OPEN As Integer = 10
    '******************************************************************************
    '   Function Name   :   SubSendReadEepromPage_Address
    '                       Send Current define priority address to target device. 
    '******************************************************************************
    Public Function SubSendReadEepromPage_Address(ByVal eIndex As Mod_Top.E_MODEL_TYPE_INDEX, _
                                                   ByVal srcAdr As Integer, _
                                                   ByRef pReadAdr() As Integer) As Boolean
        ' Sends an EEPROM page read and returns the reply as a list of 16-bit values. Unsupported
        ' models and send failures both give False.
        Dim sendData(6) As Byte
        Dim redData As Integer
        Dim received As Boolean = True
        Dim adrByte(2) As Byte

        ' Bytes 1 and 2 (0 and 4) count the four bytes after offset 2, that is offsets 3 to 6.
        ' This is the same high-first length layout that fncSendBinary reads from replies.
        sendData(0) = 2
        sendData(1) = 0
        sendData(2) = 4
        sendData(3) = 3

        ' Transmitter-family models, including DWR_P01DN_USB, use the TX page read, and the three
        ' S-series receivers use the RX1 read. Any other model jumps to END_FUNC and returns False
        ' without sending.
        Select Case eIndex
            Case Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01_E, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01_E, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_02, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01N, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_02N, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_P01DN_USB, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_03N
                sendData(4) = CMD_TX_READ_EEPROM_PAGE '&H9 = READ_DWT_EEPROM
            Case Mod_Top.E_MODEL_TYPE_INDEX.DWR_S01D, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02D, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02DN
                'receive RX
                sendData(4) = CMD_RX1_READ_EEPROM_PAGE '&H1D = READ_DWR_EEPROM
            Case Else
                received = False
                GoTo END_FUNC
        End Select
        ' The address goes high byte first: &H220 gives &H02, then &H20. CByte throws for an
        ' address outside 0 to &HFFFF, and with no error handler here the exception reaches the
        ' caller.
        adrByte(0) = CByte(srcAdr \ &H100)
        adrByte(1) = CByte(srcAdr Mod &H100)
        sendData(5) = adrByte(0)
        sendData(6) = adrByte(1)

        ' The shared receive state is cleared before sending, so bytes from an earlier reply
        ' cannot count toward fncSendBinary's length check.
        clearRxBuffer()

        RxReceivedIndex = 0             '2010.10.04
        ReadRequestByteCount = -1       '2010.10.04

        If fncSendBinary(sendData) = RCV_FAIL Then
            CloseComPort()
            received = False
        Else
            ' Offset 4 holds a count n, and ReDim makes n + 1 entries, each built low byte first.
            ' With n = 1 and bytes &H20, &H02, &H00, &H01 at offsets 5 to 8, the result is {&H220,
            ' &H100}.
            redData = RxBuffer(4)

            ReDim pReadAdr(redData)

            For i As Integer = 0 To redData
                pReadAdr(i) = RxBuffer(5 + (2 * i)) + &H100 * RxBuffer(6 + (2 * i))
            Next i
        End If

        Return received

END_FUNC:
        Return False
    End Function
    '******************************************************************************
    '   Function Name   :   SubSendReadEepromPage_Destination
    '                       Send destination device address to target Device.     
    '******************************************************************************
    Public Function SubSendReadEepromPage_Destination(ByVal eIndex As Mod_Top.E_MODEL_TYPE_INDEX, _
                                                    ByVal srcAdr As Integer, _
                                                    ByRef pDstSts As Byte) As Boolean
        ' Sends the same page-read frame as SubSendReadEepromPage_Address but keeps only the byte
        ' at offset 5 for the caller.
        Dim sendData(6) As Byte
        Dim received As Boolean = True
        Dim adrByte(2) As Byte

        sendData(0) = 2
        sendData(1) = 0
        sendData(2) = 4
        sendData(3) = 3

        Select Case eIndex
            Case Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01_E, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01_E, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_02, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01N, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_02N, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_P01DN_USB, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_03N
                sendData(4) = CMD_TX_READ_EEPROM_PAGE '&H9 = READ_DWT_EEPROM
            Case Mod_Top.E_MODEL_TYPE_INDEX.DWR_S01D, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02D, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02DN
                sendData(4) = CMD_RX1_READ_EEPROM_PAGE '&H1D = READ_DWR_EEPROM
            Case Else
                ' Unsupported models return False before anything is sent, leaving pDstSts
                ' unchanged.
                Return False
        End Select
        adrByte(0) = CByte(srcAdr \ &H100)
        adrByte(1) = CByte(srcAdr Mod &H100)
        sendData(5) = adrByte(0)
        sendData(6) = adrByte(1)

        clearRxBuffer()

        RxReceivedIndex = 0             '2010.10.04
        ReadRequestByteCount = -1       '2010.10.04

        ' After a failure pDstSts keeps whatever value the caller passed in.
        If fncSendBinary(sendData) = RCV_FAIL Then
            CloseComPort()
            received = False
        Else
            pDstSts = RxBuffer(5)
            received = True

        End If
        Return received
    End Function
    '******************************************************************************
    '   Function Name   :   SubSendReadMainCPUVersion
    '******************************************************************************
    Public Function SubSendReadMainCPUVersion(ByVal eIndex As Mod_Top.E_MODEL_TYPE_INDEX, ByRef pStrVer As String) As E_RET_USB
        ' Reads the firmware version string; the model picks both the command byte and how many
        ' characters the reply carries.
        Dim sendData(4) As Byte
        Dim uRet As E_RET_USB = E_RET_USB.OK


        On Error GoTo ErrFunc

        sendData(0) = 2
        sendData(1) = 0
        ' Length byte 2 covers offsets 3 and 4 of this 5-byte frame.
        sendData(2) = 2
        sendData(3) = 3

        ' DWR_P01DN_USB joins the receivers here, although the EEPROM page reads treat it as a
        ' transmitter model.
        Select Case eIndex
            Case Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01_E, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01_E, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_02, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01N, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_02N, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_03N
                sendData(4) = CMD_READ_MAIN_CPU_VERSION
            Case Mod_Top.E_MODEL_TYPE_INDEX.DWR_S01D, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02D, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02DN, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_P01DN_USB
                sendData(4) = CMD_READ_MAIN_CPU_VERSION_FOR_S0XD
            Case Else
                Return E_RET_USB.NG
        End Select

        clearRxBuffer()

        RxReceivedIndex = 0             '2010.10.04
        ReadRequestByteCount = -1       '2010.10.04

        If fncSendBinary(sendData) = RCV_FAIL Then
            Select Case eIndex
                Case Mod_Top.E_MODEL_TYPE_INDEX.DWR_S01D, _
                     Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02D, _
                     Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02DN, _
                     Mod_Top.E_MODEL_TYPE_INDEX.DWR_P01DN_USB
                    ' RxBuffer still holds the last reply, so ACK_NG at offset 3 means the device
                    ' refused the command (NAK), and anything else counts as NG. Only the receiver
                    ' models are sorted this way; a transmitter model's failure is NG.
                    If RxBuffer(3) = ACK_NG Then
                        uRet = E_RET_USB.NAK
                    Else
                        uRet = E_RET_USB.NG
                    End If
                Case Else
                    uRet = E_RET_USB.NG
            End Select
            CloseComPort()
        Else
            ' pStrVer is reset only on success; after a failure it keeps whatever the caller
            ' passed in.
            pStrVer = ""

            Select Case eIndex
                Case Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01, _
                     Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01, _
                     Mod_Top.E_MODEL_TYPE_INDEX.DWM_01, _
                     Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01_E, _
                     Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01_E, _
                     Mod_Top.E_MODEL_TYPE_INDEX.DWM_02, _
                     Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01N, _
                     Mod_Top.E_MODEL_TYPE_INDEX.DWM_02N, _
                     Mod_Top.E_MODEL_TYPE_INDEX.DWM_03N
                    ' Transmitter models return eight characters at offsets 4 to 11, each byte
                    ' turned into a character with Chr.
                    For i As Short = 0 To 7
                        pStrVer = pStrVer & Chr(RxBuffer(4 + i))
                    Next
                    uRet = E_RET_USB.OK
                Case Mod_Top.E_MODEL_TYPE_INDEX.DWR_S01D, _
                     Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02D, _
                     Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02DN, _
                     Mod_Top.E_MODEL_TYPE_INDEX.DWR_P01DN_USB
                    ' Receiver models return four characters at offsets 4 to 7.
                    For i As Short = 0 To 3
                        pStrVer = pStrVer & Chr(RxBuffer(4 + i))
                    Next
                    uRet = E_RET_USB.OK
            End Select
        End If

        Return uRet

' Any runtime error, such as an index error on RxBuffer, ends here as NG.
ErrFunc:

        Return E_RET_USB.NG

    End Function
    '******************************************************************************
    '   Function Name   :   SubSendReadBandCode
    '******************************************************************************
    Public Function SubSendReadBandCode(ByVal eIndex As Mod_Top.E_MODEL_TYPE_INDEX, ByRef pBandCode As Byte) As E_RET_USB
        ' Reads a one-byte band code from the four listed receiver models only. For every other
        ' model it sends nothing and returns OK with pBandCode unchanged, so the result alone does
        ' not tell a skipped read from a real one.
        Dim sendData(4) As Byte
        Dim uRet As E_RET_USB = E_RET_USB.OK


        On Error GoTo ErrFunc

        If eIndex = Mod_Top.E_MODEL_TYPE_INDEX.DWR_S01D Or _
           eIndex = Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02D Or _
           eIndex = Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02DN Or _
           eIndex = Mod_Top.E_MODEL_TYPE_INDEX.DWR_P01DN_USB Then

            sendData(0) = 2
            sendData(1) = 0
            sendData(2) = 2
            sendData(3) = 3

            sendData(4) = CMD_READ_BAND_CODE

            clearRxBuffer()

            RxReceivedIndex = 0             '2010.10.04
            ReadRequestByteCount = -1       '2010.10.04
            If fncSendBinary(sendData) = RCV_FAIL Then
                ' Uses the same NAK-or-NG sorting as the version read, based on the status left at
                ' RxBuffer offset 3.
                If RxBuffer(3) = ACK_NG Then
                    uRet = E_RET_USB.NAK
                Else
                    uRet = E_RET_USB.NG
                End If
                CloseComPort()
            Else
                ' The band code is the first payload byte.
                pBandCode = RxBuffer(4)
                uRet = E_RET_USB.OK
            End If
        Else
            uRet = E_RET_USB.OK
        End If

        Return uRet

ErrFunc:

        Return E_RET_USB.NG
    End Function
    '******************************************************************************
    '   Function Name   :   SubWriteChannelPlan
    '******************************************************************************
    Public Function SubWriteChannelPlan(ByVal tEep() As Mod_Define.T_EEPROM_DATA, _
                                        ByVal eIndex As Mod_Top.E_MODEL_TYPE_INDEX) As Boolean
        ' Writes every page, reads them back and compares them, then reconciles band code and
        ' destination for the listed transmitter models. The first failing step returns False and
        ' later steps do not run, so after a failed compare the new pages are still written.
        Dim readEep1() As Mod_Define.T_EEPROM_DATA = Nothing
        Dim readEep2() As Mod_Define.T_EEPROM_DATA = Nothing
        On Error GoTo ErrFunc

        ' The read-back arrays get the same length as tEep because
        ' subSendReadPageDataForChannelPlan derives each page's start address from the array
        ' length. ReDim Preserve on a Nothing array simply allocates it.
        ReDim Preserve readEep1(UBound(tEep))
        ReDim Preserve readEep2(UBound(tEep))
        For indexCnt As Integer = 0 To UBound(tEep)
            ' Each element is initialised before the read-back stores bytes into its data field.
            readEep1(indexCnt).Initialize()
            readEep2(indexCnt).Initialize()
        Next

        If Not writeChannelPlan(tEep, eIndex) Then
            GoTo ErrFunc
        End If


        ' readEep2 is filled only for the S-series receivers, whose second channel is read back
        ' too.
        If Not readChannelPlanForEraseOrWrite(tEep, eIndex, readEep1, readEep2) Then
            GoTo ErrFunc
        End If


        If Not compareBuffer(eIndex, tEep, readEep1, readEep2) Then
            GoTo ErrFunc
        End If

        ' DWR_P01DN_USB is written and verified as a transmitter but is left out of the band-code
        ' and destination step.
        Select Case eIndex
            Case Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01_E, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01_E, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_02, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01N, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_02N, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_03N
                If Not check_BandcodeAndDestination(eIndex) Then
                    GoTo ErrFunc
                End If
        End Select

        Return True

ErrFunc:

        Return False

    End Function
    '******************************************************************************
    '   Function Name   :   SubReadChannelPlan
    '******************************************************************************
    Public Function SubReadChannelPlan(ByRef ptEep() As Mod_Define.T_EEPROM_DATA, _
                                       ByVal eIndex As Mod_Top.E_MODEL_TYPE_INDEX) As Boolean
        ' The caller must size ptEep beforehand. Its length selects the start-address layout, its
        ' upper bound sets the page count, and the results are stored into its existing elements.
        On Error GoTo ErrFunc

        If Not readChannelPlanForRead(ptEep, eIndex) Then
            GoTo ErrFunc
        End If
        Return True

ErrFunc:

        Return False

    End Function
    '******************************************************************************
    '   Function Name   :   SubResetMainCPU
    '******************************************************************************
    Public Function SubResetMainCPU(ByVal strPortName As String) As Boolean
        ' Puts the main CPU into its boot loader, closes the port while it resets, and waits. It
        ' then tries to reopen the port and, once the port is open, sends the apply mode. The
        ' result is True only when the port reopened and that last command was acknowledged.
        On Error GoTo ErrFunc

        Dim recPortCount As Integer = 0
        Dim timerCount As Integer
        Dim receivedPort As Boolean = False

        ' Sent enter boot Loader Mode.
        If Not subSendEnterBootLoaderForMainCpu(MODE_ENTER_BOOT_LOADER) Then
            GoTo ErrFunc
        End If

        ' Device reset wait.
        CloseComPort()
        ClrTimer(E_TIMER_ID.USB_PORT_OPEN)

        ' Busy wait that keeps the UI responsive through DoEvents until the timer count passes
        ' MAX_RETRY_PORT_OPEN. The unit of a count is set by the timer code, not here.
        StartTimer(E_TIMER_ID.USB_PORT_OPEN)
        Do
            My.Application.DoEvents()
            timerCount = GetTimer(E_TIMER_ID.USB_PORT_OPEN)
        Loop While timerCount <= MAX_RETRY_PORT_OPEN

        ClrTimer(E_TIMER_ID.USB_PORT_OPEN)

        Do
            My.Application.DoEvents()
            ' With Option Strict Off, any nonzero count tests as True. Each tick clears the timer
            ' and makes one open attempt, so attempts are paced by the timer. The count check runs
            ' before the open, so at most ten attempts are made before the loop gives up with
            ' receivedPort still False.
            If GetTimer(E_TIMER_ID.USB_PORT_OPEN) Then
                ClrTimer(E_TIMER_ID.USB_PORT_OPEN)
                recPortCount += 1

                If recPortCount > MAX_RETRY_PORT_OPEN Then
                    Exit Do
                End If

                If OpenComPort(strPortName) = True Then
                    receivedPort = True
                    Exit Do
                End If
            End If
        Loop

        If receivedPort Then
            If Not subSendEnterBootLoaderForMainCpu(MODE_ENTER_APPLY) Then
                GoTo ErrFunc
            End If
        End If

        Return receivedPort

ErrFunc:
        Return False

    End Function
    '******************************************************************************
    '   Function Name   :   check_BandcodeAndDestination
    '******************************************************************************
    Private Function check_BandcodeAndDestination(ByVal eIndex As Mod_Top.E_MODEL_TYPE_INDEX) As Boolean
        ' Compares two values held in both the transmitter EEPROM and the main-CPU EEPROM. Where
        ' they differ, the main copy is overwritten with &HFF rather than with the transmitter
        ' value. Matching values cause no write.
        Const noCheckBandcodeTx As Byte = &HFF
        Const noCheckBandcodeMain As Byte = &HFF
        On Error GoTo ErrFunc

        Dim readBandCodeTx As Byte = &HFF
        Dim readBandCodeMain As Byte = &HFF
        Dim readDestinationTx As Byte = &HFF
        Dim readDestinationMain As Byte = &HFF
        ' Buffers are sized to the page lengths the read helpers copy: 32 bytes for transmitter
        ' pages, 8 for main pages.
        Dim readBuffEepTx(MAX_TX_EEPROM_PAGE - 1) As Byte
        Dim eepRomData1(7) As Byte
        Dim readBuffEepDest(MAX_TX_EEPROM_PAGE - 1) As Byte
        Dim eepRomData2(7) As Byte

        If Not SubPageReadTXEepRom(eIndex, &H220, readBuffEepTx) Then
            GoTo ErrFunc
        End If

        ' Band code: byte 0 of transmitter page &H220 is compared with byte 0 of main page &H18.
        readBandCodeTx = readBuffEepTx(0)

        If Not SubPageReadMainEepRom(&H18, eepRomData1) Then
            GoTo ErrFunc
        End If

        readBandCodeMain = eepRomData1(0)

        If readBandCodeTx <> readBandCodeMain Then
            ' Only byte 0 changes. The other seven bytes are written back exactly as read, because
            ' a main-EEPROM write always covers the whole 8-byte page.
            eepRomData1(0) = noCheckBandcodeTx

            If Not SubPageWriteMainEepRom(&H18, eepRomData1) Then
                GoTo ErrFunc
            End If
        End If

        If Not SubPageReadTXEepRom(eIndex, &H0, readBuffEepDest) Then
            GoTo ErrFunc
        End If

        ' Destination: byte 0 of transmitter page &H0 is compared with byte 7 of main page &H10.
        readDestinationTx = readBuffEepDest(0)

        If Not SubPageReadMainEepRom(&H10, eepRomData2) Then
            GoTo ErrFunc
        End If

        readDestinationMain = eepRomData2(7)

        If readDestinationTx <> readDestinationMain Then
            eepRomData2(7) = noCheckBandcodeMain

            If Not SubPageWriteMainEepRom(&H10, eepRomData2) Then
                GoTo ErrFunc
            End If
        End If

        Return True

ErrFunc:

        Return False
    End Function
    '******************************************************************************
    '   Function Name   :   SubPageReadTXEepRom
    '******************************************************************************
    Public Function SubPageReadTXEepRom(ByVal eIndex As Mod_Top.E_MODEL_TYPE_INDEX, _
                                        ByVal readAdr As Integer, _
                                        ByRef pData() As Byte) As Boolean

        ' Reads one 32-byte page from the transmitter or receiver EEPROM into pData. pData is
        ' never resized, so it must already hold at least 32 bytes. Failures, including an index
        ' error, return False.
        Dim received As Boolean = False
        Dim sendByte(6) As Byte
        Dim i As Integer
        Dim adrByte(1) As Byte
        On Error GoTo ErrFunc

        sendByte(0) = 2
        sendByte(1) = 0
        sendByte(2) = 4
        sendByte(3) = 3

        Select Case eIndex
            Case Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01_E, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01_E, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_02, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01N, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_02N, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_P01DN_USB, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_03N
                sendByte(4) = CMD_TX_READ_EEPROM_PAGE
            Case Mod_Top.E_MODEL_TYPE_INDEX.DWR_S01D, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02D, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02DN
                sendByte(4) = CMD_RX1_READ_EEPROM_PAGE
            Case Else
                received = False
                GoTo ErrFunc
        End Select

        ' High byte first, as in the other transmitter-side reads; this is the opposite order from
        ' the main-EEPROM frames.
        adrByte(0) = CByte(readAdr \ 256)
        adrByte(1) = CByte(readAdr Mod 256)
        sendByte(5) = adrByte(0)
        sendByte(6) = adrByte(1)

        ' Same effect as clearRxBuffer.
        For i = 0 To UBound(RxBuffer)
            RxBuffer(i) = 0
        Next i
        RxReceivedIndex = 0             '2010.10.04
        ReadRequestByteCount = -1       '2010.10.04

        If fncSendBinary(sendByte) = RCV_FAIL Then
            CloseComPort()
            received = False
        Else

            For i = 0 To MAX_TX_EEPROM_PAGE - 1
                ' The payload starts at offset 4, right after the status byte at offset 3.
                pData(i) = RxBuffer(4 + i)
            Next i

            received = True
        End If

        Return received

ErrFunc:


        Return False


    End Function
    '******************************************************************************
    '   Function Name   :   SubPageReadMainEepRom
    '******************************************************************************
    Public Function SubPageReadMainEepRom(ByVal readAdr As Integer, ByRef pData() As Byte) As Boolean

        ' Reads one 8-byte main-CPU EEPROM page into pData, which must hold at least 8 bytes.
        Dim received As Boolean = False
        Dim sendByte(6) As Byte
        Dim i As Integer
        Dim adrByte(1) As Byte
        On Error GoTo ErrFunc

        sendByte(0) = 2
        sendByte(1) = 0
        sendByte(2) = 4
        sendByte(3) = 3
        sendByte(4) = CMD_READ_MAIN_EEPROM_PAGE

        adrByte(0) = CByte(readAdr \ 256)
        adrByte(1) = CByte(readAdr Mod 256)
        ' Main-EEPROM frames put the address low byte first: &H18 goes out as &H18, then &H00.
        sendByte(5) = adrByte(1)
        sendByte(6) = adrByte(0)

        For i = 0 To UBound(RxBuffer)
            RxBuffer(i) = 0
        Next i
        RxReceivedIndex = 0             '2010.10.04
        ReadRequestByteCount = -1       '2010.10.04

        If fncSendBinary(sendByte) = RCV_FAIL Then
            CloseComPort()
            received = False
        Else

            For i = 0 To MAX_MAIN_EEPROM_PAGE - 1
                pData(i) = RxBuffer(4 + i)
            Next i
            received = True
        End If

        Return received

ErrFunc:


        Return False

    End Function
    '******************************************************************************
    '   Function Name   :   SubPageWriteMainEepRom
    '******************************************************************************
    Public Function SubPageWriteMainEepRom(ByVal writeAdr As Integer, ByVal writeData() As Byte) As Boolean
        ' Writes one full 8-byte main-CPU EEPROM page. The 15-byte frame has length bytes 0 and
        ' 12, covering offsets 3 to 14. writeData must hold at least 8 bytes. Success means only
        ' that the device acknowledged; nothing is read back here.
        Dim received As Boolean = False
        Dim sendByte(14) As Byte
        Dim j As Integer
        Dim adrByte(2) As Byte
        On Error GoTo ErrFunc

        sendByte(0) = 2
        sendByte(1) = 0
        sendByte(2) = 12
        sendByte(3) = 3
        sendByte(4) = CMD_WRITE_MAIN_EEPROM_PAGE

        adrByte(0) = CByte(writeAdr \ 256)
        adrByte(1) = CByte(writeAdr Mod 256)
        ' Low byte first, matching SubPageReadMainEepRom, so a read-modify-write addresses the
        ' same page.
        sendByte(5) = adrByte(1)
        sendByte(6) = adrByte(0)

        For j = 0 To MAX_MAIN_EEPROM_PAGE - 1
            ' Page data occupies offsets 7 to 14.
            sendByte(7 + j) = writeData(j)
        Next j

        For j = 0 To UBound(RxBuffer)
            RxBuffer(j) = 0
        Next j
        RxReceivedIndex = 0             '2010.10.04
        ReadRequestByteCount = -1       '2010.10.04

        If fncSendBinary(sendByte) = RCV_FAIL Then
            CloseComPort()
            received = False
        Else
            received = True
        End If

        Return received

ErrFunc:


        Return False

    End Function
    '******************************************************************************
    '   Function Name   :   readChannelPlanForEraseOrWrite
    '******************************************************************************
    Private Function readChannelPlanForEraseOrWrite(ByVal tEep() As Mod_Define.T_EEPROM_DATA, _
                                         ByVal eIndex As Mod_Top.E_MODEL_TYPE_INDEX, _
                                         ByRef pReadEep1() As Mod_Define.T_EEPROM_DATA, _
                                         ByRef pReadEep2() As Mod_Define.T_EEPROM_DATA) As Boolean
        ' Reads back every page of a plan that was just written. tEep supplies only the page
        ' count; the pages are stored in place in pReadEep1 and, for the receivers, also in
        ' pReadEep2.
        Dim percent As Integer

        On Error GoTo ErrFunc

        Select Case eIndex
            Case Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01_E, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01_E, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_02, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01N, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_02N, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_P01DN_USB, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_03N
                For iPage As Integer = 0 To UBound(tEep)
                    ' Progress is reported before each page, computed from the page index and the
                    ' last index.
                    percent = GetProgessValue(E_SUB_PROGRESS.OPE_READ, iPage, UBound(tEep))
                    ControlProgressValue(percent)
                    If Not subSendReadPageDataForChannelPlan(iPage, pReadEep1, CMD_TARGET_CHANNEL_PLAN_TX) Then
                        GoTo ErrFunc
                    End If
                Next iPage

            Case Mod_Top.E_MODEL_TYPE_INDEX.DWR_S01D, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02D, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02DN
                For iPage As Integer = 0 To UBound(tEep)
                    percent = GetProgessValue(E_SUB_PROGRESS.OPE_READ, iPage, UBound(tEep))
                    ControlProgressValue(percent)
                    If Not subSendReadPageDataForChannelPlan(iPage, pReadEep1, CMD_TARGET_CHANNEL_PLAN_RX1) Then
                        GoTo ErrFunc
                    End If

                    ' Receivers hold the plan on two channels, so each page is also read from RX2,
                    ' into the second array at the same index.
                    If Not subSendReadPageDataForChannelPlan(iPage, pReadEep2, CMD_TARGET_CHANNEL_PLAN_RX2) Then
                        GoTo ErrFunc
                    End If
                Next iPage

            Case Else
                GoTo ErrFunc
        End Select

        Return True

ErrFunc:

        Return False

    End Function
    '******************************************************************************
    '   Function Name   :   readChannelPlanForRead
    '******************************************************************************
    Private Function readChannelPlanForRead(ByRef ptEep() As Mod_Define.T_EEPROM_DATA, _
                                            ByVal eIndex As Mod_Top.E_MODEL_TYPE_INDEX) As Boolean
        ' Reads the stored plan into ptEep page by page. For receivers only the RX1 copy is read,
        ' while the write path writes both channels.
        Dim percent As Integer

        On Error GoTo ErrFunc

        Select Case eIndex
            Case Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01_E, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01_E, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_02, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01N, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_02N, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_P01DN_USB, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_03N
                For iPage As Integer = 0 To UBound(ptEep)
                    percent = GetProgessValue(E_SUB_PROGRESS.OPE_READ, iPage, UBound(ptEep))
                    ControlProgressValue(percent)
                    If Not subSendReadPageDataForChannelPlan(iPage, ptEep, CMD_TARGET_CHANNEL_PLAN_TX) Then
                        GoTo ErrFunc
                    End If
                Next iPage

            Case Mod_Top.E_MODEL_TYPE_INDEX.DWR_S01D, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02D, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02DN
                For iPage As Integer = 0 To UBound(ptEep)
                    percent = GetProgessValue(E_SUB_PROGRESS.OPE_READ, iPage, UBound(ptEep))
                    ControlProgressValue(percent)
                    If Not subSendReadPageDataForChannelPlan(iPage, ptEep, CMD_TARGET_CHANNEL_PLAN_RX1) Then
                        GoTo ErrFunc
                    End If
                Next iPage

            Case Else
                GoTo ErrFunc
        End Select

        Return True

ErrFunc:

        Return False

    End Function
    '******************************************************************************
    '   Function Name   :   writeChannelPlan
    '******************************************************************************
    Private Function writeChannelPlan(ByVal tEep() As Mod_Define.T_EEPROM_DATA, _
                                      ByVal eIndex As Mod_Top.E_MODEL_TYPE_INDEX) As Boolean
        ' Sends every page of tEep to the device in index order and stops at the first page that
        ' is not acknowledged; pages already sent stay written.
        Dim percent As Integer

        On Error GoTo ErrFunc

        Select Case eIndex
            Case Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01_E, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01_E, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_02, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01N, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_02N, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_P01DN_USB, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_03N
                For iPage As Integer = 0 To UBound(tEep)
                    percent = GetProgessValue(E_SUB_PROGRESS.OPE_WRITE, iPage, UBound(tEep))
                    ControlProgressValue(percent)
                    If Not subSendWritePageDataForChannelPlan(tEep, iPage, CMD_TARGET_CHANNEL_PLAN_TX) Then
                        GoTo ErrFunc
                    End If
                Next iPage

            Case Mod_Top.E_MODEL_TYPE_INDEX.DWR_S01D, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02D, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02DN
                For iPage As Integer = 0 To UBound(tEep)
                    percent = GetProgessValue(E_SUB_PROGRESS.OPE_WRITE, iPage, UBound(tEep))
                    ControlProgressValue(percent)
                    If Not subSendWritePageDataForChannelPlan(tEep, iPage, CMD_TARGET_CHANNEL_PLAN_RX1) Then
                        GoTo ErrFunc
                    End If
                    ' The same page data goes to RX2 right after RX1, so both receiver channels
                    ' get identical plans, which compareBuffer later checks.
                    If Not subSendWritePageDataForChannelPlan(tEep, iPage, CMD_TARGET_CHANNEL_PLAN_RX2) Then
                        GoTo ErrFunc
                    End If
                Next iPage

            Case Else
                GoTo ErrFunc
        End Select

        Return True

ErrFunc:

        Return False

    End Function
    '******************************************************************************
    '   Function Name   :   subSendReadPageDataForChannelPlan
    '******************************************************************************
    Private Function subSendReadPageDataForChannelPlan(ByVal index As Integer, ByRef pReadEep() As Mod_Define.T_EEPROM_DATA, _
                                                ByVal cmdTarget As Byte) As Boolean
        ' Reads the page at position index of the plan and copies its 32 bytes into
        ' pReadEep(index).data. The start address is computed from the array length and the index,
        ' not taken from the element.
        Dim sendData(6) As Byte

        Dim eepSize As Integer
        Dim startAddress As Integer

        ' The array length identifies the plan layout. V1 and V2 sizes start at
        ' EEP_CNT_PAGE_NUM_0512, the V3 size at EEP_CNT_PAGE_NUM_1536, and any other length leaves
        ' startAddress at 0.
        eepSize = pReadEep.Length

        ' Set page start address.
        If eepSize = V1_TX_EEPROM_WRITE_SIZE OrElse eepSize = V2_TX_EEPROM_WRITE_SIZE Then
            ' Pages are 32 bytes apart, so index 2 reads from the base plus 64.
            startAddress = EEP_CNT_PAGE_NUM_0512 + (index * MAX_TX_EEPROM_PAGE)
        ElseIf eepSize = V3_TX_EEPROM_WRITE_SIZE Then
            startAddress = EEP_CNT_PAGE_NUM_1536 + (index * MAX_TX_EEPROM_PAGE)
        End If

        ' sendData Initialize.
        sendData(0) = 2
        sendData(1) = 0
        sendData(2) = 4
        sendData(3) = 3
        Select Case cmdTarget
            Case CMD_TARGET_CHANNEL_PLAN_TX
                sendData(4) = CMD_TX_READ_EEPROM_PAGE
            Case CMD_TARGET_CHANNEL_PLAN_RX1
                sendData(4) = CMD_RX1_READ_EEPROM_PAGE
            Case CMD_TARGET_CHANNEL_PLAN_RX2
                ' The RX2 read uses &H1F, which has no named constant.
                sendData(4) = &H1F
        End Select
        ' High byte first, like the other transmitter-side reads.
        sendData(5) = CByte(startAddress \ 256)
        sendData(6) = CByte(startAddress Mod 256)

        clearRxBuffer()
        RxReceivedIndex = 0             '2010.10.04
        ReadRequestByteCount = -1       '2010.10.04

        If fncSendBinary(sendData) = RCV_FAIL Then
            CloseComPort()
            Return False
        Else
            ' Transfer eeprom data(Tx or Rx1).
            For row As Integer = 0 To MAX_TX_EEPROM_PAGE - 1
                ' Bytes are copied from offsets 4 to 35 of the reply.
                pReadEep(index).data(row) = RxBuffer(4 + row)
            Next row

            Return True
        End If
    End Function
    '******************************************************************************
    '   Function Name   :   subSendWritePageDataForChannelPlan
    '******************************************************************************
    Private Function subSendWritePageDataForChannelPlan(ByVal tEep() As Mod_Define.T_EEPROM_DATA, _
                                                         ByRef SendIndex As Integer, _
                                                         ByVal cmdTarget As Byte) As Boolean

        ' Writes one 32-byte page of a plan to the chosen channel. Unlike the read, the address
        ' comes from the element's own PageStartAddress. Read and write therefore address the same
        ' page only when those values agree with the base-plus-index layout.
        Dim sendData(39) As Byte
        Dim row As Short
        Dim pageStartAddress As String

        ' // sendData Initialize.
        sendData(0) = 2
        sendData(1) = 0
        ' Length byte 34, with page data at offsets 7 to 38; all 40 bytes of the frame are written
        ' to the port.
        sendData(2) = 34
        sendData(3) = 3
        Select Case cmdTarget
            Case CMD_TARGET_CHANNEL_PLAN_TX
                sendData(4) = &HA
            Case CMD_TARGET_CHANNEL_PLAN_RX1
                sendData(4) = &H1E
            Case CMD_TARGET_CHANNEL_PLAN_RX2
                sendData(4) = &H20
        End Select

        ' Pads the hex form to four digits and splits it into two bytes, high byte first: &H220
        ' becomes "0220", giving &H02, then &H20. An address above &HFFFF gives Left a negative
        ' length, which throws; with no handler here the exception reaches the caller.
        pageStartAddress = Left("0000", Len("0000") - Len(Hex(tEep(SendIndex).PageStartAddress))) & Hex(tEep(SendIndex).PageStartAddress)
        sendData(5) = CByte(Val("&H" & Mid(pageStartAddress, 1, 2) & "&"))
        sendData(6) = CByte(Val("&H" & Mid(pageStartAddress, 3, 2) & "&"))

        For row = 0 To MAX_TX_EEPROM_PAGE - 1
            sendData(row + 7) = tEep(SendIndex).data(row)
        Next

        clearRxBuffer()

        RxReceivedIndex = 0             '2010.10.04
        ReadRequestByteCount = -1       '2010.10.04

        If fncSendBinary(sendData) = RCV_FAIL Then
            CloseComPort()
            Return False
        End If

        Return True

    End Function
    '******************************************************************************
    '   Function Name   :   subSendEnterBootLoaderForMainCpu
    '******************************************************************************
    Private Function subSendEnterBootLoaderForMainCpu(ByVal mode As Short) As Boolean
        ' Sends a one-command frame that switches the main CPU between its boot loader and the
        ' application. Unlike the other senders, it leaves the port open when fncSendBinary fails.
        Dim sendBuffer(4) As Byte       ' // Including check sum.

        On Error GoTo ErrFunc
        ' // Main CPU will be reset. So RS232C Baud-rate is default.
        sendBuffer(0) = 2
        sendBuffer(1) = 0
        sendBuffer(2) = 2
        sendBuffer(3) = 5

        Select Case mode
            Case MODE_ENTER_BOOT_LOADER
                sendBuffer(4) = &HC
            Case MODE_ENTER_APPLY
                sendBuffer(4) = &HB
        End Select

        clearRxBuffer()
        RxReceivedIndex = 0             '2010.10.04
        ReadRequestByteCount = -1       '2010.10.04

        If fncSendBinary(sendBuffer) = RCV_FAIL Then
            Return False
        End If

        Return True

ErrFunc:
        Return False


    End Function
    '******************************************************************************
    '   Function Name   :   clearRxBuffer
    '******************************************************************************
    Private Sub clearRxBuffer()
        ' Zeroes the whole shared reply buffer. As a result, the RxBuffer(3) = ACK_NG checks after
        ' a failure cannot see the status of an earlier command.
        For recBuffIndex As Integer = 0 To UBound(RxBuffer)
            RxBuffer(recBuffIndex) = 0
        Next
    End Sub
    '******************************************************************************
    '   Function Name   :   compareBuffer
    '******************************************************************************
    Private Function compareBuffer(ByVal eIndex As Mod_Top.E_MODEL_TYPE_INDEX, _
                                   ByVal readResource() As Mod_Define.T_EEPROM_DATA, _
                                   ByVal readEep1() As Mod_Define.T_EEPROM_DATA, _
                                   ByVal readEep2() As Mod_Define.T_EEPROM_DATA) As Boolean
        ' Checks all 32 bytes of every page against the read-back copy and returns False at the
        ' first difference; for receivers both the RX1 and the RX2 copies must match the source.
        ' readResource sets the page count, so a shorter read-back array raises an index error
        ' that ends as False.
        On Error GoTo ErrFunc

        Select Case eIndex
            Case Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_01, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01_E, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_P01_E, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_02, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWT_B01N, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_02N, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_P01DN_USB, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWM_03N
                For iPage As Integer = 0 To UBound(readResource)
                    For iIndex As Integer = 0 To MAX_TX_EEPROM_PAGE - 1
                        If readResource(iPage).data(iIndex) <> readEep1(iPage).data(iIndex) Then
                            GoTo ErrFunc
                        End If
                    Next iIndex
                Next iPage

            Case Mod_Top.E_MODEL_TYPE_INDEX.DWR_S01D, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02D, _
                 Mod_Top.E_MODEL_TYPE_INDEX.DWR_S02DN
                For iPage As Integer = 0 To UBound(readResource)
                    For iIndex As Integer = 0 To MAX_TX_EEPROM_PAGE - 1
                        If readResource(iPage).data(iIndex) <> readEep1(iPage).data(iIndex) Then
                            GoTo ErrFunc
                        End If
                    Next iIndex
                    For iIndex As Integer = 0 To MAX_TX_EEPROM_PAGE - 1
                        If readResource(iPage).data(iIndex) <> readEep2(iPage).data(iIndex) Then
                            GoTo ErrFunc
                        End If
                    Next iIndex
                Next iPage

            Case Else
                GoTo ErrFunc
        End Select

        Return True

ErrFunc:

        Return False

    End Function
    '******************************************************************************
    '   Function Name   :   fncSendBinary
    '                       Retry max 10 times. 
    '******************************************************************************
    Private Function fncSendBinary(ByRef bin() As Byte) As Short

        ' Writes the whole frame and waits for a complete reply, retrying until MAX_SEND_RETRY
        ' attempts have ended in NAK or timeout. It returns RCV_ACK on the first acknowledged
        ' reply and RCV_FAIL otherwise, and any exception also gives RCV_FAIL.
        Dim sendCount As Short
        Dim RetFncSend As Short

        On Error GoTo Err_fncSendBinary

        RetFncSend = RCV_FAIL

        Do While sendCount < MAX_SEND_RETRY
            With Form_Top
                System.Windows.Forms.Application.DoEvents()

                ' // Buffer clear set.
                .SerialPort1.DiscardOutBuffer()
                .SerialPort1.DiscardInBuffer()

                ' //   Transmit data send
                .SerialPort1.Write(bin, 0, UBound(bin) + 1)

                ' This count is replaced by the reply's own length once three bytes have arrived.
                ReadRequestByteCount = 1000

                ComStatus = Sts_Wait
                ' // Start timer
                .TimTimeout.Start()

                ' Polls with DoEvents. RxBuffer and RxReceivedIndex are not advanced in this
                ' module, so the loop relies on code outside it filling them while messages are
                ' pumped.
                Do
                    System.Windows.Forms.Application.DoEvents()
                    If RxReceivedIndex >= 3 Then
                        ' Bytes 1 and 2 give the reply length, high byte first, and the reply is
                        ' complete once that many bytes follow the first three. For example,
                        ' length bytes 0 and 34 mean waiting until 37 bytes have arrived.
                        ReadRequestByteCount = RxBuffer(1) * 256 + RxBuffer(2)
                        If RxReceivedIndex >= (ReadRequestByteCount + 3) Then
                            ' A complete reply whose status is neither ACK_OK nor ACK_NG does not
                            ' end the wait; only a timeout does.
                            Select Case RxBuffer(3)
                                Case ACK_OK
                                    ComStatus = Sts_ACK
                                    RxReceivedIndex = 0             '2010.10.04
                                Case ACK_NG
                                    ComStatus = Sts_NAK
                                    RxReceivedIndex = 0             '2010.10.04
                            End Select
                        End If
                    End If
                Loop Until ComStatus <> Sts_Wait

                Select Case ComStatus
                    Case Sts_ACK
                        RetFncSend = RCV_ACK
                        ' // Stop timer
                        .TimTimeout.Stop()
                        RxReceivedIndex = 0             '2010.10.04
                        ReadRequestByteCount = -1       '2010.10.04

                        GoTo Label_USB_COMMAND_SEND1
                    ' A NAK counts as a failed attempt, and the frame is sent again on the next
                    ' pass.
                    Case Sts_NAK
                        ' // Stop timer
                        sendCount += 1
                        .TimTimeout.Stop()
                        RxReceivedIndex = 0             '2010.10.04
                        ReadRequestByteCount = -1       '2010.10.04
                    ' A timeout also counts as a failed attempt before the frame is resent.
                    Case Sts_TimeOut
                        sendCount += 1
                        RxReceivedIndex = 0             '2010.10.04
                End Select
            End With
        Loop

' RetFncSend stays RCV_FAIL unless an acknowledged reply jumped here.
Label_USB_COMMAND_SEND1:
        Return (RetFncSend)


Err_fncSendBinary:
        Return (RCV_FAIL)


    End Function

End Module
