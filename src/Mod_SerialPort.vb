''' <summary>
''' Finds the COM ports of the supported wireless models, opens and closes one port, and reads and
''' judges a device's destination and firmware version. The ModelKind tables are parallel arrays
''' indexed by E_MODEL_TYPE_INDEX. They give each model's name, product-ID token, registry subkey,
''' descriptor text and minimum version. GetComportNum calls GetUseComNo once per table index; each
''' call matches WMI port entries by the PID in their DeviceID and appends hits to one shared array.
''' OpenComPort and CloseComPort drive the single Form_Top.SerialPort1, while the destination and
''' version functions go through Mod_CommandUSB and take the same model index.
''' </summary>
Module Mod_SerialPort

    '------------------------------------------------------------------------------
    '   model name define 
    '------------------------------------------------------------------------------
    Public Const STR_DWT_B01 As String = "DWT-B01"
    Public Const STR_DWR_S01D As String = "DWR-S01D"
    Public Const STR_DWT_P01 As String = "DWT-P01"
    Public Const STR_DWM_01 As String = "DWM-01"

    Public Const STR_DWT_B01_E As String = "DWT-B01/E"
    Public Const STR_DWT_P01_E As String = "DWT-P01/E"

    Public Const STR_DWR_S02D As String = "DWR-S02D"
    Public Const STR_DWM_02 As String = "DWM-02"

    Public Const STR_DWT_B01N As String = "DWT-B01N"
    Public Const STR_DWM_02N As String = "DWM-02N"
    Public Const STR_DWR_S02DN As String = "DWR-S02DN"
    Public Const STR_DWR_P01DN As String = "DWR-P01DN"
    Public Const STR_DWM_03N As String = "DWM-03N"

    ''' <summary>
    ''' Root registry key for USB device enumeration; the PATH_ constants below are the per-model
    ''' subkeys that ModelKindRegTable lists by model index.
    ''' </summary>
    Public Const PATH_REG As String = "SYSTEM\CurrentControlSet\Enum\USB"
    Public Const PATH_DWT_B01 As String = "\Vid_054c&Pid_0363\"
    Public Const PATH_DWR_S01D As String = "\Vid_054c&Pid_0364\"
    Public Const PATH_DWT_P01 As String = "\Vid_054c&Pid_03d2\"
    Public Const PATH_DWM_01 As String = "\Vid_054c&Pid_03f5\"

    Public Const PATH_DWT_B01_E As String = "\Vid_054c&Pid_04c5\"
    Public Const PATH_DWT_P01_E As String = "\Vid_054c&Pid_04ec\"

    Public Const PATH_DWR_S02D As String = "\Vid_054c&Pid_06a6\"
    Public Const PATH_DWM_02 As String = "\Vid_054c&Pid_06af\"

    Public Const PATH_DWT_B01N As String = "\Vid_054c&Pid_097f\"
    Public Const PATH_DWM_02N As String = "\Vid_054c&Pid_0980\"

    Public Const PATH_DWR_S02DN As String = "\Vid_054c&Pid_0A98\"
    Public Const PATH_DWR_P01DN As String = "\Vid_054c&Pid_0A99\"
    Public Const PATH_DWM_03N As String = "\Vid_054c&Pid_0A9A\"

    Public Const PATH_DEVICE_PARAM As String = "\Device Parameters"

    ''' <summary>
    ''' Registry value names read from a device's key: DeviceDesc for its description text and
    ''' PortName for its COM port name.
    ''' </summary>
    Public Const STR_DEVICE_DESC As String = "DeviceDesc"
    Public Const STR_PORTNAME As String = "PortName"
    ''' <summary>
    ''' Descriptor texts by device kind; GetUseComNo does not compare against these whole strings
    ''' but only checks a port's WMI Name for the words all three share.
    ''' </summary>
    Public Const STR_DEVICE_DESCRIPTOR_TX As String = "Sony Digital Wireless Transmitter"
    Public Const STR_DEVICE_DESCRIPTOR_RX As String = "Sony Digital Wireless Receiver"
    Public Const STR_DEVICE_DESCRIPTOR_MIC As String = "Sony Digital Wireless Microphone"

    ''' <summary>
    ''' Upper-case product-ID tokens that GetUseComNo compares with eight characters cut from a WMI
    ''' DeviceID; the comparison is an exact string match, so case matters.
    ''' </summary>
    Const STR_PID_DWT_B01 As String = "PID_0363"
    Const STR_PID_DWR_S01D As String = "PID_0364"
    Const STR_PID_DWT_P01 As String = "PID_03D2"
    Const STR_PID_DWM_01 As String = "PID_03F5"

    Const STR_PID_DWT_B01_E As String = "PID_04C5"
    Const STR_PID_DWT_P01_E As String = "PID_04EC"

    Const STR_PID_DWR_S02D As String = "PID_06A6"
    Const STR_PID_DWM_02 As String = "PID_06AF"

    Const STR_PID_DWT_B01_N As String = "PID_097F"
    Const STR_PID_DWM_02_N As String = "PID_0980"
    Const STR_PID_DWR_S02D_N As String = "PID_0A98"
    Const STR_PID_DWR_P01D_N As String = "PID_0A99"
    Const STR_PID_DWM_03_N As String = "PID_0A9A"

    '------------------------------------------------------------------------------
    '   definition table
    '------------------------------------------------------------------------------
    Public ModelKindNameTable() As String = _
                    {STR_DWT_B01, _
                     STR_DWR_S01D, _
                     STR_DWT_P01, _
                     STR_DWM_01, _
                     STR_DWT_B01_E, _
                     STR_DWT_P01_E, _
                     STR_DWR_S02D, _
                     STR_DWM_02, _
                     STR_DWT_B01N, _
                     STR_DWM_02N, _
                     STR_DWR_S02DN, _
                     STR_DWR_P01DN, _
                     STR_DWM_03N, _
                     "DWR-R01D", _
                     "DWR-R02D", _
                     "DWR-R02DN", _
                     STR_DWR_P01DN _
                    }

    ''' <summary>
    ''' Registry subkeys by model index, in the same order as ModelKindNameTable, so one
    ''' E_MODEL_TYPE_INDEX value picks the matching entry from every ModelKind table; the last four
    ''' indexes have no USB entry and hold empty strings.
    ''' </summary>
    Public ModelKindRegTable() As String = _
                    {PATH_DWT_B01, _
                     PATH_DWR_S01D, _
                     PATH_DWT_P01, _
                     PATH_DWM_01, _
                     PATH_DWT_B01_E, _
                     PATH_DWT_P01_E, _
                     PATH_DWR_S02D, _
                     PATH_DWM_02, _
                     PATH_DWT_B01N, _
                     PATH_DWM_02N, _
                     PATH_DWR_S02DN, _
                     PATH_DWR_P01DN, _
                     PATH_DWM_03N, _
                     "", "", "", "" _
                    }

    ''' <summary>
    ''' Description text per model index; transmitters, receivers and microphones each share one
    ''' string, so this table alone cannot tell models of the same kind apart.
    ''' </summary>
    Public ModelKindDescriptorTable() As String = _
                    {STR_DEVICE_DESCRIPTOR_TX, _
                     STR_DEVICE_DESCRIPTOR_RX, _
                     STR_DEVICE_DESCRIPTOR_TX, _
                     STR_DEVICE_DESCRIPTOR_MIC, _
                     STR_DEVICE_DESCRIPTOR_TX, _
                     STR_DEVICE_DESCRIPTOR_TX, _
                     STR_DEVICE_DESCRIPTOR_RX, _
                     STR_DEVICE_DESCRIPTOR_MIC, _
                     STR_DEVICE_DESCRIPTOR_TX, _
                     STR_DEVICE_DESCRIPTOR_MIC, _
                     STR_DEVICE_DESCRIPTOR_RX, _
                     STR_DEVICE_DESCRIPTOR_RX, _
                     STR_DEVICE_DESCRIPTOR_MIC, _
                     "", "", "", "" _
                    }

    ''' <summary>
    ''' PID token per model index, the key GetUseComNo uses to assign a port to a model. The empty
    ''' strings at indexes 13 to 16 can never equal the eight-character token cut from a DeviceID,
    ''' so those indexes never yield a port.
    ''' </summary>
    Public ModelKindPidTable() As String = _
                    {STR_PID_DWT_B01, _
                     STR_PID_DWR_S01D, _
                     STR_PID_DWT_P01, _
                     STR_PID_DWM_01, _
                     STR_PID_DWT_B01_E, _
                     STR_PID_DWT_P01_E, _
                     STR_PID_DWR_S02D, _
                     STR_PID_DWM_02, _
                     STR_PID_DWT_B01_N, _
                     STR_PID_DWM_02_N, _
                     STR_PID_DWR_S02D_N, _
                     STR_PID_DWR_P01D_N, _
                     STR_PID_DWM_03_N, _
                     "", "", "", ""}

    ''' <summary>
    ''' Minimum main CPU version per model, compared in CheckMELMELORVersion with the version digits read
    ''' as a decimal number. Example: &amp;H83 is 131, so "1.31" passes and "1.30" fails. &amp;H64
    ''' is 100, so "1.00" passes.
    ''' </summary>
    Public ModelKindVersionTable() As Integer = _
    {&H83, _
     &H71, _
     &H83, _
     &H7B, _
     &HDE, _
     &HDD, _
     &H65, _
     &H67, _
     &H64, _
     &H64, _
     &H64, _
     &H64, _
     &H64, _
     &H7B, _
     &H67, _
     &H64, _
     &H64 _
    }

    ''' <summary>
    ''' Rebuilds pComInfo from scratch with one entry per detected port of a known model and returns
    ''' how many were found; any error returns 0.
    ''' </summary>
    Public Function GetComportNum(ByRef pComInfo() As Mod_Define.T_COM_USB) As Integer
        On Error GoTo Err_GetComportNum

        Dim i As Integer
        Dim sumComNum As Integer = 0
        Dim thisComNum As Integer = 0

        Dim tempComPorts As String()
        Dim tempComInfo() As String
        Dim tempComInfo2() As String

        tempComPorts = IO.Ports.SerialPort.GetPortNames()
        ReDim tempComInfo(0)
        ReDim tempComInfo2(0)
        ' Starts with one empty slot. GetUseComNo always fills the last slot and keeps a fresh
        ' empty one at the end, so the array carries one unused trailing entry while it is being
        ' filled.
        ReDim pComInfo(0)

        ' Every table index runs its own WMI query, and hits are appended in table order, so all
        ' ports of index 0 come before those of index 1, and so on.
        For i = 0 To UBound(ModelKindNameTable)
            sumComNum = sumComNum + GetUseComNo(i, pComInfo)
        Next i

        ' Drops the unused trailing slot, e.g. two ports found gives UBound 2 before and 1 after.
        ' With no port found the array keeps one empty element, so callers must rely on the
        ' returned count, not the array length.
        If (UBound(pComInfo) > 0) Then
            ReDim Preserve pComInfo(UBound(pComInfo) - 1)
        End If

        Return sumComNum

