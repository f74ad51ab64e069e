' Decides whether a destination's custom channel groups clash with its TV bands, and maps each
' connected receiver to a channel plan kind. subCheckCustomSettingAbleToWrite reads the shared
' tMyInfo tables and IniFileData.location. It copies the TV bands in a chosen index range and the
' writable custom groups into local arrays. It then calls one of the three Check_ functions per
' in-use band and stops at the first band in which an enabled group frequency falls.
' CheckCustomGroupNumAbleToWrite compares the writable group count against CUSTOM_GP_NUM.
' getWRKind_and_WRIndex turns each selected USB or Ethernet receiver's destination string and
' model type into a plan kind, recording both a per-receiver index and a set of kinds seen.
Partial Module Mod_Top

    '--------------------------------------------------------------------------------
    '   機能：書き込み可能なカスタムCH設定かチェックする
    '   返り：True，書込み可（全グループ書込み可能な場合
    '   引数：In   ：E_CH_PLAN_KIND_INDEX    カスタムchタイプ
    '       ：In   : E_MODEL_TYPE_INDEX ＤＷ型式
    '       : In   : Byte               特殊バンドコード（0以外：特殊CH選択時,0:通常バンド選択時）
    '   備考：固定CH（チェックするTV_Bandにある全CGの固定CHも全て）
    '--------------------------------------------------------------------------------
    Private Function subCheckCustomSettingAbleToWrite(ByVal eChpIndex As E_CH_PLAN_KIND_INDEX, _
                                                      ByVal eModelIndex As E_MODEL_TYPE_INDEX, _
                                                      ByVal bandCode As Byte) As Boolean
        ' Any runtime error, such as a band index past the end of tCS_TVBand, tTVChannel or
        ' tCheckTVBand, jumps to ErrorHandler and yields False, the same value as finding no
        ' custom frequency inside any band.
        On Error GoTo ErrorHandler
        ' bRet becomes True only when a Check_ function finds an enabled group frequency inside an
        ' in-use band, and the band loops exit at that point so it is not overwritten.
        Dim bRet As Boolean = False
        Dim i, j, maxChInOneCG, maxCGNum, CGStart, CGEnd, TVStart, TVEnd As Integer

        Dim TVBandStart, TVBandEnd As Integer

        Dim eSimukeIndex As E_SIMUKE_INDEX
        ' location is read once here and used twice: to pick the band index range for non-DWR_S01D
        ' models, and to pick which comparison rule is applied in the judgment below.
        Dim location As Integer = IniFileData.location

        ' All tables read below come from tMyInfo.tDest at this destination index, so the plan
        ' kind passed in fixes which band and group data are checked.
        eSimukeIndex = getSimukeIndexFromCHPlanKindIndex(eChpIndex)

        ' One tCheckTVBand slot per entry of tCS_TVBand, so a band index keeps the same meaning in
        ' both arrays and in tTVChannel.
        Dim TVBandNum As Byte = tMyInfo.tDest(eSimukeIndex).tUpdate.tCS_TVBand.Length
        maxChInOneCG = tMyInfo.tDest(eSimukeIndex).tUpdate.maxCustomCHNum
        ' Only the writable group count sizes tCheckCG, so groups beyond it are never read or
        ' checked; if the count is 0 the array is empty, UBound is -1 and no group loop runs.
        maxCGNum = GetAbleToWriteCustomGroupNum(eChpIndex)
        Dim tCheckTVBand(TVBandNum - 1) As T_CHECK_TV_BAND

        Dim tCheckCG(maxCGNum - 1) As T_CHECK_CG
        For i = 0 To UBound(tCheckCG)
            ' Each group slot is initialized with the destination's maximum custom channel count
            ' before the copy loop fills its usFreq values.
            tCheckCG(i).Initialize(maxChInOneCG)
        Next

        ' For DWR_S01D the band range comes from bandCode instead of location, and every writable
        ' group is checked. For example, bandCode 26 checks bands 4 to 7 and bandCode 3 checks
        ' band 4 only. Any unlisted code, including the normal-band case, checks band 0 only. The
        ' chosen range must lie within tCS_TVBand, or the error handler returns False.
        If eModelIndex = E_MODEL_TYPE_INDEX.DWR_S01D Then '木なので騙しで　丸める
            CGStart = 0
            CGEnd = UBound(tCheckCG)
            Select Case bandCode
                Case 25
                    TVBandStart = 0
                    TVBandEnd = 3
                Case 26
                    TVBandStart = 4
                    TVBandEnd = 7
                Case 27
                    TVBandStart = 8
                    TVBandEnd = 11
                Case 17
                    TVBandStart = 0
                    TVBandEnd = 3
                Case 18
                    TVBandStart = 4
                    TVBandEnd = 6
                Case 19
                    TVBandStart = 8
                    TVBandEnd = 11
                Case 20
                    TVBandStart = 0
                    TVBandEnd = 3
                Case 21
                    TVBandStart = 4
                    TVBandEnd = 7
                Case 22
                    TVBandStart = 8
                    TVBandEnd = 9
                Case 33
                    TVBandStart = 0
                    TVBandEnd = 2
                Case 35
                    TVBandStart = 5
                    TVBandEnd = 7

                Case 3
                    TVBandStart = 4
                    TVBandEnd = 4
                Case Else
                    TVBandStart = 0
                    TVBandEnd = 0
            End Select
        Else
            ' For other models, Japan with JB_V1 or JB_V2 checks only band 4 and Japan with
            ' J34B_V1 checks bands 2 to 4. Every other plan kind or location checks all bands from
            ' 0 to UBound.
            CGStart = 0
            CGEnd = UBound(tCheckCG)
            Select Case location
                Case E_LOCATION.JAPAN
                    Select Case eChpIndex
                        Case E_CH_PLAN_KIND_INDEX.JB_V1, E_CH_PLAN_KIND_INDEX.JB_V2
                            TVBandStart = 4
                            TVBandEnd = 4
                        Case E_CH_PLAN_KIND_INDEX.J34B_V1
                            TVBandStart = 2
                            TVBandEnd = 4
                        Case Else
                            TVBandStart = 0
                            TVBandEnd = UBound(tCheckTVBand)
                    End Select
                Case Else
                    TVBandStart = 0
                    TVBandEnd = UBound(tCheckTVBand)
            End Select
        End If

        ' First pass copies the use flag and both guard widths for each band in range. Bands
        ' outside the range keep their initial values and are never examined, because every later
        ' loop uses the same TVBandStart to TVBandEnd bounds.
        For TVStart = TVBandStart To TVBandEnd
            If tMyInfo.tDest(eSimukeIndex).tUpdate.tCS_TVBand(TVStart).useFlag = 0 Then
                tCheckTVBand(TVStart).tvUseFlg = False
            Else
                tCheckTVBand(TVStart).tvUseFlg = True
            End If
            'ガードバンドも入れる
            tCheckTVBand(TVStart).guard_L = tMyInfo.tDest(eSimukeIndex).tUpdate.tCS_TVBand(TVStart).guardBand_L
            tCheckTVBand(TVStart).guard_U = tMyInfo.tDest(eSimukeIndex).tUpdate.tCS_TVBand(TVStart).guardBand_H
        Next
        For TVStart = TVBandStart To TVBandEnd
            If tCheckTVBand(TVStart).tvUseFlg = True Then
                ' Band limits are the channel start and end values scaled by 40, narrowed inward
                ' by the guard widths, and then compared directly against usFreq. For example,
                ' startFreq 10, endFreq 12, guard_L 5 and guard_U 3 give usMinFreq 405 and
                ' usMaxFreq 477.
                tCheckTVBand(TVStart).usMinFreq = tMyInfo.tDest(eSimukeIndex).tTVChannel(TVStart).startFreq * 40 + tCheckTVBand(TVStart).guard_L
                tCheckTVBand(TVStart).usMaxFreq = tMyInfo.tDest(eSimukeIndex).tTVChannel(TVStart).endFreq * 40 - tCheckTVBand(TVStart).guard_U
            End If
        Next
        ' Only enabled groups get their frequencies copied. Disabled groups keep usFreq as
        ' initialized, but every Check_ function skips a group whose useFlg is False, so those
        ' values never matter.
        For i = CGStart To CGEnd
            If tMyInfo.tDest(eSimukeIndex).tUpdate.tCS_GPCH(i).gpEnabled = E_TF_FLAG._FALSE Then
                tCheckCG(i).useFlg = False
            Else
                tCheckCG(i).useFlg = True
            End If

            If tCheckCG(i).useFlg = True Then
                For j = 0 To UBound(tCheckCG(i).usFreq)
                    tCheckCG(i).usFreq(j) = tMyInfo.tDest(eSimukeIndex).tUpdate.tCS_GPCH(i).usFreq(j)
                Next
            End If

        Next
        '判定
        Select Case location
            Case E_LOCATION.JAPAN
                ' In Japan, the edge that is relaxed depends on the destination. WL, WM, WH and
                ' J1_2G make the lower edge exclusive when guard_L is 0, and JAB makes the upper
                ' edge exclusive when guard_U is 0. Any other destination matches no case and
                ' leaves bRet False.
                Select Case eSimukeIndex
                    Case E_SIMUKE_INDEX.WL, E_SIMUKE_INDEX.WM, E_SIMUKE_INDEX.WH, E_SIMUKE_INDEX.J1_2G
                        For TVStart = TVBandStart To TVBandEnd
                            If tCheckTVBand(TVStart).tvUseFlg = True Then
                                ' With guard_L 0, usMinFreq is exactly the scaled start value, and
                                ' a custom frequency sitting on that edge is not counted. For
                                ' example, with a minimum of 400, usFreq 400 is no hit but 401 is.
                                If tCheckTVBand(TVStart).guard_L = 0 Then '左側全部使う
                                    bRet = Check_Greater_LessOrEqual(TVStart, CGStart, CGEnd, tCheckTVBand, tCheckCG)
                                Else
                                    bRet = Check_GreaterOrEqual_LessOrEqual(TVStart, CGStart, CGEnd, tCheckTVBand, tCheckCG)
                                End If
                                ' The first band with a hit ends the loop, so the True result is
                                ' not replaced by a later band's False.
                                If bRet Then
                                    Exit For
                                End If
                            End If
                        Next
                    Case E_SIMUKE_INDEX.JAB
                        For TVStart = TVBandStart To TVBandEnd
                            If tCheckTVBand(TVStart).tvUseFlg = True Then
                                ' With guard_U 0, usMaxFreq is exactly the scaled end value, and a
                                ' frequency on that edge is not counted. For example, with a
                                ' maximum of 480, usFreq 480 is no hit but 479 is.
                                If tCheckTVBand(TVStart).guard_U = 0 Then '右側使う
                                    bRet = Check_GreaterOrEqual_Less(TVStart, CGStart, CGEnd, tCheckTVBand, tCheckCG)
                                Else
                                    bRet = Check_GreaterOrEqual_LessOrEqual(TVStart, CGStart, CGEnd, tCheckTVBand, tCheckCG)
                                End If
                                If bRet Then
                                    Exit For
                                End If
                            End If
                        Next
                End Select
            Case E_LOCATION.USA 'US
                ' In the USA, both edges are always inclusive, whatever the guard widths are.
                For TVStart = TVBandStart To TVBandEnd
                    If tCheckTVBand(TVStart).tvUseFlg = True Then
                        bRet = Check_GreaterOrEqual_LessOrEqual(TVStart, CGStart, CGEnd, tCheckTVBand, tCheckCG)
                        If bRet Then
                            Exit For
                        End If
                    End If
                Next
            Case E_LOCATION.EUROPE, E_LOCATION.CHINA
                ' Europe and China use the same lower-edge rule as the Japanese WL group. Any
                ' location not listed leaves bRet False.
                For TVStart = TVBandStart To TVBandEnd
                    If tCheckTVBand(TVStart).tvUseFlg = True Then
                        If tCheckTVBand(TVStart).guard_L = 0 Then '左側全部使う
                            bRet = Check_Greater_LessOrEqual(TVStart, CGStart, CGEnd, tCheckTVBand, tCheckCG)
                        Else
                            bRet = Check_GreaterOrEqual_LessOrEqual(TVStart, CGStart, CGEnd, tCheckTVBand, tCheckCG)
                        End If
                        If bRet Then
                            Exit For
                        End If
                    End If
                Next
        End Select

        ' True means at least one enabled group frequency lies inside an in-use band in range.
        ' False means none does, no band in range is in use, or an error occurred.
        Return bRet
