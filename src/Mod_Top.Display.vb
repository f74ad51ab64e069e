' Keeps the top screen's per-destination file rows in step with the path settings held in
' IniFileData, and copies tree-view enable flags onto the USB and Ethernet communication entries.
' The enable update first normalises each tDispTreeViewInfo flag into a temporary array. It then
' uses IniFileData.location to pick a table of destination codes and gives each matching entry's
' enabled field the flag of its slot. The display update and the clear share one sequence: set the
' Form_Top row chosen by destIndex, store the path (or an empty string) in the IniFileData field
' for the current location and that index, then call WriteIniFile to save the whole structure.
' Both read the location from IniFileData, so it must be loaded before either is called.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module Mod_Top

  '-----------------------------------------------------------------------------------
  '  機能   ： Enabled Write and Erase 情報更新
  '
  '  注意点 ：
  '-----------------------------------------------------------------------------------
  Sub Update_Enabled_Write_and_Erase_Info()

    ' One counter serves the normalising loop and every USB and Ethernet loop below, since each
    ' loop sets it again from its start.
    Dim i As Integer

    ' Holds one normalised flag per tree-view entry. The slot numbers used later expect indexes up
    ' to 6 for JAPAN, 2 for USA, 3 for EUROPE and 0 for CHINA.
    Dim Enabled_Write_and_Erase_Info() As Integer
    ReDim Enabled_Write_and_Erase_Info(UBound(tDispTreeViewInfo))

    '-- Enabled Write and Erase設定をテンポラリへコピー
    For i = LBound(tDispTreeViewInfo) To UBound(tDispTreeViewInfo)
      ' Only 2 and 1 pass through unchanged; any other value, such as 5 or -1, is stored as 0, so
      ' later code sees just three states.
      If tDispTreeViewInfo(i).enabled = 2 Then
        Enabled_Write_and_Erase_Info(i) = 2
      ElseIf tDispTreeViewInfo(i).enabled = 1 Then
        Enabled_Write_and_Erase_Info(i) = 1
      Else
        Enabled_Write_and_Erase_Info(i) = 0
      End If
    Next i

    ' The location picks the table that maps destination codes to slots; codes not in the chosen
    ' table leave their entry's enabled value as it was.
    Select Case IniFileData.location
      Case E_LOCATION.JAPAN '仮location

        Dim USB_Dest_Max As Integer
        Dim USB_i_line As String
        ' The Nothing check comes before UBound, which cannot be taken on an unallocated array, so
        ' a missing USB list is skipped.
        If tMyInfo.tComUSB IsNot Nothing Then
          USB_Dest_Max = UBound(tMyInfo.tComUSB)
          For i = 0 To USB_Dest_Max
            '-- USB
            USB_i_line = tMyInfo.tComUSB(i).strDest
            ' strDest must equal a listed code exactly. For example, "JB" takes slot 3, while an
            ' unlisted code such as "XX" is left untouched.
            Select Case USB_i_line
              Case "WL"
                tMyInfo.tComUSB(i).enabled = Enabled_Write_and_Erase_Info(0)
              Case "WM"
                tMyInfo.tComUSB(i).enabled = Enabled_Write_and_Erase_Info(1)
              Case "WH"
                tMyInfo.tComUSB(i).enabled = Enabled_Write_and_Erase_Info(2)
              ' These three codes share one flag, so turning off slot 3 disables all of them
              ' together.
              Case "JAB", "JB", "J34B"
                tMyInfo.tComUSB(i).enabled = Enabled_Write_and_Erase_Info(3)
              Case "1.2G"
                tMyInfo.tComUSB(i).enabled = Enabled_Write_and_Erase_Info(4)
              ' Combined codes have their own slots (5 and 6), separate from the single codes they
              ' name, so "WL/WM/WH" does not follow slot 0.
              Case "WL/WM/WH"
                tMyInfo.tComUSB(i).enabled = Enabled_Write_and_Erase_Info(5)
              Case "WH/B/1.2G"
                tMyInfo.tComUSB(i).enabled = Enabled_Write_and_Erase_Info(6)
            End Select
          Next i 'USB Loop
        End If

        Dim Eth_Dest_Max As Integer
        Dim Eth_i_line As String
        If tMyInfo.tComEther IsNot Nothing Then

          Eth_Dest_Max = UBound(tMyInfo.tComEther)

          ' The Ethernet list uses the same code-to-slot mapping as the USB list above, so both
          ' media end up with matching flags for a destination.
          For i = 0 To Eth_Dest_Max   '各デスティネーション（WL,WM,WH, JAB,JB,J34B, 1.2G, WL/WM/WH, WH/B/1.2G）
            '-- ethernet
            Eth_i_line = tMyInfo.tComEther(i).strDest
            Select Case Eth_i_line
              Case "WL"
                tMyInfo.tComEther(i).enabled = Enabled_Write_and_Erase_Info(0)
              Case "WM"
                tMyInfo.tComEther(i).enabled = Enabled_Write_and_Erase_Info(1)
              Case "WH"
                tMyInfo.tComEther(i).enabled = Enabled_Write_and_Erase_Info(2)
              Case "JAB", "JB", "J34B"
                tMyInfo.tComEther(i).enabled = Enabled_Write_and_Erase_Info(3)
              Case "1.2G"
                tMyInfo.tComEther(i).enabled = Enabled_Write_and_Erase_Info(4)
              Case "WL/WM/WH"
                tMyInfo.tComEther(i).enabled = Enabled_Write_and_Erase_Info(5)
              Case "WH/B/1.2G"
                tMyInfo.tComEther(i).enabled = Enabled_Write_and_Erase_Info(6)
            End Select
          Next i 'Eternet Loop

        End If

      ' USA groups four codes into each of three slots; for example, "U3436" takes slot 1.
      Case E_LOCATION.USA '仮location

        Dim USB_Dest_Max As Integer
        Dim USB_i_line As String
        If tMyInfo.tComUSB IsNot Nothing Then
          USB_Dest_Max = UBound(tMyInfo.tComUSB)
          For i = 0 To USB_Dest_Max
            '-- USB
            USB_i_line = tMyInfo.tComUSB(i).strDest
            Select Case USB_i_line
              ' Any of these four codes reads slot 0; the trailing comment names the groups they
              ' belong to.
              Case "U1424", "U1416", "U1820", "U2224" '"UL/UH009", "UL/UH031"
                tMyInfo.tComUSB(i).enabled = Enabled_Write_and_Erase_Info(0)
              Case "U3040", "U3032", "U3436", "U3840" '"UL/UH048" or "UL/UH087"
                tMyInfo.tComUSB(i).enabled = Enabled_Write_and_Erase_Info(1)
              Case "U4250", "U4244", "U4648", "U5051" '"BL/BH"
                tMyInfo.tComUSB(i).enabled = Enabled_Write_and_Erase_Info(2)
            End Select
          Next i 'USB Loop
        End If

        Dim Eth_Dest_Max As Integer
        Dim Eth_i_line As String
        If tMyInfo.tComEther IsNot Nothing Then

          Eth_Dest_Max = UBound(tMyInfo.tComEther)

          For i = 0 To Eth_Dest_Max
            '-- ethernet
            Eth_i_line = tMyInfo.tComEther(i).strDest
            Select Case Eth_i_line
              Case "U1424", "U1416", "U1820", "U2224" '"UL/UH009", "UL/UH031"
                tMyInfo.tComEther(i).enabled = Enabled_Write_and_Erase_Info(0)
              Case "U3040", "U3032", "U3436", "U3840" '"UL/UH048" or "UL/UH087"
                tMyInfo.tComEther(i).enabled = Enabled_Write_and_Erase_Info(1)
              Case "U4250", "U4244", "U4648", "U5051" '"BL/BH"
                tMyInfo.tComEther(i).enabled = Enabled_Write_and_Erase_Info(2)
            End Select
          Next i 'Eternet Loop

        End If

      ' EUROPE uses four slots, and only slot 3 covers more than one code.
      Case E_LOCATION.EUROPE '仮location

        Dim USB_Dest_Max As Integer
        Dim USB_i_line As String
        If tMyInfo.tComUSB IsNot Nothing Then
          USB_Dest_Max = UBound(tMyInfo.tComUSB)
          For i = 0 To USB_Dest_Max
            '-- USB
            USB_i_line = tMyInfo.tComUSB(i).strDest
            Select Case USB_i_line
              Case "CE3338"
                tMyInfo.tComUSB(i).enabled = Enabled_Write_and_Erase_Info(0)
              Case "CE4248"
                tMyInfo.tComUSB(i).enabled = Enabled_Write_and_Erase_Info(1)
              Case "CE5157"
                tMyInfo.tComUSB(i).enabled = Enabled_Write_and_Erase_Info(2)
              ' "CE62", "CE65" and "CE67" share slot 3 with "CE6267", so all four follow one flag.
              Case "CE6267", "CE62", "CE65", "CE67"
                tMyInfo.tComUSB(i).enabled = Enabled_Write_and_Erase_Info(3)
            End Select
          Next i 'USB Loop
        End If

        Dim Eth_Dest_Max As Integer
        Dim Eth_i_line As String
        If tMyInfo.tComEther IsNot Nothing Then

          Eth_Dest_Max = UBound(tMyInfo.tComEther)

          For i = 0 To Eth_Dest_Max
            '-- ethernet
            Eth_i_line = tMyInfo.tComEther(i).strDest
            Select Case Eth_i_line
              Case "CE3338"
                tMyInfo.tComEther(i).enabled = Enabled_Write_and_Erase_Info(0)
              Case "CE4248"
                tMyInfo.tComEther(i).enabled = Enabled_Write_and_Erase_Info(1)
              Case "CE5157"
                tMyInfo.tComEther(i).enabled = Enabled_Write_and_Erase_Info(2)
              Case "CE6267", "CE62", "CE65", "CE67"
                tMyInfo.tComEther(i).enabled = Enabled_Write_and_Erase_Info(3)
            End Select
          Next i 'Eternet Loop

        End If

      ' CHINA has a single code, which reads slot 0; every other entry keeps its current value.
      Case E_LOCATION.CHINA '仮location

        Dim USB_Dest_Max As Integer
        Dim USB_i_line As String
        If tMyInfo.tComUSB IsNot Nothing Then
          USB_Dest_Max = UBound(tMyInfo.tComUSB)
          For i = 0 To USB_Dest_Max
            '-- USB
            USB_i_line = tMyInfo.tComUSB(i).strDest
            Select Case USB_i_line
              Case "CN2935"
                tMyInfo.tComUSB(i).enabled = Enabled_Write_and_Erase_Info(0)
            End Select
          Next i 'USB Loop
        End If

        Dim Eth_Dest_Max As Integer
        Dim Eth_i_line As String
        If tMyInfo.tComEther IsNot Nothing Then

          Eth_Dest_Max = UBound(tMyInfo.tComEther)

          For i = 0 To Eth_Dest_Max
            '-- ethernet
            Eth_i_line = tMyInfo.tComEther(i).strDest
            Select Case Eth_i_line
              Case "CN2935"
                tMyInfo.tComEther(i).enabled = Enabled_Write_and_Erase_Info(0)
            End Select
          Next i 'Eternet Loop

        End If

      ' For any other location neither list is changed, and the temporary array is simply
      ' discarded.
      Case Else
        ' 何もしない
    End Select

  End Sub


  '-----------------------------------------------------------------------------------
  '  機能   ： Top画面 Disp更新(true情報 ini情報)
  '
  '  注意点 ：
  '
  '-----------------------------------------------------------------------------------
  Sub Update_Disp_Top(ByVal destIndex As Byte, ByVal strPath As String)
    ' Any runtime error in the control updates or the save jumps to a label that just exits, so
    ' failures are silent and the later steps are skipped.
    On Error GoTo ERR_Update_Disp_Top

    '-- 一時変数定義
    Dim fileName As String
    Dim top_location As Byte

    ' The location is read once into a Byte and compared against the E_LOCATION values below.
    top_location = IniFileData.location

    ' Only the last part of the path is shown in the text box, e.g. "C:\data\a.bin" gives "a.bin";
    ' the full path goes into the tooltip.
    fileName = System.IO.Path.GetFileName(strPath)

    With Form_Top
      ' destIndex selects one of five rows; an index outside DEST_INDEX_0 to DEST_INDEX_4 changes
      ' no control, but the save below still runs.
      Select Case destIndex
        Case DEST_INDEX_0
          .Btn_Property1.Enabled = True
          .Txt_FileName1.Text = fileName
          .ToolTip1.SetToolTip(.Txt_FileName1, strPath)
          'ini情報は省略
        Case DEST_INDEX_1
          .Btn_Property2.Enabled = True
          .Txt_FileName2.Text = fileName
          .ToolTip1.SetToolTip(.Txt_FileName2, strPath)
          'ini情報は省略
        Case DEST_INDEX_2
          .Btn_Property3.Enabled = True
          .Txt_FileName3.Text = fileName
          .ToolTip1.SetToolTip(.Txt_FileName3, strPath)
          'ini情報は省略
        Case DEST_INDEX_3
          .Btn_Property4.Enabled = True
          .Txt_FileName4.Text = fileName
          .ToolTip1.SetToolTip(.Txt_FileName4, strPath)
          'ini情報は省略
        Case DEST_INDEX_4
          .Btn_Property5.Enabled = True
          .Txt_FileName5.Text = fileName
          .ToolTip1.SetToolTip(.Txt_FileName5, strPath)
          'ini情報は省略
        Case Else
      End Select

      '-- true情報更新
      Select Case top_location
        ' JAPAN keeps up to five paths, USA three, EUROPE four and CHINA one. A row beyond a
        ' location's count is shown but not stored, e.g. DEST_INDEX_3 under USA.
        Case E_LOCATION.JAPAN
          Select Case destIndex
            Case DEST_INDEX_0
              IniFileData.loc1src1 = strPath
            Case DEST_INDEX_1
              IniFileData.loc1src2 = strPath
            Case DEST_INDEX_2
              IniFileData.loc1src3 = strPath
            Case DEST_INDEX_3
              IniFileData.loc1src4 = strPath
            Case DEST_INDEX_4
              IniFileData.loc1src5 = strPath
            Case Else
          End Select
        Case E_LOCATION.USA
          Select Case destIndex
            Case DEST_INDEX_0
              IniFileData.loc2src1 = strPath
            Case DEST_INDEX_1
              IniFileData.loc2src2 = strPath
            Case DEST_INDEX_2
              IniFileData.loc2src3 = strPath
            Case Else
          End Select
        Case E_LOCATION.EUROPE
          Select Case destIndex
            Case DEST_INDEX_0
              IniFileData.loc3src1 = strPath
            Case DEST_INDEX_1
              IniFileData.loc3src2 = strPath
            Case DEST_INDEX_2
              IniFileData.loc3src3 = strPath
            Case DEST_INDEX_3
              IniFileData.loc3src4 = strPath
            Case Else
          End Select
        Case E_LOCATION.CHINA
          Select Case destIndex
            Case DEST_INDEX_0
              IniFileData.loc4src1 = strPath
          End Select
        ' An unknown location stores no path, but the ini file is still rewritten with the
        ' unchanged data.
        Case Else
      End Select

      '-- ini file更新
      WriteIniFile(IniFileData)

      '-- 終了処理
    End With

    ' Ends the normal path here so it does not fall into the error label.
    Exit Sub
