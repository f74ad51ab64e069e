''' <summary>
''' Channel plans embedded in the exe, one per TYPE_ code (Resources\Resource129.txt is WL_V2): reads a
''' plan, turns its hex records into EEPROM pages and builds the band, group and channel tables.
''' </summary>
Module Mod_Resource

    'Resource numbers (TYPE_ codes) of the plans loaded at start
    Public Const E_LDX_CH_PLAN_A As Byte = TYPE_WL_V2
    Public Const E_LDX_CH_PLAN_B As Byte = TYPE_WM_V2
    Public Const E_LDX_CH_PLAN_C As Byte = TYPE_WH_V2
    Public Const E_LDX_CH_PLAN_D As Byte = TYPE_JAB_V2
    Public Const E_LDX_HOPED_EEP_PAGE_LOC_1_4 As Byte = TYPE_1_2G_V2
    Public Const E_LDX_CH_PLAN_A_LOC_5_6 As Byte = TYPE_U1424_V2
    Public Const E_LDX_CH_PLAN_B_LOC_5_6 As Byte = TYPE_U3040_V2
    Public Const E_LDX_HOPED_EEP_PAGE_LOC_5_6 As Byte = TYPE_U4250_V2
    Public Const E_LDX_CH_PLAN_A_LOC_7_to_9 As Byte = TYPE_CE3338_V2
    Public Const E_LDX_CH_PLAN_B_LOC_7_to_9 As Byte = TYPE_CE4248_V2
    Public Const E_LDX_CH_PLAN_C_LOC_7_to_9 As Byte = TYPE_CE5157_V2
    Public Const E_LDX_HOPED_EEP_PAGE_LOC_7_to_9 As Byte = TYPE_CE6267_V2
    Public Const E_LDX_CH_PLAN_A_LOC_10 As Byte = TYPE_CN2935_V2
    Public Const E_LDX_WLAN_PARA_A_LOC_1_4 As Byte = TYPE_JB_V1
    Public Const E_LDX_WLAN_PARA_B_LOC_1_4 As Byte = TYPE_J34B_V1
    Public Const E_LDX_WLAN_PARA_A_LOC_5_6 As Byte = TYPE_U1424_V1
    Public Const E_LDX_WLAN_PARA_B_LOC_5_6 As Byte = TYPE_U3040_V1
    Public Const E_LDX_WLAN_PARA_A_LOC_7_to_9 As Byte = TYPE_CE3338_V1
    Public Const E_LDX_WLAN_PARA_B_LOC_7_to_9 As Byte = TYPE_CE4248_V1
    Public Const E_LDX_WLAN_PARA_C_LOC_7_to_9 As Byte = TYPE_CE5157_V1

    ''' <summary>
    ''' Puts the text of plan index into strResource. An index with no plan gives False and "".
    ''' </summary>
    Public Function Read_Resource(ByVal index As Byte, ByRef strResource As String) As Boolean
        Dim st As IO.Stream = Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("TelsaZo.Resource" & index & ".txt")

        strResource = ""
        If st Is Nothing Then Return False

        Using sr As New IO.StreamReader(st)
            strResource = sr.ReadToEnd()
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Expands the ":10AAAA00" + 16 data bytes lines of a plan into an image of 112, 240 or 976
    ''' pages (eepType 1, 2, 3) starting at &H200, &H200 or &H600. Bytes not in the text stay 255.
    ''' </summary>
    Public Sub Conv_Str2EEPROM_Data(ByVal eepType As Byte, ByRef pEep() As T_EEPROM_DATA, ByVal strData As String)
        Dim i As Integer
        Dim adr As Integer
        Dim topAdr As Integer = EEP_CNT_PAGE_NUM_0512

        Select Case eepType
            Case EEPROM_SIZE_V1
                ReDim pEep(V1_TX_EEPROM_WRITE_SIZE - 1)
            Case EEPROM_SIZE_V2
                ReDim pEep(V2_TX_EEPROM_WRITE_SIZE - 1)
            Case EEPROM_SIZE_V3
                ReDim pEep(V3_TX_EEPROM_WRITE_SIZE - 1)
                topAdr = EEP_CNT_PAGE_NUM_1536
            Case Else
                Exit Sub
        End Select

        For i = 0 To UBound(pEep)
            pEep(i).Initialize()
            pEep(i).PageStartAddress = topAdr + EEPROM_PAGE_SIZE * i
        Next

        ' Line ":1002600020..." puts &H20 at &H260, which is page 3, byte 0.
        For Each strLine As String In Split(strData, vbLf)
            If strLine.StartsWith(":") Then
                adr = Convert.ToInt32(strLine.Substring(3, 4), 16) - topAdr
                For i = 0 To Convert.ToInt32(strLine.Substring(1, 2), 16) - 1
                    pEep((adr + i) \ EEPROM_PAGE_SIZE).data((adr + i) Mod EEPROM_PAGE_SIZE) = Convert.ToInt16(strLine.Substring(9 + 2 * i, 2), 16)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' One entry per band of the image. Band top page: 0 code, 1-8 name, 10 max custom groups,
    ''' 11-12 top frequency, 13 group count, 14 on the page offset of each group. Group page: 1-4
    ''' name, 8 channel count, 12 on each channel as an offset from the top frequency.
    ''' Frequencies are in 25 kHz units, so 18800 is "470.000" MHz.
    ''' </summary>
    Public Sub Make_Channel_Plan_Data(ByRef tBand() As T_BAND_GP_CH, ByVal eep() As T_EEPROM_DATA)
        Dim b, g, c As Integer
        Dim topPage As Integer
        Dim gpPage As Integer
        Dim topFreq As Integer
        Dim freq As Integer

        ReDim tBand(eep(0).data(0) - 1)
        For b = 0 To UBound(tBand)
            topPage = GetEepRomTopPage(eep(0).data(2 + b * 2) * 256 + eep(0).data(1 + b * 2), eep)
            tBand(b).code = eep(topPage).data(0)
            tBand(b).name = getEepString(eep(topPage), 1, 8)
            tBand(b).maxCustomGPNum = eep(topPage).data(10)
            topFreq = eep(topPage).data(12) * 256 + eep(topPage).data(11)
            tBand(b).gpNum = eep(topPage).data(13)

            ReDim tBand(b).tGp(tBand(b).gpNum - 1)
            For g = 0 To UBound(tBand(b).tGp)
                gpPage = topPage + eep(topPage + (14 + g) \ EEPROM_PAGE_SIZE).data((14 + g) Mod EEPROM_PAGE_SIZE)
                tBand(b).tGp(g).name = getEepString(eep(gpPage), 1, 4)

                ReDim tBand(b).tGp(g).tCh(eep(gpPage).data(8) - 1)
                For c = 0 To UBound(tBand(b).tGp(g).tCh)
                    freq = topFreq + eep(gpPage + (13 + 2 * c) \ EEPROM_PAGE_SIZE).data((13 + 2 * c) Mod EEPROM_PAGE_SIZE) * 256 + eep(gpPage + (12 + 2 * c) \ EEPROM_PAGE_SIZE).data((12 + 2 * c) Mod EEPROM_PAGE_SIZE)
                    tBand(b).tGp(g).tCh(c).name = (c + 1).ToString("00")
                    tBand(b).tGp(g).tCh(c).intFreq = freq
                    tBand(b).tGp(g).tCh(c).strFreq = (freq \ 40) & "." & ((freq Mod 40) * 25).ToString("000")
                Next
            Next
        Next
    End Sub

    Private Function getEepString(ByVal page As T_EEPROM_DATA, ByVal pos As Integer, ByVal length As Integer) As String
        Dim i As Integer
        Dim str As String = ""

        For i = pos To pos + length - 1
            str = str & Chr(page.data(i))
        Next
        Return Trim(str)
    End Function

End Module