' The label is reached only through the On Error jump, because the Return above ends normal flow.
ErrorHandler:
        Return False
    End Function

    '-----------------------------------------------------
    '[概要] 判定法　tvBand <=  CGのとき　（NG）Trueを返す
    '[引] tvBandIndex:tvBand Index     CG :CG　Index
    Public Function Check_GreaterOrEqual_LessOrEqual(ByVal tvBandIndex As Integer, ByVal csCGStartIndex As Integer, ByVal csCgEndIndex As Integer, ByVal tCheckTVBand() As T_CHECK_TV_BAND, ByVal tCheckCG() As T_CHECK_CG) As Boolean
        ' Scans groups csCGStartIndex to csCgEndIndex, skipping disabled ones, and returns True at
        ' the first usFreq lying in the band's closed range from usMinFreq to usMaxFreq.
        Dim bRet As Boolean = False
        Dim iCG As Integer
        Dim iPos As Integer
        For iCG = csCGStartIndex To csCgEndIndex
            If tCheckCG(iCG).useFlg = True Then
                ' The inner Exit For leaves only the position loop, so the bRet test after it is
                ' what stops the group loop at the first hit.
                For iPos = 0 To UBound(tCheckCG(iCG).usFreq)
                    ' Both bounds are inclusive. For example, with min 405 and max 477, usFreq 405
                    ' and 477 are hits, while 404 and 478 are not.
                    If tCheckTVBand(tvBandIndex).usMinFreq <= tCheckCG(iCG).usFreq(iPos) And tCheckCG(iCG).usFreq(iPos) <= tCheckTVBand(tvBandIndex).usMaxFreq Then
                        bRet = True
                        Exit For
                    End If
                Next
                If bRet = True Then
                    Exit For
                End If
            End If
        Next
        Return (bRet)
    End Function
    '-----------------------------------------------------
    '[概要] 判定法　tvBand <  CGのとき　（NG）Trueを返す
    '[引] tvBandIndex:tvBand Index     CG :CG　Index
    Public Function Check_GreaterOrEqual_Less(ByVal tvBandIndex As Integer, ByVal csCGStartIndex As Integer, ByVal csCgEndIndex As Integer, ByVal tCheckTVBand() As T_CHECK_TV_BAND, ByVal tCheckCG() As T_CHECK_CG) As Boolean
        ' Same scan as Check_GreaterOrEqual_LessOrEqual, but the upper bound is exclusive. The
        ' Japanese JAB path calls it when guard_U is 0.
        Dim bRet As Boolean = False
        Dim iCG As Integer
        Dim iPos As Integer
        For iCG = csCGStartIndex To csCgEndIndex
            If tCheckCG(iCG).useFlg = True Then
                For iPos = 0 To UBound(tCheckCG(iCG).usFreq)
                    ' For example, with min 400 and max 480, usFreq 400 and 479 are hits, while
                    ' 480 is not.
                    If tCheckTVBand(tvBandIndex).usMinFreq <= tCheckCG(iCG).usFreq(iPos) And tCheckCG(iCG).usFreq(iPos) < tCheckTVBand(tvBandIndex).usMaxFreq Then
                        bRet = True
                        Exit For
                    End If
                Next
                If bRet = True Then
                    Exit For
                End If
            End If
        Next
        Return (bRet)

    End Function
    '-----------------------------------------------------
    '[概要] 判定法　tvBand <  CGのとき　（NG）Trueを返す
    '[引] tvBandIndex:tvBand Index     CG :CG　Index
    Public Function Check_Greater_LessOrEqual(ByVal tvBandIndex As Integer, ByVal csCGStartIndex As Integer, ByVal csCgEndIndex As Integer, ByVal tCheckTVBand() As T_CHECK_TV_BAND, ByVal tCheckCG() As T_CHECK_CG) As Boolean
        ' Same scan again, but the lower bound is exclusive. It is called when guard_L is 0 for
        ' Japan's WL, WM, WH and J1_2G destinations and for Europe and China.
        Dim bRet As Boolean = False
        Dim iCG As Integer
        Dim iPos As Integer
        For iCG = csCGStartIndex To csCgEndIndex
            If tCheckCG(iCG).useFlg = True Then
                For iPos = 0 To UBound(tCheckCG(iCG).usFreq)
                    ' For example, with min 400 and max 480, usFreq 400 is no hit, while 401 and
                    ' 480 are hits.
                    If tCheckTVBand(tvBandIndex).usMinFreq < tCheckCG(iCG).usFreq(iPos) And tCheckCG(iCG).usFreq(iPos) <= tCheckTVBand(tvBandIndex).usMaxFreq Then
                        bRet = True
                        Exit For
                    End If
                Next
                If bRet = True Then
                    Exit For
                End If
            End If
        Next
        Return bRet
    End Function

    '--------------------------------------------------------------------------------
    '   機能：書き込み可能な設定かチェックする（ｶｽﾀﾑCH有効グループ外はさわらないので関係ない）
    '   返り：True，書込み可（全グループ書込み可能な場合
    '   引数：In   ：E_CH_PLAN_KIND_INDEX    カスタムchタイプ
    '       ：Out   : Integer   書込み可能なｶｽﾀﾑCHの数
    '   備考：
    '--------------------------------------------------------------------------------
    Public Function CheckCustomGroupNumAbleToWrite(ByVal eChpIndex As E_CH_PLAN_KIND_INDEX, ByRef pEnabledGpNum As Integer) As Boolean
        ' On an error the result is False and pEnabledGpNum is left as the caller passed it.
        On Error GoTo ErrorHandler

        Dim bRet As Boolean
        Dim abledNum As Integer

        ' The result is True only when every custom group slot, CUSTOM_GP_NUM of them, is
        ' writable. For example, 4 writable groups against a larger CUSTOM_GP_NUM gives False with
        ' pEnabledGpNum set to 4.
        abledNum = GetAbleToWriteCustomGroupNum(eChpIndex)
        If abledNum = CUSTOM_GP_NUM Then
            bRet = True
        Else
            bRet = False
        End If


        ' The count is returned on both the True and the False path, so callers can report how
        ' many groups are writable even when not all of them are.
        pEnabledGpNum = abledNum
        Return bRet