' The handler drops the error without reporting it; IniFileData may already hold the new path even
' if the save failed.
ERR_Update_Disp_Top:
    Exit Sub

  End Sub

  '-----------------------------------------------------------------------------------
  '  機能   ： Top画面 Disp情報更新(true情報 ini情報)
  '
  '  注意点 ：
  '
  '-----------------------------------------------------------------------------------
  Sub Clear_Disp_Top(ByVal destIndex As Byte)

    ' Same silent error handling as in Update_Disp_Top: any failure exits and skips the remaining
    ' steps.
    On Error GoTo ERR_Clear_Disp_Top

    Dim fileName As String
    Dim top_location As Byte

    top_location = IniFileData.location

    ' One empty string clears the text box, the tooltip and the stored setting, so the row and the
    ' ini field stay consistent.
    fileName = ""

    With Form_Top
      Select Case destIndex
        Case DEST_INDEX_0
          ' The property button is set enabled here too, just as when a file is loaded, so
          ' clearing does not disable it.
          .Btn_Property1.Enabled = True
          .Txt_FileName1.Text = fileName
          .ToolTip1.SetToolTip(.Txt_FileName1, fileName)
          'ini情報は省略
        Case DEST_INDEX_1
          .Btn_Property2.Enabled = True
          .Txt_FileName2.Text = fileName
          .ToolTip1.SetToolTip(.Txt_FileName2, fileName)
          'ini情報は省略
        Case DEST_INDEX_2
          .Btn_Property3.Enabled = True
          .Txt_FileName3.Text = fileName
          .ToolTip1.SetToolTip(.Txt_FileName3, fileName)
          'ini情報は省略
        Case DEST_INDEX_3
          .Btn_Property4.Enabled = True
          .Txt_FileName4.Text = fileName
          .ToolTip1.SetToolTip(.Txt_FileName4, fileName)
          'ini情報は省略
        Case DEST_INDEX_4
          .Btn_Property5.Enabled = True
          .Txt_FileName5.Text = fileName
          .ToolTip1.SetToolTip(.Txt_FileName5, fileName)
          'ini情報は省略
        Case Else
      End Select

      '-- true情報更新
      Select Case top_location
        ' The location and index mapping matches Update_Disp_Top, so clearing an index empties the
        ' same field that loading it filled.
        Case E_LOCATION.JAPAN
          Select Case destIndex
            Case DEST_INDEX_0
              IniFileData.loc1src1 = fileName
            Case DEST_INDEX_1
              IniFileData.loc1src2 = fileName
            Case DEST_INDEX_2
              IniFileData.loc1src3 = fileName
            Case DEST_INDEX_3
              IniFileData.loc1src4 = fileName
            Case DEST_INDEX_4
              IniFileData.loc1src5 = fileName
            Case Else
          End Select
        Case E_LOCATION.USA
          Select Case destIndex
            Case DEST_INDEX_0
              IniFileData.loc2src1 = fileName
            Case DEST_INDEX_1
              IniFileData.loc2src2 = fileName
            Case DEST_INDEX_2
              IniFileData.loc2src3 = fileName
            Case Else
          End Select
        Case E_LOCATION.EUROPE
          Select Case destIndex
            Case DEST_INDEX_0
              IniFileData.loc3src1 = fileName
            Case DEST_INDEX_1
              IniFileData.loc3src2 = fileName
            Case DEST_INDEX_2
              IniFileData.loc3src3 = fileName
            Case DEST_INDEX_3
              IniFileData.loc3src4 = fileName
            Case Else
          End Select
        Case E_LOCATION.CHINA
          Select Case destIndex
            Case DEST_INDEX_0
              IniFileData.loc4src1 = fileName
          End Select
        ' Other locations clear no field; the ini file is still written below.
        Case Else
      End Select

      '-- ini file更新
      WriteIniFile(IniFileData)

      '-- 終了処理
    End With

    ' Normal exit before the error label.
    Exit Sub

' Errors during clearing are swallowed; the form may be cleared while the stored path remains.
ERR_Clear_Disp_Top:
    Exit Sub

  End Sub
End Module
