' Declares the shared structures and enums used for IP scanning, building the destination tree
' view and building channel-plan EEPROM data, plus private helpers that work on the module's
' shared state. isCustomizedForNBandBlock reads the update settings in tMyInfo.tDest, and the
' configured location decides which checks apply. The two reConfirmDestination functions ask a
' connected device for its destination again, over the serial link or over UDP and TCP, and
' compare the answer with what tMyInfo already holds for it. The two Debug routines dump one
' channel plan's EEPROM pages to a hex text file and load a resource string into the EEPROM
' buffer.
Option Strict On
Option Explicit On
Option Infer Off
Imports System.IO

Partial Module Mod_Top


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Structures For Form_IpScan
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Structure T_NIC
        ''' <summary>
        ''' Holds the IP addresses gathered for one network adapter, sized when they are collected.
        ''' </summary>
        Dim tmpIp() As System.Net.IPAddress
    End Structure

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Structures For TreeView
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Structure T_TREEVIEW                         ' This is Same Index as E_SIMUKE_INDEX.
        ''' <summary>
        ''' Holds E_SIMUKE_INDEX values, so several names may share one number, as shown in that
        ''' enum.
        ''' </summary>
        Dim parentNodeIndexTable() As E_SIMUKE_INDEX    ' This is In Accending order for Sorting Display.
        Dim parentNum As Integer
        Dim tParent() As T_PARENT_NODE
    End Structure

    Public Structure T_PARENT_NODE
        Dim childNum As Integer
        Dim tChild() As T_CHILD_NODE
    End Structure

    Public Structure T_CHILD_NODE
        Dim comType As E_COMTYPE
        Dim strComPort As String
        Dim ipAdr As System.Net.IPAddress
        Dim comIndex As Integer
        Dim modelType As E_MODEL_TYPE_INDEX
        Dim strDestDetail As String
        Dim chPlanType As E_CH_PLAN_KIND_INDEX
    End Structure

    ''' <summary>
    ''' Carries position state between steps while nodes are added, so the next child slot is not
    ''' searched for again.
    ''' </summary>
    Public Structure T_DISP_TREEVIEW_INFO           ' Keep the Indexc for TreeView Construction.
        Dim parentIndex As Integer
        Dim bMakeChild As Boolean
        Dim nextChildIndex As Integer
        Dim enabled As Byte
    End Structure

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Structures For Building Modle from Make Data
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Structure T_PRECONFIRM
        Dim strModel As String
        Dim strGroup As String
    End Structure
    Public Structure T_MAKE_BAND
        Dim gpIndex() As Integer
    End Structure

    Public Structure T_CHPLAN_BAND_INFO
        Dim bandAdr As UInt16
        Dim bandSize As UInt16
        Dim gpNum As Byte
        Dim topFreq As UInt16
        Dim tGp() As T_CHPLAN_GP_INFO
    End Structure

    ''' <summary>
    ''' Describes one group inside a channel-plan band by its page offset and size within the band's
    ''' EEPROM area.
    ''' </summary>
    Public Structure T_CHPLAN_GP_INFO
        Dim pageOffset As Byte
        Dim pageSize As Byte
        Dim topAdr As UInt16
        Dim cgIndex As Byte
        ''' <summary>
        ''' A structure's fields start at zero, so cgIndex only holds 255 after this is called. 255
        ''' is also the value the NONE members of the enums use.
        ''' </summary>
        Sub Initialize()
            cgIndex = 255
        End Sub
    End Structure


    ''' <summary>
    ''' Returns False for any location not listed below. In the GSC_TAIWAN case, a JAB destination
    ''' counts as customized only when one of three conditions holds. Each of the three checks can
    ''' only set True, so their order does not change the result.
    ''' </summary>
    Private Function isCustomizedForNBandBlock(ByVal simukeIndex As E_SIMUKE_INDEX) As Boolean
        Dim bRet As Boolean = False
        Select Case IniFileData.location
            Case E_GMC_OR_GSC.GSC_TAIWAN
                If tMyInfo.tDest(CInt(simukeIndex)).tUpdate.customFlag = 1 Then
                    ' JAB is 3, and CE6267 is also 3. A bare number can't tell destination
                    ' families apart, so this test only has meaning under the Taiwan location.
                    If simukeIndex = E_SIMUKE_INDEX.JAB Then
                        ' check GP CH assignment
                        For ix As Integer = 0 To UBound(tMyInfo.tDest(CInt(simukeIndex)).tUpdate.tCS_GPCH)
                            ' And does not short-circuit in VB, so both fields are read for every
                            ' entry. Exit For stops at the first enabled group whose band code is
                            ' WH.
                            If (tMyInfo.tDest(CInt(simukeIndex)).tUpdate.tCS_GPCH(ix).gpEnabled = E_TF_FLAG._TRUE) And (tMyInfo.tDest(CInt(simukeIndex)).tUpdate.tCS_GPCH(ix).bandCode = E_R1J_BAND_CODE.WH) Then
                                bRet = True
                                Exit For
                            End If
                        Next
                        ' check JB-Mputer
                        If (tMyInfo.tDest(CInt(simukeIndex)).tUpdate.tCS_TVBand(4).useFlag = 0) Or (Not tMyInfo.tDest(CInt(simukeIndex)).tUpdate.tCS_TVBand(4).guardBand_L = 0) Or (Not tMyInfo.tDest(CInt(simukeIndex)).tUpdate.tCS_TVBand(4).guardBand_H = 0) Then
                            ' Any change from the default settings of this TV band entry means
                            ' customized: useFlag cleared, or either guard band not zero.
                            bRet = True
                        End If
                        ' check JB NCH
                        If tMyInfo.tDest(CInt(simukeIndex)).tUpdate.customType = 1 Then
                            bRet = True
                        End If
                    Else
                        ' Any non-JAB destination with customFlag set counts as customized without
                        ' further checks.
                        bRet = True
                    End If
                Else
                    bRet = False
                End If
            Case E_GMC_OR_GSC.GSC_CN
                If tMyInfo.tDest(CInt(simukeIndex)).tUpdate.customFlag = 1 Then
                    bRet = True
                End If
            Case E_GMC_OR_GSC.GMC
                If tMyInfo.tDest(CInt(simukeIndex)).tUpdate.customFlag = 1 Then
                    bRet = True
                End If
            Case E_GMC_OR_GSC.GSC_US_LA
                If tMyInfo.tDest(CInt(simukeIndex)).tUpdate.customFlag = 1 Then
                    bRet = True
                End If
        End Select
        Return bRet
    End Function

    Enum E_WRITE_RET
        OK = 0
        NG
        BREAK
    End Enum

    ''' <summary>
    ''' Numbering restarts at 0 for each product family, so JB_V1, U1424_V1, CE3338_V1 and CN2935_V2
    ''' all equal 0. For example, JAB_V2 is 3 and U1424_V2 is also 3. The value is only meaningful
    ''' together with the family it belongs to.
    ''' </summary>
    Enum E_CH_PLAN_KIND_INDEX
        ' for Gamecube ver.1
        JB_V1 = 0                  ' 296ch
        J34B_V1                    ' 403ch
        ' for Gamecube ver.2
        JB_V2                      ' 262ch
        JAB_V2                     ' 448ch
        WL_V2                      ' 256ch
        WM_V2                      ' 336ch
        WH_V2                      ' 192ch
        J1_2G_V2                   ' 80ch
        WL_WM_WH_V3                ' 256/336/192ch
        WH_JB_J1_2G_V3             ' 192/262/80ch

        ' for Samurai ver.1
        U1424_V1 = 0
        U3040_V1
        U4250_V1
        ' for Samurai ver.2
        U1424_V2                    ' 288ch
        U3040_V2                    ' 480ch
        U4250_V2                    ' 608ch
        ' for R02DN
        CE3338_V1 = 0
        CE4248_V1
        CE5157_V1
        CE6267_V1
        CE3338_V2                   ' 496ch
        CE4248_V2                   ' 608ch
        CE5157_V2                   ' 720ch
        CE6267_V2                   ' 720ch
        ' for US/LA
        CN2935_V2 = 0               ' 208
        ''' <summary>
        ''' Only NONE is 255. No family reaches that value, which keeps it free as the empty marker.
        ''' </summary>
        NONE = 255
    End Enum

    Enum E_COMTYPE
        USB
        ETHERNET
        NONE = 255
    End Enum
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' for Form_Connect
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Enum E_EEPPAGE
        PAGE00
        PAGE01
        PAGE02
        PAGE03
        PAGE04
        PAGE05
        PAGE06
        PAGE07
        PAGE08
    End Enum


    Enum E_MODEL_TYPE_INDEX
        DWT_B01 = 0
        DWR_S01D
        DWT_P01
        DWM_01
        DWT_B01_E
        DWT_P01_E
        DWR_S02D
        DWM_02
        DWT_B01N
        DWM_02N
        DWR_S02DN
        DWR_P01DN_USB
        DWM_03N
        DWR_R01D
        DWR_R02D
        DWR_R02DN
        DWR_P01DN_ETHER
    End Enum

    ''' <summary>
    ''' Like the channel-plan enum, numbering restarts per family: WL, U1424, CE3338 and CN2935 are
    ''' all 0. The Gamecube group runs from WL=0 to WH_B_J1_2G=6.
    ''' </summary>
    Enum E_SIMUKE_INDEX
        WL = 0
        WM
        WH
        JAB
        J1_2G
        WL_WM_WH
        WH_B_J1_2G
        U1424 = 0
        U3040
        U4250
        CE3338 = 0
        CE4248
        CE5157
        CE6267
        CN2935 = 0
        NONE = 255
    End Enum
    Enum E_MAKE_BAND
        JB = 0
        J34B
        WL_WM_WH
        WH_B_1_2G   ' ch_plan_info()
        OTHERS
    End Enum
    Enum E_MAKE_TYPE
        PARENT = 0
        CHILD
    End Enum


    ' Use Now
    Private Function reConfirmDestinationForUSB(ByVal wrIndex As Integer) As E_DEST_CHECK
        Dim arrayDest(0) As Integer
        Dim tmpStrDest As String = ""

        ' The result stays ERR_COMM_ERROR unless both serial calls return True. A failed read is
        ' therefore reported apart from a destination mismatch.
        reConfirmDestinationForUSB = E_DEST_CHECK.ERR_COMM_ERROR

        ' Check Destination
        If Mod_SerialPort.GetDestination(tMyInfo.tComUSB(wrIndex).modelTypeIndex, arrayDest) = True Then
            If Mod_SerialPort.CheckDestination(tMyInfo.tComUSB(wrIndex).modelTypeIndex, tMyInfo.tComUSB(wrIndex).strCOMName, arrayDest, tmpStrDest) = True Then
                ' The string comparison is exact, so a difference in case or spacing from the
                ' stored strDest counts as a mismatch.
                If tMyInfo.tComUSB(wrIndex).strDest = tmpStrDest Then
                    reConfirmDestinationForUSB = E_DEST_CHECK.OK
                Else
                    reConfirmDestinationForUSB = E_DEST_CHECK.ERR_DEST_UNMATCH
                End If
            End If
        End If
    End Function

    Private Function reConfirmDestinationForEther(ByVal wrIndex As Integer) As E_DEST_CHECK
        Dim tmpByte As Byte = 0

        ' Starts as a communication error and only changes once the UDP request, the TCP connect
        ' and the code query have all succeeded.
        reConfirmDestinationForEther = E_DEST_CHECK.ERR_COMM_ERROR

        ' Check Destination
        If CmdUdpConnectionRequest(tMyInfo.tComEther(wrIndex).ipAdr, 1, RcvData_Ether) = True Then
            If ConnectTarget(tMyInfo.tComEther(wrIndex).ipAdr, TCP_APL_DEST_PORT) = True Then
                If CmdDestinationCode(0, tmpByte) = True Then
                    ' Compares the single destination code byte that the device reports with the
                    ' code stored for that Ethernet entry.
                    If tMyInfo.tComEther(wrIndex).destCode = tmpByte Then
                        reConfirmDestinationForEther = E_DEST_CHECK.OK
                    Else
                        reConfirmDestinationForEther = E_DEST_CHECK.ERR_DEST_UNMATCH
                    End If
                End If
            End If
        End If
        ' Runs on every path, so the TCP connection is released whichever step failed.
        DisconnectTarget()
    End Function

    ''' <summary>
    ''' Writes each page of the chosen channel plan as two text lines of 16 bytes each, in the Intel
    ''' HEX data-record layout.
    ''' </summary>
    Public Sub DebugMakeFile(ByVal eIndex As E_CH_PLAN_KIND_INDEX)
        Dim workByte As Byte
        Dim ix As Integer
        Dim cnt As Integer
        Dim tmpAdr As Integer = 0
        Dim tmpStr As String = ""

        Dim strFileName As String
        Dim sw As StreamWriter
        With My.Forms.Form_Top
            ' If the dialog is cancelled, nothing is written.
            If .OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                strFileName = .OpenFileDialog1.FileName
                ' False overwrites any existing file, and the text is written in Shift-JIS.
                sw = New System.IO.StreamWriter(strFileName, False, System.Text.Encoding.GetEncoding("shift_jis"))
                For ix = 0 To UBound(tAryEepRom(eIndex).tEepRom)
                    ' Only data(0) to data(31) are written, so each page must hold at least 32
                    ' bytes. CByte raises OverflowException for a value outside 0 to 255.
                    For cnt = 0 To 31
                        Select Case cnt
                            ' Starts a record with byte count 10 hex, the page address and record
                            ' type 00. For example, a page starting at 0x0100 gives ":10010000"
                            ' followed by 16 data bytes.
                            Case 0
                                tmpAdr = tAryEepRom(eIndex).tEepRom(ix).PageStartAddress

                                tmpStr = ":10"
                                tmpStr = tmpStr + tmpAdr.ToString("X4")
                                tmpStr = tmpStr + "00"

                                workByte = CByte(tAryEepRom(eIndex).tEepRom(ix).data(cnt))
                                tmpStr = tmpStr + workByte.ToString("X2")
                            ' Bytes 15 and 31 close the first and the second line of the page, so
                            ' each line carries exactly 16 bytes.
                            Case 15, 31
                                workByte = CByte(tAryEepRom(eIndex).tEepRom(ix).data(cnt))
                                tmpStr = tmpStr + workByte.ToString("X2")
                                sw.WriteLine(tmpStr)
                            ' The second line's address is the page start plus 16. For the 0x0100
                            ' example it begins ":10011000".
                            Case 16
                                tmpStr = ":10"
                                tmpStr = tmpStr + (tmpAdr + 16).ToString("X4")
                                tmpStr = tmpStr + "00"
                                workByte = CByte(tAryEepRom(eIndex).tEepRom(ix).data(cnt))
                                tmpStr = tmpStr + workByte.ToString("X2")
                            Case Else
                                workByte = CByte(tAryEepRom(eIndex).tEepRom(ix).data(cnt))
                                tmpStr = tmpStr + workByte.ToString("X2")
                        End Select
                    Next
                Next
                sw.Close()
            End If
        End With
    End Sub

    Public Sub Debug_Resource_Read()
        Dim eepType As Byte
        Dim resType As Byte
        Dim strResource As String = ""

        ' The resource type is chosen from the DWR_R02DN model and the "WL/WM/WH" label.
        resType = getResourseType(E_MODEL_TYPE_INDEX.DWR_R02DN, "WL/WM/WH")
        If Mod_Resource.Read_Resource(resType, strResource) = True Then
            eepType = getEepType(resType)
            ' Runs only after a successful read. It converts the resource text into
            ' EepromData_Erase, using the EEPROM type derived from the resource type.
            Mod_Resource.Conv_Str2EEPROM_Data(eepType, EepromData_Erase, strResource)
        End If
    End Sub

End Module