' Errors raised inside GetUseComNo also land here, because it has no handler of its own; the count
' is then 0 even if pComInfo already holds entries.
Err_GetComportNum:
        GetComportNum = 0
        Exit Function

    End Function

    ''' <summary>
    ''' Appends to pComInfo every serial port whose WMI PnP entry carries the PID of model eIndex
    ''' and returns how many it added. pComInfo must arrive with an unused trailing slot, as
    ''' GetComportNum sets it up.
    ''' </summary>
    Public Function GetUseComNo(ByVal eIndex As Mod_Top.E_MODEL_TYPE_INDEX, ByRef pComInfo() As Mod_Define.T_COM_USB) As Integer
        Dim objWMIService As Object
        Dim objItems As Object
        Dim objItem As Object
        Dim rCount As Integer
        Dim ComNum As Integer = 0
        Dim NowComNum As Integer
        Dim coComName As String
        Dim coPnpDeviceID As Object
        Dim tName As String
        Dim tDeviceID As String
        Dim tManufacturer As String
        Dim tpos As Integer
        Dim tposEnd As Integer
        Dim strComputer As String = "."

        'USB-Serial Port (COM4) Sony Digital Wireless Microphone
        objWMIService = GetObject("winmgmts:\\" & strComputer & "\root\cimv2")

        ' Limits the scan to entities of one device class whose Name contains a bracketed "(COM"
        ' port name, which the Substring below relies on.
        objItems = objWMIService.ExecQuery("Select * from Win32_PNPEntity Where (ClassGuid = '{4D36E978-E325-11CE-BFC1-08002BE10318}') and (Name like '%(COM%)')")

        rCount = objItems.Count

        coComName = ""
        tName = ""
        tDeviceID = ""
        tManufacturer = ""

        For Each objItem In objItems
            coComName = objItem.Name
            coPnpDeviceID = objItem.DeviceID


            '' include wireless
            If coComName.Contains("Sony Digital Wireless") Then
                ' Cuts the port name out of the brackets, e.g. for "Port (COM12) x", tpos points
                ' at "(" and tposEnd at ")", so Substring(tpos + 1, tposEnd - tpos - 1) yields
                ' "COM12".
                tpos = coComName.IndexOf("(COM")
                tposEnd = coComName.IndexOf(")", tpos)
                tName = coComName.Substring(tpos + 1, tposEnd - tpos - 1)
                tDeviceID = coPnpDeviceID.ToString()

                ' The model is decided by the USB product ID inside the DeviceID, not by the
                ' display name, since the name only tells the device kind.
                tpos = tDeviceID.IndexOf("PID_")

                If tpos <> Not_Found Then

                    ' Keeps "PID_" plus four hex digits, e.g. "PID_0A98". If fewer than eight
                    ' characters follow, Substring throws and the error passes to the caller.
                    tDeviceID = tDeviceID.Substring(tpos, 8)

                    If tDeviceID = ModelKindPidTable(eIndex) Then
                        ' get Kind of Model
                        ' all wireless device

                        ' find PID
                        NowComNum = UBound(pComInfo)

                        ' NowComNum is the old trailing empty slot. The array grows first, so
                        ' after the fill a new empty slot is again last. comIndex is thus the
                        ' position across all models: 0 for the first port found overall, 1 for
                        ' the next.
                        ReDim Preserve pComInfo(UBound(pComInfo) + 1)
                        pComInfo(NowComNum).comIndex = NowComNum
                        pComInfo(NowComNum).strCOMName = tName
                        pComInfo(NowComNum).modelTypeIndex = eIndex
                        pComInfo(NowComNum).strModelKind = ModelKindNameTable(eIndex)

                        ComNum = ComNum + 1

                    End If
                End If
            End If

        Next

        ' Counts only this call's additions; GetComportNum sums them over all indexes.
        Return ComNum


    End Function

    '------------------------------------------------------------------------------
    ' function name :   OpenComPort
    ' summary       :   baudRate : 38400
    '                   parity : none
    '                   stopBit : 1
    '                   RTS : disable
    '                   DTR : disable
    '                   threshold : 2
    ' return        :   True : ok, False : ng
    ' argument      :   ByVal strPortName As String
    '------------------------------------------------------------------------------
    Public Function OpenComPort(ByVal strPortName As String) As Boolean

        ' Configures and opens the single SerialPort1 owned by Form_Top, so every caller shares
        ' one port object and one open port at a time.
        On Error GoTo errOpenComPort

        With Form_Top

            '=== Set the portName
            .SerialPort1.PortName = strPortName
            '=== Set the baudrate
            .SerialPort1.BaudRate = 38400
            '=== Set the parity
            .SerialPort1.Parity = IO.Ports.Parity.None
            '=== Set the stopbit
            .SerialPort1.StopBits = IO.Ports.StopBits.One
            '=== Set the rts to disable
            .SerialPort1.RtsEnable = False
            '=== Set the dtr to disable
            .SerialPort1.DtrEnable = False
            '=== Set the threshold value
            .SerialPort1.ReceivedBytesThreshold = 2

            ' Any failure here or above jumps to errOpenComPort and returns False. Examples are an
            ' unknown name, a port in use, or setting PortName while SerialPort1 is still open.
            .SerialPort1.Open()
            ' Both buffers are cleared right after opening so leftover bytes from earlier traffic
            ' are not taken as part of a reply.
            .SerialPort1.DiscardOutBuffer()
            .SerialPort1.DiscardInBuffer()

        End With

        OpenComPort = True
        Exit Function

errOpenComPort:
        OpenComPort = False
    End Function

    Public Sub CloseComPort()

        ' Errors while closing are swallowed, so callers get no sign that Close failed.
        On Error GoTo errCloseComPort

        With Form_Top

            .SerialPort1.Close()

        End With

Exit Sub

errCloseComPort:

    End Sub

    ''' <summary>
    ''' Fills pReadAdr, through SubSendReadEepromPage_Address, with the EEPROM addresses to read for
    ''' model eIndex. DWR_R02DN uses the 1536-page constant and every other model the 512-page one.
    ''' Returns True only when that read succeeds; otherwise the function's default False stands.
    ''' </summary>
    Public Function GetDestination(ByVal eIndex As Mod_Top.E_MODEL_TYPE_INDEX, _
                                         ByRef pReadAdr() As Integer) As Boolean

        On Error GoTo errGetDestination

        Select Case eIndex
            Case Mod_Top.E_MODEL_TYPE_INDEX.DWR_R02DN
                If (Mod_CommandUSB.SubSendReadEepromPage_Address(eIndex, Mod_Define.EEP_CNT_PAGE_NUM_1536, pReadAdr)) Then
                    GetDestination = True
                End If
            Case Else
                If (Mod_CommandUSB.SubSendReadEepromPage_Address(eIndex, Mod_Define.EEP_CNT_PAGE_NUM_0512, pReadAdr)) Then
                    GetDestination = True
                End If
        End Select
        Exit Function