ErrorHandler:
        Return False

    End Function

    '--------------------------------------------------------------------------------
    '   機能：WRのindex・種類をUSB・ETHERから変換する
    '   返り：True，OK
    '   引数：In   ：E_COMTYPE    接続種類
    '       ：In   : Integer()    WRindex（comUSB or comEtherから）配列
    '       ：In   ：ByVal totalNum As Integer  選択WR数
    '       ：OUT   : Boolean()    pWRKind   WR種類
    '       ：OUT   : UInt16  pWRIndex    WRindex
    '       :In     : T_COM_USB()
    '       :In     : T_COM_ETHER()
    '   備考：
    '--------------------------------------------------------------------------------
    Private Function getWRKind_and_WRIndex(ByVal eType As E_COMTYPE, ByVal useIndex() As Integer, ByRef pWRKind() As Boolean, ByRef pWRIndex() As E_CH_PLAN_KIND_INDEX, ByVal totalNum As Integer, ByVal tComUSB() As T_COM_USB, ByVal tComEther() As T_COM_ETHER) As Boolean
        ' Errors such as a useIndex value outside tComUSB or tComEther, or pWRIndex shorter than
        ' totalNum, jump to parameterError and return False. Entries written before the error stay
        ' set.
        On Error GoTo parameterError

        Dim i As Integer
        Dim strDest As String = ""
        Dim modelTypeIndex As E_MODEL_TYPE_INDEX

        ' useIndex(i) picks the receiver, and pWRIndex(i) records its plan kind at the same
        ' position. pWRKind is indexed by plan kind and is only ever set True, never cleared. It
        ' therefore collects every kind seen across all selected receivers, and duplicate kinds
        ' just set the same flag again.
        For i = 0 To totalNum - 1
            'strDestを取得
            Select Case eType

                ' For an eType other than USB or ETHERNET, strDest and modelTypeIndex keep their
                ' values from the previous iteration.
                Case E_COMTYPE.USB
                    strDest = tComUSB(useIndex(i)).strDest
                    modelTypeIndex = tComUSB(useIndex(i)).modelTypeIndex
                Case E_COMTYPE.ETHERNET
                    strDest = tComEther(useIndex(i)).strDest
                    modelTypeIndex = tComEther(useIndex(i)).modelTypeIndex
            End Select

            '取得したstrDestからWRkind・indexを求める
            Select Case IniFileData.location
                ' In Japan, destination strings map one to one onto plan kinds, except JB, which
                ' also depends on model type. A string that matches no case leaves pWRIndex(i) and
                ' pWRKind untouched.
                Case E_LOCATION.JAPAN
                    Select Case strDest
                        Case "WL"
                            pWRKind(E_CH_PLAN_KIND_INDEX.WL_V2) = True
                            pWRIndex(i) = E_CH_PLAN_KIND_INDEX.WL_V2
                        Case "WM"
                            pWRKind(E_CH_PLAN_KIND_INDEX.WM_V2) = True
                            pWRIndex(i) = E_CH_PLAN_KIND_INDEX.WM_V2
                        Case "WH"
                            pWRKind(E_CH_PLAN_KIND_INDEX.WH_V2) = True
                            pWRIndex(i) = E_CH_PLAN_KIND_INDEX.WH_V2
                        Case "JAB"
                            pWRKind(E_CH_PLAN_KIND_INDEX.JAB_V2) = True
                            pWRIndex(i) = E_CH_PLAN_KIND_INDEX.JAB_V2
                        Case "J34B"
                            pWRKind(E_CH_PLAN_KIND_INDEX.J34B_V1) = True
                            pWRIndex(i) = E_CH_PLAN_KIND_INDEX.J34B_V1
                        Case "JB"
                            ' DWT_B01, DWR_S01D, DWT_P01 and DWR_S02D get JB_V1. Every other
                            ' model, including DWM_01 and DWT_P01_E, gets JB_V2.
                            Select Case modelTypeIndex
                                Case E_MODEL_TYPE_INDEX.DWT_B01,
                                     E_MODEL_TYPE_INDEX.DWR_S01D,
                                     E_MODEL_TYPE_INDEX.DWT_P01,
                                     E_MODEL_TYPE_INDEX.DWR_S02D
                                    pWRKind(E_CH_PLAN_KIND_INDEX.JB_V1) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.JB_V1
                                Case E_MODEL_TYPE_INDEX.DWM_01,
                                     E_MODEL_TYPE_INDEX.DWT_P01_E
                                    pWRKind(E_CH_PLAN_KIND_INDEX.JB_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.JB_V2
                                Case Else
                                    pWRKind(E_CH_PLAN_KIND_INDEX.JB_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.JB_V2
                            End Select
                        Case "1.2G"
                            pWRKind(E_CH_PLAN_KIND_INDEX.J1_2G_V2) = True
                            pWRIndex(i) = E_CH_PLAN_KIND_INDEX.J1_2G_V2

                        Case "WL/WM/WH"
                            pWRKind(E_CH_PLAN_KIND_INDEX.WL_WM_WH_V3) = True
                            pWRIndex(i) = E_CH_PLAN_KIND_INDEX.WL_WM_WH_V3

                        Case "WH/B/1.2G"

                            pWRKind(E_CH_PLAN_KIND_INDEX.WH_JB_J1_2G_V3) = True
                            pWRIndex(i) = E_CH_PLAN_KIND_INDEX.WH_JB_J1_2G_V3
                    End Select


                ' For the wide US codes, the four listed models get one kind and every other model
                ' gets another: U1424 gives JB_V1 or JAB_V2, U3040 gives J34B_V1 or WL_V2, and
                ' U4250 gives JB_V2 or WM_V2.
                Case E_LOCATION.USA 'US
                    Select Case strDest
                        Case "U1424"
                            Select Case modelTypeIndex
                                Case E_MODEL_TYPE_INDEX.DWT_B01,
                                     E_MODEL_TYPE_INDEX.DWR_S01D,
                                     E_MODEL_TYPE_INDEX.DWT_P01,
                                     E_MODEL_TYPE_INDEX.DWR_S02D
                                    pWRKind(E_CH_PLAN_KIND_INDEX.JB_V1) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.JB_V1
                                Case E_MODEL_TYPE_INDEX.DWM_01,
                                     E_MODEL_TYPE_INDEX.DWT_P01_E
                                    pWRKind(E_CH_PLAN_KIND_INDEX.JAB_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.JAB_V2
                                Case Else
                                    pWRKind(E_CH_PLAN_KIND_INDEX.JAB_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.JAB_V2
                            End Select
                        Case "U3040"
                            Select Case modelTypeIndex
                                Case E_MODEL_TYPE_INDEX.DWT_B01,
                                     E_MODEL_TYPE_INDEX.DWR_S01D,
                                     E_MODEL_TYPE_INDEX.DWT_P01,
                                     E_MODEL_TYPE_INDEX.DWR_S02D
                                    pWRKind(E_CH_PLAN_KIND_INDEX.J34B_V1) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.J34B_V1
                                Case E_MODEL_TYPE_INDEX.DWM_01,
                                     E_MODEL_TYPE_INDEX.DWT_P01_E
                                    pWRKind(E_CH_PLAN_KIND_INDEX.WL_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.WL_V2
                                Case Else
                                    pWRKind(E_CH_PLAN_KIND_INDEX.WL_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.WL_V2
                            End Select
                        Case "U4250"
                            Select Case modelTypeIndex
                                Case E_MODEL_TYPE_INDEX.DWT_B01,
                                     E_MODEL_TYPE_INDEX.DWR_S01D,
                                     E_MODEL_TYPE_INDEX.DWT_P01,
                                     E_MODEL_TYPE_INDEX.DWR_S02D
                                    pWRKind(E_CH_PLAN_KIND_INDEX.JB_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.JB_V2
                                Case E_MODEL_TYPE_INDEX.DWM_01,
                                     E_MODEL_TYPE_INDEX.DWT_P01_E
                                    pWRKind(E_CH_PLAN_KIND_INDEX.WM_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.WM_V2
                                Case Else
                                    pWRKind(E_CH_PLAN_KIND_INDEX.WM_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.WM_V2
                            End Select
                        ' The narrower US codes map without a model check, to the same kinds the
                        ' four listed models get from U1424, U3040 and U4250 respectively.
                        Case "U1416", "U1820", "U2224"
                            pWRKind(E_CH_PLAN_KIND_INDEX.JB_V1) = True
                            pWRIndex(i) = E_CH_PLAN_KIND_INDEX.JB_V1
                        Case "U3032", "U3436", "U3840"
                            pWRKind(E_CH_PLAN_KIND_INDEX.J34B_V1) = True
                            pWRIndex(i) = E_CH_PLAN_KIND_INDEX.J34B_V1
                        Case "U4244", "U4648", "U5051"
                            pWRKind(E_CH_PLAN_KIND_INDEX.JB_V2) = True
                            pWRIndex(i) = E_CH_PLAN_KIND_INDEX.JB_V2
                    End Select
                Case E_LOCATION.EUROPE

                    Select Case strDest
                        Case "CE3338" 'F変更1410
                            ' European codes follow the same two-way model split. CE3338 gives
                            ' JB_V1 or WL_V2, CE4248 gives J34B_V1 or WM_V2, CE5157 gives JB_V2 or
                            ' WH_V2, and CE6267 gives JAB_V2 or J1_2G_V2.
                            Select Case modelTypeIndex
                                Case E_MODEL_TYPE_INDEX.DWT_B01,
                                     E_MODEL_TYPE_INDEX.DWR_S01D,
                                     E_MODEL_TYPE_INDEX.DWT_P01,
                                     E_MODEL_TYPE_INDEX.DWR_S02D
                                    pWRKind(E_CH_PLAN_KIND_INDEX.JB_V1) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.JB_V1
                                Case E_MODEL_TYPE_INDEX.DWM_01,
                                     E_MODEL_TYPE_INDEX.DWT_P01_E
                                    pWRKind(E_CH_PLAN_KIND_INDEX.WL_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.WL_V2
                                Case Else
                                    pWRKind(E_CH_PLAN_KIND_INDEX.WL_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.WL_V2
                            End Select
                        Case "CE4248" 'F変更1310
                            Select Case modelTypeIndex
                                Case E_MODEL_TYPE_INDEX.DWT_B01,
                                     E_MODEL_TYPE_INDEX.DWR_S01D,
                                     E_MODEL_TYPE_INDEX.DWT_P01,
                                     E_MODEL_TYPE_INDEX.DWR_S02D
                                    pWRKind(E_CH_PLAN_KIND_INDEX.J34B_V1) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.J34B_V1
                                Case E_MODEL_TYPE_INDEX.DWM_01,
                                     E_MODEL_TYPE_INDEX.DWT_P01_E
                                    pWRKind(E_CH_PLAN_KIND_INDEX.WM_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.WM_V2
                                Case Else
                                    pWRKind(E_CH_PLAN_KIND_INDEX.WM_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.WM_V2
                            End Select
                        Case "CE5157" 'F変更1510
                            Select Case modelTypeIndex
                                Case E_MODEL_TYPE_INDEX.DWT_B01,
                                     E_MODEL_TYPE_INDEX.DWR_S01D,
                                     E_MODEL_TYPE_INDEX.DWT_P01,
                                     E_MODEL_TYPE_INDEX.DWR_S02D
                                    pWRKind(E_CH_PLAN_KIND_INDEX.JB_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.JB_V2
                                Case E_MODEL_TYPE_INDEX.DWM_01,
                                     E_MODEL_TYPE_INDEX.DWT_P01_E
                                    pWRKind(E_CH_PLAN_KIND_INDEX.WH_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.WH_V2
                                Case Else
                                    pWRKind(E_CH_PLAN_KIND_INDEX.WH_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.WH_V2
                            End Select
                        Case "CE6267" 'F変更1610 or 1710 or 1810
                            Select Case modelTypeIndex
                                Case E_MODEL_TYPE_INDEX.DWT_B01,
                                     E_MODEL_TYPE_INDEX.DWR_S01D,
                                     E_MODEL_TYPE_INDEX.DWT_P01,
                                     E_MODEL_TYPE_INDEX.DWR_S02D
                                    pWRKind(E_CH_PLAN_KIND_INDEX.JAB_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.JAB_V2
                                Case E_MODEL_TYPE_INDEX.DWM_01,
                                     E_MODEL_TYPE_INDEX.DWT_P01_E
                                    pWRKind(E_CH_PLAN_KIND_INDEX.J1_2G_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.J1_2G_V2
                                Case Else
                                    pWRKind(E_CH_PLAN_KIND_INDEX.J1_2G_V2) = True
                                    pWRIndex(i) = E_CH_PLAN_KIND_INDEX.J1_2G_V2
                            End Select
                        ' These three codes map to JAB_V2 for every model, the kind the four
                        ' listed models get from CE6267.
                        Case "CE62",
                             "CE65",
                             "CE67"
                            pWRKind(E_CH_PLAN_KIND_INDEX.JAB_V2) = True
                            pWRIndex(i) = E_CH_PLAN_KIND_INDEX.JAB_V2

                    End Select
                Case E_LOCATION.CHINA
                    ' In China only CN2935 is recognized, and it maps to JB_V1 for every model.
                    Select Case strDest
                        Case "CN2935"
                            pWRKind(E_CH_PLAN_KIND_INDEX.JB_V1) = True
                            pWRIndex(i) = E_CH_PLAN_KIND_INDEX.JB_V1

                    End Select
            End Select



        Next

        ' True is returned once all totalNum entries are processed, even if some destination
        ' strings matched no case. Those entries keep whatever the caller had in pWRIndex.
        Return (True)

parameterError:
        Return (False)

    End Function
End Module
