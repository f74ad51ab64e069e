' Keeps two shared stores and drives a TreeView from them: tDispTreeViewInfo holds per-index
' display state (whether children exist, the parent node index, an enabled flag), and tTreeView
' holds parents and their children built from USB or Ethernet entries. Update_TreeViewFont makes a
' parent node and its children bold or regular depending on whether the matching file name text
' boxes on Form_Top are filled, and it records the result in the enabled flag.
' init_disp_treeView_Info sizes the display array from the location table, and
' Clear_disp_treeView_Info resets its contents. make_treeview_info must add a parent (PARENT)
' before children (CHILD) can attach to it. getCHPlanKindIndex turns a location, destination
' string and model type into a plan kind stored on each child.
Partial Module Mod_Top

    '--- ツリービュー表示情報
    '--- ControlPlanでのツリービューのインデックス
    '--- PlanFileの情報

    Sub Update_TreeViewFont(ByRef obj As TreeView, ByVal eTrVIndex As E_SIMUKE_INDEX)

        '----------------------------------------------------------------------------
        '   機能        : ChPlanのツリービューの表示色非表示の更新処理
        '   返り値      : なし
        '   機能説明    : 
        '   備考        : 
        '----------------------------------------------------------------------------

        '--- 各パラメータの定義
        Dim strFileNameBuf As String

        ' For the two combined indexes, the three boxes of the group are held here, while
        ' strFileNameBuf holds the single box for the other indexes; exactly one of the two is
        ' filled per call.
        Dim strFileNameBufList() As String
        Dim i As Integer
        Dim strTextBackup As String                     'ノードを操作した時の情報ロスト対策

        ' Both fonts are Arial 9 and are created anew on each call; bold marks a group whose file
        ' name is set, regular marks one that is empty.
        Dim TRV_FontForSelected As System.Drawing.Font  '選択されている時のフォント
        Dim TRV_FontForNonSelected As System.Drawing.Font '選択されていない時のフォント
        Dim comNum As Integer

        '各種初期化
        TRV_FontForSelected = New Font("Arial", 9, System.Drawing.FontStyle.Bold)
        TRV_FontForNonSelected = New Font("Arial", 9, System.Drawing.FontStyle.Regular)

        strFileNameBuf = ""
        ' ReDim to 2 gives elements 0 to 2, one per text box of a combined group, and the loop
        ' below empties them so stale values cannot carry over.
        ReDim strFileNameBufList(2)
        strTextBackup = ""

        For i = 0 To UBound(strFileNameBufList)
            strFileNameBufList(i) = ""
        Next

        With Form_Top
            ' WL to WH and JAB to J1_2G read boxes 1 to 5 in order; WL_WM_WH reads boxes 1 to 3
            ' and WH_B_J1_2G reads boxes 3 to 5, so box 3 belongs to both groups. Any other index
            ' leaves both buffers empty and lands in the regular-font branch below.
            Select Case eTrVIndex
                Case E_SIMUKE_INDEX.WL
                    strFileNameBuf = .Txt_FileName1.Text
                Case E_SIMUKE_INDEX.WM
                    strFileNameBuf = .Txt_FileName2.Text
                Case E_SIMUKE_INDEX.WH
                    strFileNameBuf = .Txt_FileName3.Text
                Case E_SIMUKE_INDEX.JAB
                    strFileNameBuf = .Txt_FileName4.Text
                Case E_SIMUKE_INDEX.J1_2G
                    strFileNameBuf = .Txt_FileName5.Text
                Case E_SIMUKE_INDEX.WL_WM_WH
                    strFileNameBufList(0) = .Txt_FileName1.Text
                    strFileNameBufList(1) = .Txt_FileName2.Text
                    strFileNameBufList(2) = .Txt_FileName3.Text
                Case E_SIMUKE_INDEX.WH_B_J1_2G
                    strFileNameBufList(0) = .Txt_FileName3.Text
                    strFileNameBufList(1) = .Txt_FileName4.Text
                    strFileNameBufList(2) = .Txt_FileName5.Text
            End Select
        End With

        ' The enum value is used directly as the array index, so tDispTreeViewInfo must already be
        ' dimensioned to cover it by init_disp_treeView_Info.
        comNum = CType(eTrVIndex, Integer)

        ' Entries with no children made are left untouched; parentIndex must then be a valid
        ' top-level node index of obj.
        If tDispTreeViewInfo(comNum).bMakeChild = True Then

            Select Case eTrVIndex
                Case E_SIMUKE_INDEX.WL_WM_WH, E_SIMUKE_INDEX.WH_B_J1_2G
                    ' A combined group counts as set when any one of its boxes is nonempty; for
                    ' example, only box 3 filled still makes WL_WM_WH and WH_B_J1_2G bold.
                    If strFileNameBufList(0) <> "" _
                    Or strFileNameBufList(1) <> "" _
                    Or strFileNameBufList(2) <> "" Then
                        ' enabled becomes 2 when a file name is present and 1 when not;
                        ' Clear_disp_treeView_Info sets 0, so 0 means not evaluated since the last
                        ' clear.
                        tDispTreeViewInfo(comNum).enabled = 2
                        obj.Nodes(tDispTreeViewInfo(comNum).parentIndex).NodeFont = TRV_FontForSelected

                        ' Each child under the parent gets the same bold font as the parent.
                        For i = 0 To obj.Nodes(tDispTreeViewInfo(comNum).parentIndex).Nodes.Count - 1
                            obj.Nodes(tDispTreeViewInfo(comNum).parentIndex).Nodes(i).NodeFont = TRV_FontForSelected
                        Next i
                    Else
                        tDispTreeViewInfo(comNum).enabled = 1
                        obj.Nodes(tDispTreeViewInfo(comNum).parentIndex).NodeFont = TRV_FontForNonSelected

                        For i = 0 To obj.Nodes(tDispTreeViewInfo(comNum).parentIndex).Nodes.Count - 1

                            'ツリービューの表示がなぜかハミ毛するため対策処理
                            strTextBackup = obj.Nodes(tDispTreeViewInfo(comNum).parentIndex).Nodes(i).Text
                            ' After the font changes, the label is cleared and restored from
                            ' strTextBackup; setting Text again makes the control redraw the node
                            ' with the new font, and the backup is what keeps the label from being
                            ' lost.
                            obj.Nodes(tDispTreeViewInfo(comNum).parentIndex).Nodes(i).NodeFont = TRV_FontForNonSelected
                            obj.Nodes(tDispTreeViewInfo(comNum).parentIndex).Nodes(i).Text = ""
                            obj.Nodes(tDispTreeViewInfo(comNum).parentIndex).Nodes(i).Text = strTextBackup

                        Next i
                    End If

                Case Else
                    ' For a single index the rule is the same as for groups but with one box: bold
                    ' when its text is nonempty, regular otherwise.
                    If strFileNameBuf <> "" Then
                        tDispTreeViewInfo(comNum).enabled = 2
                        obj.Nodes(tDispTreeViewInfo(comNum).parentIndex).NodeFont = TRV_FontForSelected

                        For i = 0 To obj.Nodes(tDispTreeViewInfo(comNum).parentIndex).Nodes.Count - 1
                            obj.Nodes(tDispTreeViewInfo(comNum).parentIndex).Nodes(i).NodeFont = TRV_FontForSelected
                        Next i
                    Else
                        tDispTreeViewInfo(comNum).enabled = 1
                        obj.Nodes(tDispTreeViewInfo(comNum).parentIndex).NodeFont = TRV_FontForNonSelected

                        For i = 0 To obj.Nodes(tDispTreeViewInfo(comNum).parentIndex).Nodes.Count - 1

                            'ツリービューの表示がなぜかハミ毛するため対策処理
                            strTextBackup = obj.Nodes(tDispTreeViewInfo(comNum).parentIndex).Nodes(i).Text
                            obj.Nodes(tDispTreeViewInfo(comNum).parentIndex).Nodes(i).NodeFont = TRV_FontForNonSelected
                            obj.Nodes(tDispTreeViewInfo(comNum).parentIndex).Nodes(i).Text = ""
                            obj.Nodes(tDispTreeViewInfo(comNum).parentIndex).Nodes(i).Text = strTextBackup

                        Next i
                    End If

            End Select
        Else
            'NON処理
        End If

        TRV_FontForSelected = Nothing
        TRV_FontForNonSelected = Nothing
    End Sub

    ''' <summary>
    ''' For JAPAN, refreshing one index also refreshes each combined group that contains its box, so
    ''' WH makes three calls and WL, WM, JAB and J1_2G make two. Under JAPAN a combined index passed
    ''' in directly matches no case and nothing is refreshed. The other three locations refresh only
    ''' the given index, and any other location does nothing.
    ''' </summary>
    Sub Update_TreeViewFont_For_ReadAndSave(ByRef pObj As TreeView, ByVal eTrVIndex As E_SIMUKE_INDEX)

        Select Case IniFileData.location

            Case E_LOCATION.JAPAN
                Select Case eTrVIndex
                    Case E_SIMUKE_INDEX.WL
                        Update_TreeViewFont(pObj, E_SIMUKE_INDEX.WL)           'アイテムが子持ちの時
                        Update_TreeViewFont(pObj, E_SIMUKE_INDEX.WL_WM_WH)     'アイテムが親の時
                    Case E_SIMUKE_INDEX.WM
                        Update_TreeViewFont(pObj, E_SIMUKE_INDEX.WM)           'アイテムが子持ちの時
                        Update_TreeViewFont(pObj, E_SIMUKE_INDEX.WL_WM_WH)     'アイテムが親の時
                    Case E_SIMUKE_INDEX.WH
                        Update_TreeViewFont(pObj, E_SIMUKE_INDEX.WH)           'アイテムが子持ちの時
                        Update_TreeViewFont(pObj, E_SIMUKE_INDEX.WL_WM_WH)     'アイテムが親の時
                        Update_TreeViewFont(pObj, E_SIMUKE_INDEX.WH_B_J1_2G)    'アイテムが親の時
                    Case E_SIMUKE_INDEX.JAB
                        Update_TreeViewFont(pObj, E_SIMUKE_INDEX.JAB)          'アイテムが子持ちの時
                        Update_TreeViewFont(pObj, E_SIMUKE_INDEX.WH_B_J1_2G)    'アイテムが親の時
                    Case E_SIMUKE_INDEX.J1_2G
                        Update_TreeViewFont(pObj, E_SIMUKE_INDEX.J1_2G)        'アイテムが子持ちの時
                        Update_TreeViewFont(pObj, E_SIMUKE_INDEX.WH_B_J1_2G)    'アイテムが親の時
                End Select

            Case E_LOCATION.USA
                Update_TreeViewFont(pObj, eTrVIndex)

            Case E_LOCATION.EUROPE
                Update_TreeViewFont(pObj, eTrVIndex)

            Case E_LOCATION.CHINA
                Update_TreeViewFont(pObj, eTrVIndex)

        End Select

    End Sub

    ''' <summary>
    ''' Refreshes indexes 0 up to the table count minus one for the current location, casting each
    ''' counter value to E_SIMUKE_INDEX; for example, a count of 7 refreshes indexes 0 to 6.
    ''' </summary>
    Sub Update_TreeViewFont_All(ByRef obj As TreeView)

        '----------------------------------------------------------------------------
        '   機能        : 全てのChPlanのツリービューの表示色非表示の更新処理
        '   返り値      : なし
        '   機能説明    : 
        '   備考        : 
        '----------------------------------------------------------------------------

        '--- 各パラメータの定義
        Dim LDIndex As Integer
        Dim i As Integer

        With IniFileData
            ' location is taken as starting at 1, so subtracting one gives the zero-based row of
            ' LDNum_TreeView_Table.
            LDIndex = .location - 1
        End With

        For i = 0 To LDNum_TreeView_Table(LDIndex) - 1
            Update_TreeViewFont(obj, CType(i, E_SIMUKE_INDEX))
        Next i

    End Sub

    ''' <summary>
    ''' Sizes tDispTreeViewInfo to the table count for the current location so every index from 0 to
    ''' count minus one has an entry; ReDim without Preserve discards any earlier entries.
    ''' </summary>
    Private Sub init_disp_treeView_Info()

        '----------------------------------------------------------------------------
        '   機能        : 表示データ情報の初期化
        '   返り値      : なし
        '   機能説明    : 
        '   備考        : 
        '----------------------------------------------------------------------------

        '--- 各パラメータの定義
        Dim LDIndex As Integer
        Dim _com_num As Integer

        With IniFileData
            LDIndex = .location - 1
            Select Case .location
                ' A location outside these four leaves tDispTreeViewInfo as it was.
                Case E_LOCATION.JAPAN, E_LOCATION.USA, E_LOCATION.EUROPE, E_LOCATION.CHINA
                    _com_num = LDNum_TreeView_Table(LDIndex)
                    ReDim tDispTreeViewInfo(_com_num - 1)

            End Select
        End With

    End Sub

    ''' <summary>
    ''' Resets every entry to no children, parent 0, next child 0 and enabled 0 without resizing;
    ''' the array must already be dimensioned because UBound is taken on it.
    ''' </summary>
    Sub Clear_disp_treeView_Info()

        '----------------------------------------------------------------------------
        '   機能        : 表示データ情報のクリア処理
        '   返り値      : なし
        '   機能説明    : 
        '   備考        : 
        '----------------------------------------------------------------------------

        '--- 各パラメータの定義
        Dim i As Integer

        TreeViewParentIndex = 0

        For i = 0 To UBound(tDispTreeViewInfo)

            tDispTreeViewInfo(i).bMakeChild = False
            tDispTreeViewInfo(i).parentIndex = 0
            tDispTreeViewInfo(i).nextChildIndex = 0
            tDispTreeViewInfo(i).enabled = 0
        Next i

    End Sub

    ''' <summary>
    ''' PARENT appends a new parent that carries one first child; CHILD appends a child to the first
    ''' parent whose recorded simukeIndex matches. In both modes the child's fields are copied from
    ''' tComUsb or tComEther at comIndex, chosen by comType.
    ''' </summary>
    Private Sub make_treeview_info(ByVal tComUsb() As T_COM_USB, ByVal tComEther() As T_COM_ETHER, ByVal comIndex As Integer, ByVal makeType As E_MAKE_TYPE _
                                   , ByVal simukeIndex As E_SIMUKE_INDEX, ByVal comType As E_COMTYPE)

        '----------------------------------------------------------------------------
        '   機能        : ツリービュー情報の作成処理
        '   返り値      : なし
        '   機能説明    : 
        '   備考        : 
        '----------------------------------------------------------------------------
        Dim b_first As Boolean = True
        Dim eChPlanKind As E_CH_PLAN_KIND_INDEX

        Dim Loop_Child As Integer
        Dim Num_Child As Integer
        Dim Loop_Com As Integer
        Dim ipAdrBuf As System.Net.IPAddress = Nothing

        Select Case makeType
            Case E_MAKE_TYPE.PARENT

                'tParent=親ノードの数
                Loop_Com = tTreeView.parentNum

                '構造体サイズの切り替え
                ReDim Preserve tTreeView.tParent(Loop_Com)
                ReDim Preserve tTreeView.parentNodeIndexTable(Loop_Com)

                With tTreeView.tParent(Loop_Com)

                    ' A newly added slot starts with childNum 0, so tChild gets one element and
                    ' the first child goes at index 0.
                    Num_Child = .childNum
                    ReDim .tChild(Num_Child)

                    Loop_Child = Num_Child
                    ' Recording simukeIndex here is what lets a later CHILD call find this parent.
                    tTreeView.parentNodeIndexTable(Loop_Com) = simukeIndex
                    ' parentNum is increased only after the slot is filled, so it always equals
                    ' the number of parents added.
                    tTreeView.parentNum = tTreeView.parentNum + 1

                    With .tChild(Loop_Child)

                        .comType = comType

                        Select Case comType

                            Case E_COMTYPE.USB
                                .modelType = tComUsb(comIndex).modelTypeIndex
                                .strComPort = tComUsb(comIndex).strCOMName
                                .comIndex = comIndex
                                .strDestDetail = tComUsb(comIndex).strDest
                                ' USB children store a COM port name and no IP address; Ethernet
                                ' children below store an IP address and no COM port.
                                .ipAdr = ipAdrBuf

                                eChPlanKind = getCHPlanKindIndex(tComUsb(comIndex).modelTypeIndex, tComUsb(comIndex).strDest)

                            Case E_COMTYPE.ETHERNET
                                .modelType = tComEther(comIndex).modelTypeIndex
                                .comIndex = comIndex
                                .strDestDetail = tComEther(comIndex).strDest
                                .ipAdr = tComEther(comIndex).ipAdr

                                eChPlanKind = getCHPlanKindIndex(tComEther(comIndex).modelTypeIndex, tComEther(comIndex).strDest)

                        End Select

                        ' When the lookup gives NONE, chPlanType keeps whatever value it already
                        ' had.
                        If eChPlanKind <> E_CH_PLAN_KIND_INDEX.NONE Then
                            .chPlanType = eChPlanKind
                        End If
                    End With

                    .childNum = .childNum + 1

                End With

            Case E_MAKE_TYPE.CHILD

                ' At least one PARENT call must come first, since UBound needs tParent to exist.
                ' Exit For leaves Loop_Com at the matching parent, and b_first stays True when no
                ' parent matches.
                For Loop_Com = 0 To UBound(tTreeView.tParent)
                    If simukeIndex = tTreeView.parentNodeIndexTable(Loop_Com) Then
                        b_first = False
                        Exit For
                    End If
                Next Loop_Com

                ' When no parent matches, the child is silently dropped.
                If b_first = False Then
                    With tTreeView.tParent(Loop_Com)

                        Num_Child = .childNum
                        ' Preserve keeps existing children; for example, childNum 2 gives tChild(0
                        ' To 2), the new child goes to 2 and childNum becomes 3.
                        ReDim Preserve .tChild(Num_Child)

                        Loop_Child = Num_Child

                        With .tChild(Loop_Child)

                            .comType = comType

                            Select Case comType
                                Case E_COMTYPE.USB
                                    .modelType = tComUsb(comIndex).modelTypeIndex
                                    .strComPort = tComUsb(comIndex).strCOMName
                                    .comIndex = comIndex
                                    .strDestDetail = tComUsb(comIndex).strDest
                                    .ipAdr = ipAdrBuf

                                    eChPlanKind = getCHPlanKindIndex(tComUsb(comIndex).modelTypeIndex, tComUsb(comIndex).strDest)

                                Case E_COMTYPE.ETHERNET
                                    .modelType = tComEther(comIndex).modelTypeIndex
                                    .comIndex = comIndex
                                    .strDestDetail = tComEther(comIndex).strDest
                                    .ipAdr = tComEther(comIndex).ipAdr

                                    eChPlanKind = getCHPlanKindIndex(tComEther(comIndex).modelTypeIndex, tComEther(comIndex).strDest)

                            End Select

                            If eChPlanKind <> E_CH_PLAN_KIND_INDEX.NONE Then
                                .chPlanType = eChPlanKind
                            End If
                        End With

                        .childNum = .childNum + 1
                    End With
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Assigns Nothing to tTreeView, discarding all parents and children built by
    ''' make_treeview_info.
    ''' </summary>
    Private Sub init_treeview_info()

        '----------------------------------------------------------------------------
        '   機能        : ツリービュー情報の初期化処理
        '   返り値      : なし
        '   機能説明    : 
        '   備考        : 
        '----------------------------------------------------------------------------

        tTreeView = Nothing

    End Sub

    ''' <summary>
    ''' Same reset as init_treeview_info, but reachable from outside the module.
    ''' </summary>
    Sub Clear_treeview_info()

        '----------------------------------------------------------------------------
        '   機能        : ツリービュー情報のクリア処理
        '   返り値      : なし
        '   機能説明    : 
        '   備考        : 
        '----------------------------------------------------------------------------

        tTreeView = Nothing

    End Sub

    ''' <summary>
    ''' Maps the current location and destination string, and for some strings also the model type,
    ''' to a plan kind; a destination not listed for the location returns NONE.
    ''' </summary>
    Private Function getCHPlanKindIndex(ByVal eModelTypeIndex As E_MODEL_TYPE_INDEX, ByVal strDest As String) As E_CH_PLAN_KIND_INDEX

        '----------------------------------------------------------------------------
        '   機能        : ChPlan分類のインデックスの取得
        '
        '   返り値      : ChPlan分類のインデックス
        '   機能説明    : 
        '   備考        : 
        '----------------------------------------------------------------------------

        On Error GoTo ErrHandler

        ' Starting from NONE means an unlisted location or destination falls through to NONE
        ' without further checks.
        Dim eChPlanKindIndexBuf As E_CH_PLAN_KIND_INDEX = E_CH_PLAN_KIND_INDEX.NONE

        Select Case IniFileData.location

            Case E_LOCATION.JAPAN

                Select Case strDest
                    Case "WL"
                        eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.WL_V2
                    Case "WM"
                        eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.WM_V2
                    Case "WH"
                        eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.WH_V2
                    Case "JAB"
                        eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.JAB_V2
                    Case "J34B"
                        eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.J34B_V1
                    Case "JB"
                        ' The four models DWT_B01, DWR_S01D, DWT_P01 and DWR_S02D turn "JB" into
                        ' JB_V1; every other model turns it into JAB_V2.
                        Select Case eModelTypeIndex
                            Case E_MODEL_TYPE_INDEX.DWT_B01, E_MODEL_TYPE_INDEX.DWR_S01D, E_MODEL_TYPE_INDEX.DWT_P01, E_MODEL_TYPE_INDEX.DWR_S02D
                                eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.JB_V1
                            Case Else
                                eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.JAB_V2
                        End Select
                    Case "1.2G"
                        eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.J1_2G_V2
                    Case "WL/WM/WH"
                        eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.WL_WM_WH_V3
                    Case "WH/B/1.2G"
                        eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.WH_JB_J1_2G_V3
                End Select

            Case E_LOCATION.USA

                Select Case strDest

                    ' U1424, U3040 and U4250 give the four listed models JB_V1, J34B_V1 and JB_V2
                    ' respectively, and all other models JAB_V2, WL_V2 and WM_V2.
                    Case "U1424"
                        Select Case eModelTypeIndex
                            Case E_MODEL_TYPE_INDEX.DWT_B01, E_MODEL_TYPE_INDEX.DWR_S01D, E_MODEL_TYPE_INDEX.DWT_P01, E_MODEL_TYPE_INDEX.DWR_S02D
                                eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.JB_V1
                            Case Else
                                eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.JAB_V2
                        End Select

                    Case "U3040"
                        Select Case eModelTypeIndex
                            Case E_MODEL_TYPE_INDEX.DWT_B01, E_MODEL_TYPE_INDEX.DWR_S01D, E_MODEL_TYPE_INDEX.DWT_P01, E_MODEL_TYPE_INDEX.DWR_S02D
                                eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.J34B_V1
                            Case Else
                                eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.WL_V2
                        End Select

                    Case "U4250"
                        Select Case eModelTypeIndex
                            Case E_MODEL_TYPE_INDEX.DWT_B01, E_MODEL_TYPE_INDEX.DWR_S01D, E_MODEL_TYPE_INDEX.DWT_P01, E_MODEL_TYPE_INDEX.DWR_S02D
                                eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.JB_V2
                            Case Else
                                eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.WM_V2
                        End Select

                    ' These destinations map to the same kind whatever the model type.
                    Case "U1416", "U1820", "U2224"
                        eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.JB_V1

                    Case "U3032", "U3436", "U3840"
                        eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.J34B_V1

                    Case "U4244", "U4648", "U5051"
                        eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.JB_V2

                End Select

            Case E_LOCATION.EUROPE

                Select Case strDest
                    ' Europe follows the same shape: the four listed models get one kind and all
                    ' other models get another; for example, CE5157 gives JB_V2 for DWT_P01 but
                    ' WH_V2 otherwise.
                    Case "CE3338"   '標準　現ZX4248
                        Select Case eModelTypeIndex
                            Case E_MODEL_TYPE_INDEX.DWT_B01, E_MODEL_TYPE_INDEX.DWR_S01D, E_MODEL_TYPE_INDEX.DWT_P01, E_MODEL_TYPE_INDEX.DWR_S02D
                                eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.JB_V1
                            Case Else
                                eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.WL_V2
                        End Select

                    Case "CE4248", "CE4649"      'X5157→X4649に仕様変更
                        Select Case eModelTypeIndex
                            Case E_MODEL_TYPE_INDEX.DWT_B01, E_MODEL_TYPE_INDEX.DWR_S01D, E_MODEL_TYPE_INDEX.DWT_P01, E_MODEL_TYPE_INDEX.DWR_S02D
                                eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.J34B_V1
                            Case Else
                                eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.WM_V2
                        End Select

                    Case "CE5157"
                        Select Case eModelTypeIndex
                            Case E_MODEL_TYPE_INDEX.DWT_B01, E_MODEL_TYPE_INDEX.DWR_S01D, E_MODEL_TYPE_INDEX.DWT_P01, E_MODEL_TYPE_INDEX.DWR_S02D
                                eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.JB_V2
                            Case Else
                                eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.WH_V2
                        End Select

                    Case "CE6267"
                        Select Case eModelTypeIndex
                            Case E_MODEL_TYPE_INDEX.DWT_B01, E_MODEL_TYPE_INDEX.DWR_S01D, E_MODEL_TYPE_INDEX.DWT_P01, E_MODEL_TYPE_INDEX.DWR_S02D
                                eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.JAB_V2
                            Case Else
                                eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.J1_2G_V2
                        End Select

                    ' These three destinations give JAB_V2 whatever the model type.
                    Case "CE62", "CE65", "CE67"
                        eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.JAB_V2
                End Select

            Case E_LOCATION.CHINA

                Select Case strDest
                    ' China has only this one destination; any other string returns NONE.
                    Case "CN2935"
                        eChPlanKindIndexBuf = E_CH_PLAN_KIND_INDEX.JB_V1
                End Select

        End Select

        getCHPlanKindIndex = eChPlanKindIndexBuf
        Exit Function

' Any runtime error during the lookup returns NONE instead of reaching the caller, so
' make_treeview_info leaves chPlanType unchanged in that case.
ErrHandler:
        getCHPlanKindIndex = E_CH_PLAN_KIND_INDEX.NONE
        Exit Function

    End Function

End Module