errGetDestination:
    GetDestination = False
    End Function

    ''' <summary>
    ''' Reads one byte per address into rData, then maps the first byte to a destination label
    ''' allowed for the configured location. rData is sized like readAdr.
    ''' </summary>
    Public Function CheckDestination(ByVal eIndex As Mod_Top.E_MODEL_TYPE_INDEX, _
                                     ByVal strPortName As String, _
                                     ByVal readAdr() As Integer, _
                                     ByRef pStrDestination As String) As Boolean

        Dim U_Size As Integer = UBound(readAdr)

        CheckDestination = False

        Dim rData(U_Size) As Byte

        On Error GoTo errCheckDestination

        ' Reads indexes 0 to UBound - 1; a failed read ends the loop with False. With a
        ' single-element readAdr no read happens and the result stays False.
        For i = 0 To U_Size - 1

            If (Mod_CommandUSB.SubSendReadEepromPage_Destination(eIndex, readAdr(i), rData(i))) Then
                CheckDestination = True
            Else
                CheckDestination = False
                Exit For
            End If
        Next

        ' Only rData(0) decides the label, and the accepted codes depend on the location from the
        ' ini data. Example: &H19 gives "U1424" when location is USA but False when it is JAPAN.
        If CheckDestination = True Then

            '=== Get the Kind of Location from Ini File
            Select Case IniFileData.location

                Case E_LOCATION.JAPAN
                    '=== J Destination ?
                    Select Case rData(0)

                        Case &H3
                            pStrDestination = "JB"
                            CheckDestination = True

                        Case &H41
                            pStrDestination = "JAB"
                            CheckDestination = True

                        Case &H44
                            pStrDestination = "J34B"
                            CheckDestination = True

                        Case &H61
                            pStrDestination = "WL"
                            CheckDestination = True

                        Case &H66
                            pStrDestination = "WM"
                            CheckDestination = True

                        Case &H6A
                            pStrDestination = "WH"
                            CheckDestination = True

                        Case &H6F
                            pStrDestination = "1.2G"
                            CheckDestination = True

                        ' Unknown codes return False and leave pStrDestination as passed in.
                        Case Else
                            CheckDestination = False

                    End Select 'rData(0)


                Case E_LOCATION.USA
                    '=== US Destination ?
                    Select Case rData(0)

                        Case &H19
                            pStrDestination = "U1424"
                            CheckDestination = True

                        Case &H11
                            pStrDestination = "U3040"
                            CheckDestination = True

                        Case &H14
                            pStrDestination = "U4250"
                            CheckDestination = True

                        Case Else
                            CheckDestination = False
                    End Select

                Case E_LOCATION.EUROPE
                    '=== CE Destination ?
                    Select Case rData(0)

                        Case &H29
                            pStrDestination = "CE3338"
                            CheckDestination = True

                        Case &H25
                            pStrDestination = "CE4248"
                            CheckDestination = True

                        Case &H2D
                            pStrDestination = "CE5157"
                            CheckDestination = True

                        Case &H21
                            pStrDestination = "CE6267"
                            CheckDestination = True

                        Case Else
                            CheckDestination = False
                    End Select

                Case E_LOCATION.CHINA

                    '=== CN Destination ?
                    Select Case rData(0)

                        Case &H81
                            pStrDestination = "CN2935"
                            CheckDestination = True

                        Case Else
                            CheckDestination = False
                    End Select

            End Select 'IniFileData.location

        End If        'CheckDestination = True


Exit Function

errCheckDestination:
        CheckDestination = False
    End Function

    ''' <summary>
    ''' Requests the main CPU version through SubSendReadMainCPUVersion and returns its E_RET_USB
    ''' result. pStrVer is set only on OK and stays empty on NAK, NG, or an error, which returns NG.
    ''' </summary>
    Public Function GetMELMELORVersion_USB(ByVal eIndex As Mod_Top.E_MODEL_TYPE_INDEX, ByRef pStrVer As String) As Mod_CommandUSB.E_RET_USB

        On Error GoTo errGetMELMELORVersion_USB

        Dim strVer As String = ""
        GetMELMELORVersion_USB = Mod_CommandUSB.E_RET_USB.NG
        pStrVer = ""

        GetMELMELORVersion_USB = Mod_CommandUSB.SubSendReadMainCPUVersion(eIndex, strVer)

        Select Case GetMELMELORVersion_USB

            Case Mod_CommandUSB.E_RET_USB.OK
                pStrVer = strVer

            Case Mod_CommandUSB.E_RET_USB.NAK

            Case Mod_CommandUSB.E_RET_USB.NG

        End Select
        Exit Function

errGetMELMELORVersion_USB:
        GetMELMELORVersion_USB = Mod_CommandUSB.E_RET_USB.NG

    End Function

    ''' <summary>
    ''' Compares a version string with ModelKindVersionTable(eIndex). Only the first four characters
    ''' of the trimmed string are scanned, and their digits are joined and read as a decimal number.
    ''' Example: "10.05" scans "10.0" and gives 100, and "2.1" gives 21.
    ''' </summary>
    Public Function CheckMELMELORVersion(ByVal eIndex As Mod_Top.E_MODEL_TYPE_INDEX, ByVal strVer As String) As Boolean

        Dim valStr As String
        Dim i As Integer

        On Error GoTo errCheckMELMELORVersion

        Dim retVer As String = ""
        CheckMELMELORVersion = False
        Dim iVer As Integer = 0

        '------------------------------------------------------------------------------
        '   get version
        '------------------------------------------------------------------------------

        '=== check strVer .before change to integer.
        strVer = Trim(strVer)
        For i = 1 To 4
            valStr = Mid(strVer, i, 1)
            Select Case valStr

                Case "0" To "9"
                    retVer = retVer & valStr

                Case Else

            End Select

        Next i

        '=== trans string to Integer
        If Not (retVer = "") Then
            ' Reached only when a digit was found; with none, iVer stays 0, below every table
            ' entry, so the check fails.
            iVer = CInt(retVer)
        End If

        ' An eIndex outside the table raises an error and returns False through the handler.
        If (iVer >= ModelKindVersionTable(eIndex)) Then
            CheckMELMELORVersion = True
        End If
        Exit Function

errCheckMELMELORVersion:
        CheckMELMELORVersion = False
    End Function

End Module
