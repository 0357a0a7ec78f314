' Converts between the single mode value shown to the user and the separate mode-related entries
' in INVInfo.ParamInfo, with one group of methods per inverter type (WJ200, SJ700D, SJP1 and
' NES1). It also defines the ParamInfoTbl parameter record with small lookup and formatting
' helpers. Each group finds its entries through GetParamInfoIndex on the READ, WRITE and HIDDEN
' names held in INVInfo.ModeSelect, so those names must resolve before any method here runs. The
' Compute methods fold values read from the inverter into the READ entry, and the Inverse methods
' spread a chosen mode back onto WRITE and HIDDEN and pass linked changes to ChangeValueRelationID
' or its _EX form. The Write methods build the array of entries to send, and the Complete methods
' realign UserValue, and ReadValue when online, after a send. State is shared mainly through
' INVInfo.ParamInfo, so the SJ700D Write and change check depend on the WRITE value left by
' earlier Compute or Inverse calls.
Imports Draviria.Inverter.INVPRM
Imports Draviria.MotorProgramming.Common.CommonDefinitions
Imports System.Security
Imports Draviria.Inverter.DtmUtil
Imports Draviria.Inverter.DtmPcl
Imports System.Runtime.InteropServices

Partial Public Class INVInfoClass

    ''' <summary>
    ''' TUE,TUHモード対応 [lbl_selmode_value]の値をValueHelpに変換する
    ''' </summary>
    ''' <param name="val1"></param>
    ''' <param name="val2"></param>
    ''' <remarks></remarks>
    ''' <history>
    '''                                 2011/07/25
    ''' </history>
    Private Function ComputeModeDependOnWJ200(ByVal val1 As Double, ByVal val2 As Double) As Double
        ' Each call resolves the READ, WRITE and HIDDEN names of INVInfo.ModeSelect to ParamInfo
        ' indexes; this method only uses READ and WRITE.
        Dim nRw As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.READ)))
        Dim nwW As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.WRITE)))
        Dim nth As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.HIDDEN)))
        ' WRITE is cleared to 0 on every call, whatever val1 is, which matches the 0 that
        ' CompleteModeDependOnWJ200 stores after a send.
        INVInfo.ParamInfo(nwW).UserValue = 0
        Dim dVal As Double
        ' val1 = 0 keeps the mode already in READ; val1 = 1 takes val2 as the mode (1 + val2 - 1),
        ' so val1 1 and val2 3 give 3; any other val1, e.g. 6, is itself the mode.
        If val1 = 0 Then
            dVal = INVInfo.ParamInfo(CInt(nRw)).UserValue
        ElseIf val1 = 1 Then
            dVal = val1 + val2 - 1
        Else
            dVal = val1
        End If
        '<MODE>にValueHelpに変換した値を設定
        INVInfo.ParamInfo(CInt(nRw)).UserValue = dVal
        Return dVal

    End Function

    ''' <summary>
    ''' TUE,TUHモード対応 ValueHelpの値を[lbl_selmode_value]へ逆変換
    ''' </summary>
    ''' <param name="val"></param>
    ''' <returns>True(成功)　False(失敗)</returns>
    ''' <remarks></remarks>
    ''' <history>
    '''                                 2011/07/25
    ''' </history>
    Private Function InverseModeDependOnWJ200(ByVal val As Double) As Boolean
        Dim nRw As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.READ)))
        Dim nwW As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.WRITE)))
        Dim nth As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.HIDDEN)))

        ' READ receives the chosen mode and is read back, so dModeVal is whatever the entry holds
        ' after the assignment.
        INVInfo.ParamInfo(nRw).UserValue = val
        Dim dModeVal As Double = INVInfo.ParamInfo(nRw).UserValue

        ' WRITE is reset in both branches and only HIDDEN differs: 0 for mode 0 and 1 for any
        ' other mode, e.g. 3 or 6.
        If dModeVal = 0 Then
            INVInfo.ParamInfo(nwW).UserValue = 0 : INVInfo.ParamInfo(nth).UserValue = 0
        Else
            INVInfo.ParamInfo(nwW).UserValue = 0 : INVInfo.ParamInfo(nth).UserValue = 1
        End If

        ' No input is rejected, so the result is always True.
        Return True
    End Function

    ''' <summary>
    ''' [b171] EzSQ以外
    ''' </summary>
    ''' <param name="val1"></param>
    ''' <param name="val2"></param>
    ''' <param name="val0"></param>
    ''' <remarks></remarks>
    ''' <history>
    '''                                 2011/07/25
    ''' </history>
    Private Function WriteModeDependOnWJ200(ByVal val1 As Double, ByVal val2 As Double, ByVal val0 As Double) As ParamInfoTbl()
        Dim nwW As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.WRITE)))
        Dim nth As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.HIDDEN)))
        ' b180 is looked up by its identifier rather than through ModeSelect; its copy is set to 1
        ' and is sent with WRITE whenever anything is sent.
        Dim th As String = CStr(GetParamInfoIndex("b180"))
        ' ParamInfoTbl is a Structure, so mdw, mdth and enablemd are copies: the values set below
        ' travel in the returned array and do not change the entries in INVInfo.ParamInfo.
        Dim mdw As ParamInfoTbl = INVInfo.ParamInfo(CInt(nwW))
        Dim mdth As ParamInfoTbl = INVInfo.ParamInfo(CInt(nth))
        Dim enablemd As ParamInfoTbl = INVInfo.ParamInfo(CInt(th))
        mdw.UserValue = val1
        mdth.UserValue = val2
        enablemd.UserValue = 1
        Dim val As Double
        Dim tmp As ParamInfoTbl()
        ' val is the mode the inverter would end up with, derived as in ComputeModeDependOnWJ200,
        ' except that val1 = 0 falls back to val0 instead of READ.
        If val1 = 0 Then
            'ValueHelpの場合は0に戻る
            val = val0
            tmp = New ParamInfoTbl() {}

        ElseIf val1 = 1 Then '1. EzSQ にしたときは、ValueHelp [EzSQ]の設定をしないと、
                             '［未設定］に戻る
            val = val1 + val2 - 1
            ' For val1 = 1 the HIDDEN copy is sent too, because val2 forms the resulting mode;
            ' e.g. val0 0, val1 1 and val2 2 give val 2 and send WRITE 1, HIDDEN 2 and b180 1.
            tmp = New ParamInfoTbl() {mdw, mdth, enablemd}
        Else '6. PID にしたときは、ValueHelp [PID]の設定は不要なので、変化はない。
            val = val1
            ' Any other selection sends WRITE and b180 but not HIDDEN.
            tmp = New ParamInfoTbl() {mdw, enablemd}
        End If

        '[d001]等への書き込みを無くす為にvalの値とval0の値を比較する
        If val = val0 Then
            'b180へON書き込みをしない
            tmp = New ParamInfoTbl() {}
        End If

        ' tmp has been replaced by an empty array whenever val equals val0, so nothing is sent
        ' when the mode would not change; val1 = 0 therefore always yields an empty array, as does
        ' val0 6 with val1 6.
        Return tmp
    End Function

    ''' <summary>
    ''' センドライト時に[b171]も書き込みをする(EzSQのみ)
    ''' </summary>
    ''' <param name="val1"></param>
    ''' <param name="val2"></param>
    ''' <param name="val0"></param>
    ''' <param name="isonline"></param>
    ''' <remarks></remarks>
    ''' <history>
    '''                                 2011/07/25
    ''' </history>
    Private Sub CompleteModeDependOnWJ200(ByVal val1 As Double, ByVal val2 As Double, ByVal val0 As Double, ByVal isonline As Boolean)
        Dim nRw As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.READ)))
        Dim nwW As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.WRITE)))
        Dim nth As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.HIDDEN)))

        ' After a send, READ takes the sent mode val0, WRITE returns to 0 and HIDDEN keeps val2;
        ' val1 is not used.
        INVInfo.ParamInfo(CInt(nRw)).UserValue = val0
        INVInfo.ParamInfo(CInt(nwW)).UserValue = 0
        INVInfo.ParamInfo(CInt(nth)).UserValue = val2
        ' Only when online is ReadValue aligned as well, so ReadValue matches UserValue for these
        ' three entries.
        If isonline Then
            INVInfo.ParamInfo(CInt(nRw)).ReadValue = val0
            INVInfo.ParamInfo(CInt(nwW)).ReadValue = 0
            INVInfo.ParamInfo(CInt(nth)).ReadValue = val2
        End If

    End Sub
#Region "釣地用<MODE>制御関数 SJ700D/SJ700DL"

    ''' <summary>
    ''' SJ700D
    ''' [lbl_selmode_value]の値変更チェック
    ''' </summary>
    ''' <param name="val1"></param>
    ''' <param name="val2"></param>
    ''' <param name="val0"></param>
    ''' <returns>変更時　-1, 未変更時　0</returns>
    ''' <remarks></remarks>
    ''' <history>
    '''                                 2011/03/05
    ''' </history>
    Private Function IsModeChangeDependOnSJ700D(ByVal val1 As Double, ByVal val2 As Double, ByVal val0 As Double) As Double
        Dim nwW As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.WRITE)))
        ' The val1 argument is discarded and replaced by the current WRITE UserValue, so the check
        ' depends on what Compute or Inverse left there.
        val1 = INVInfo.ParamInfo(CInt(nwW)).UserValue
        Dim ret As Double
        ' The mode is derived as in ComputeModeDependOnSJ700D: WRITE 6 with val2 1 gives 3, any
        ' other WRITE with val2 1 gives 1, and val2 other than 1 gives 0.
        If val1 = 6 And val2 = 1 Then
            ret = 3
        ElseIf val2 = 1 Then
            ret = 1
        Else
            ret = 0
        End If
        ' Converting a Boolean to Integer gives -1 for True and 0 for False, so a derived 3
        ' against val0 1 returns -1, and a derived 1 against val0 1 returns 0.
        Return CType((ret <> val0), Integer)
    End Function
    ''' <summary>
    ''' SJ700D
    ''' [b171]->[A085]へコンバート関数
    ''' </summary>
    ''' <param name="val1">b171の値</param>
    ''' <param name="val2">b180の値</param>
    ''' <returns>変換した値</returns>
    ''' <remarks></remarks>
    ''' <history>
    '''                                 2011/03/05
    ''' </history>
    Private Function ComputeModeDependOnSJ700D(ByVal val1 As Double, ByVal val2 As Double) As Double


        Dim nRw As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.READ)))
        Dim nwW As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.WRITE)))
        Dim nth As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.HIDDEN)))

        ' val1 is overwritten by the WRITE entry's UserValue, so the caller's value has no effect.
        val1 = INVInfo.ParamInfo(CInt(nwW)).UserValue
        ' val2 is stored in HIDDEN before the mode is derived, so HIDDEN holds the last computed
        ' input.
        INVInfo.ParamInfo(CInt(nth)).UserValue = val2
        Dim dVal As Double
        ' Example: WRITE 6 and val2 1 give 3; WRITE 4 and val2 1 give 1; val2 0 gives 0 whatever
        ' WRITE holds.
        If val1 = 6 And val2 = 1 Then
            dVal = 3
        ElseIf val2 = 1 Then
            dVal = 1
        Else
            dVal = 0
        End If
        ' The result also becomes READ's UserValue, which InverseModeDependOnSJ700D later splits
        ' up again.
        INVInfo.ParamInfo(CInt(nRw)).UserValue = dVal

        Return dVal
    End Function
    ''' <summary>
    ''' SJ700D
    ''' [A085]->[<MODE> [b171][b180]へコンバート関数
    ''' </summary>
    ''' <param name="val">寸法選択+適用モータ()</param>
    ''' <remarks></remarks>
    ''' <history>
    '''                                 2011/03/05
    ''' </history>
    Private Function InverseModeDependOnSJ700D(ByVal val As Double) As Boolean
        Dim nRw As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.READ)))
        Dim nwW As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.WRITE)))
        Dim nth As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.HIDDEN)))

        ' READ takes val, and the branches test the value read back from that entry.
        INVInfo.ParamInfo(CInt(nRw)).UserValue = val
        Dim dModeVal As Double = INVInfo.ParamInfo(CInt(nRw)).UserValue
        Dim strRelation() As String
        ' The branches mirror ComputeModeDependOnSJ700D: 0 sets HIDDEN 0, 1 sets HIDDEN 1, and 3
        ' sets HIDDEN 1 and WRITE 6; any other value changes only READ.
        If dModeVal = 0 Then
            INVInfo.ParamInfo(CInt(nth)).UserValue = 0
            strRelation = Me.INVInfo.ParamInfo(CInt(nth)).RelationID
            If Not IsNothing(strRelation) Then
                ' After an entry changes, its RelationID list, when present, is passed to
                ' ChangeValueRelationID so that dependent parameters follow the new value.
                ChangeValueRelationID(strRelation, True)    'ChangeValueRelationID()を呼ぶ。
            End If
        ElseIf dModeVal = 1 Then
            ' For mode 1 WRITE is left as it is; if it still holds 6, a later Compute derives 3,
            ' not 1.
            INVInfo.ParamInfo(CInt(nth)).UserValue = 1
            strRelation = Me.INVInfo.ParamInfo(CInt(nth)).RelationID
            If Not IsNothing(strRelation) Then
                ChangeValueRelationID(strRelation, True)    'ChangeValueRelationID()を呼ぶ。
            End If
        ElseIf dModeVal = 3 Then
            INVInfo.ParamInfo(CInt(nth)).UserValue = 1
            strRelation = Me.INVInfo.ParamInfo(CInt(nth)).RelationID
            If Not IsNothing(strRelation) Then
                ChangeValueRelationID(strRelation, True)    'ChangeValueRelationID()を呼ぶ。
            End If
            ' WRITE is set after HIDDEN, and its relations are propagated separately, so HIDDEN's
            ' linked updates run first.
            INVInfo.ParamInfo(CInt(nwW)).UserValue = 6
            strRelation = Me.INVInfo.ParamInfo(CInt(nwW)).RelationID
            If Not IsNothing(strRelation) Then
                ChangeValueRelationID(strRelation, True)    'ChangeValueRelationID()を呼ぶ。
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' (拡張インターフェース仕様)
    ''' SJ700D
    ''' [A085]->[<MODE> [b171][b180]へコンバート関数
    ''' </summary>
    ''' <param name="val">寸法選択+適用モータ()</param>
    ''' <remarks></remarks>
    ''' <history>
    '''                                 2011/03/05
    ''' </history>
    Private Function InverseModeDependOnSJ700D_EX(ByVal dtmParam As DtmParameter, ByVal val As Double) As Boolean
        Dim nRw As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.READ)))
        Dim nwW As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.WRITE)))
        Dim nth As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.HIDDEN)))

        INVInfo.ParamInfo(CInt(nRw)).UserValue = val
        Dim dModeVal As Double = INVInfo.ParamInfo(CInt(nRw)).UserValue
        Dim strRelation() As String
        ' The logic is the same as InverseModeDependOnSJ700D; only propagation differs, going
        ' through ChangeValueRelationID_EX with dtmParam and the flags True, False, False.
        If dModeVal = 0 Then
            INVInfo.ParamInfo(CInt(nth)).UserValue = 0
            strRelation = Me.INVInfo.ParamInfo(CInt(nth)).RelationID
            If Not IsNothing(strRelation) Then
                ChangeValueRelationID_EX(dtmParam, strRelation, True, False, False)    'ChangeValueRelationID()を呼ぶ。
            End If
        ElseIf dModeVal = 1 Then
            INVInfo.ParamInfo(CInt(nth)).UserValue = 1
            strRelation = Me.INVInfo.ParamInfo(CInt(nth)).RelationID
            If Not IsNothing(strRelation) Then
                ChangeValueRelationID_EX(dtmParam, strRelation, True, False, False)    'ChangeValueRelationID()を呼ぶ。
            End If
        ElseIf dModeVal = 3 Then
            INVInfo.ParamInfo(CInt(nth)).UserValue = 1
            strRelation = Me.INVInfo.ParamInfo(CInt(nth)).RelationID
            If Not IsNothing(strRelation) Then
                ChangeValueRelationID_EX(dtmParam, strRelation, True, False, False)    'ChangeValueRelationID()を呼ぶ。
            End If
            INVInfo.ParamInfo(CInt(nwW)).UserValue = 6
            strRelation = Me.INVInfo.ParamInfo(CInt(nwW)).RelationID
            If Not IsNothing(strRelation) Then
                ChangeValueRelationID_EX(dtmParam, strRelation, True, False, False)    'ChangeValueRelationID()を呼ぶ。
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' SJ700D
    ''' [b171][b180]
    ''' </summary>
    ''' <param name="val1"></param>
    ''' <param name="val2"></param>
    ''' <param name="val0"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    '''                                 2011/03/05
    ''' </history>
    Private Function WriteModeDependOnSJ700D(ByVal val1 As Double, ByVal val2 As Double, ByVal val0 As Double) As ParamInfoTbl()
        Dim nwW As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.WRITE)))
        Dim nth As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.HIDDEN)))

        ' Both are Structure copies, so the changes below affect only the returned array, not
        ' INVInfo.ParamInfo.
        Dim mdw As ParamInfoTbl = INVInfo.ParamInfo(CInt(nwW))
        Dim mdth As ParamInfoTbl = INVInfo.ParamInfo(CInt(nth))
        ' mdth takes val2, while mdw keeps the WRITE value already stored in ParamInfo.
        mdth.UserValue = val2


        '1.誤配置/モード切換時 寸法違い警告機能を追加した為W165を保持する
        '----------------------------------------------------------------------
        If (mdth.UserValue = 0 And mdw.UserValue = 6) Or (mdth.UserValue = 1 And (mdw.UserValue = 4 Or mdw.UserValue = 5)) Then
            ' WRITE is cleared when it does not fit HIDDEN, that is 6 with HIDDEN 0, or 4 or 5
            ' with HIDDEN 1; e.g. HIDDEN 0 with WRITE 6 leaves WRITE 0.
            mdw.UserValue = 0
        End If
        '----------------------------------------------------------------------

        Dim tmp1 As ParamInfoTbl()
        ' Not binds looser than = and And binds before Or, so WRITE is added only when entering
        ' mode 3 (HIDDEN 1 and WRITE 6 while val0 is not 3) or leaving it (val0 is 3 and the pair
        ' is no longer HIDDEN 1 with WRITE 6).
        If Not val0 = 3 And mdth.UserValue = 1 And mdw.UserValue = 6 Or _
           val0 = 3 And (mdth.UserValue = 0 Or Not mdw.UserValue = 6) Then
            ' Example: val0 3, val2 0 and WRITE 6: the reset above gives WRITE 0, so both HIDDEN 0
            ' and WRITE 0 are sent.
            tmp1 = New ParamInfoTbl() {mdth, mdw}
        Else
            ' Otherwise only HIDDEN is sent, e.g. for val0 3 with HIDDEN 1 and WRITE 6, or for
            ' val0 1 with HIDDEN 1 and WRITE 4, which the reset turned into 0.
            tmp1 = New ParamInfoTbl() {mdth}
        End If

        Return tmp1
    End Function
    ''' <summary>
    ''' SJ700D
    ''' センドライト時[b171][b180]
    ''' </summary>
    ''' <param name="val1"></param>
    ''' <param name="val2"></param>
    ''' <param name="val0"></param>
    ''' <param name="isonline"></param>
    ''' <remarks></remarks>
    ''' <history>
    '''                                 2011/03/05
    ''' </history>
    Private Sub CompleteModeDependOnSJ700D(ByVal val1 As Double, ByVal val2 As Double, ByVal val0 As Double, ByVal isonline As Boolean)
        Dim nRw As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.READ)))
        Dim nth As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.HIDDEN)))

        ' READ takes the sent mode val0 and HIDDEN takes val2; unlike the WJ200 version, WRITE is
        ' not touched, and val1 is unused.
        INVInfo.ParamInfo(CInt(nRw)).UserValue = val0
        INVInfo.ParamInfo(CInt(nth)).UserValue = val2
        If isonline Then
            INVInfo.ParamInfo(CInt(nRw)).ReadValue = val0
            INVInfo.ParamInfo(CInt(nth)).ReadValue = val2
        End If

    End Sub
#End Region ' end 釣地用<MODE>制御関数 SJ700D/SJ700DL

#Region "釣地用<MODE>制御関数 SJP1"

    ''' <summary>
    ''' SJP1
    ''' [b1871]->[A085][C019]変換格納関数
    ''' </summary>
    ''' <param name="val1">変換値</param>
    ''' <param name="val2">読み込み値[A085]</param>
    ''' <returns>[b1871]に変換した値</returns>
    ''' <remarks>
    ''' MODの値に応じて[A085]と[C019]を変化させる
    ''' [b1871]  [A085]  [C019]
    ''' ----------------------
    '''     0     00      00
    '''     1     01      01
    '''     2     02      01
    '''     3     03      00
    '''     4     04      02
    ''' </remarks>
    ''' <history>
    '''                                     2011/08/23
    ''' </history>
    Private Function WriteModeDependOnSJP1(ByVal val1 As Double, ByVal val2 As Double, ByVal val0 As Double) As ParamInfoTbl()
        Dim nth As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.HIDDEN)))
        Dim mdth As ParamInfoTbl = INVInfo.ParamInfo(CInt(nth))
        ' Only the HIDDEN copy carrying val2 is returned; val1 and val0 are not used.
        mdth.UserValue = val2
        Return New ParamInfoTbl() {mdth}
    End Function

    ''' <summary>
    ''' SJP1 
    ''' [Load_Type]の値変更チェック
    ''' </summary>
    ''' <param name="dLoadType">Load_Type</param>
    ''' <param name="dNowLoadType">現在のLoad_Type[A085]</param>
    ''' <returns>変更時　TRUE, 未変更時　FALSE</returns>
    ''' <remarks></remarks>
    ''' <history>
    '''                                     2011/08/24
    ''' </history>
    Public Function IsModeChangeLoadTypeOnSJP1(ByVal dLoadType As Double, ByRef dNowLoadType As Double) As Boolean
        Dim nth As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.HIDDEN)))
        ' dNowLoadType is filled from the HIDDEN entry, so the caller gets the current value as
        ' well as the comparison result.
        dNowLoadType = INVInfo.ParamInfo(CInt(nth)).UserValue
        ' Returns True when the values differ; exact Double equality is used, so 2 against 2 gives
        ' False.
        Return Not (dLoadType = dNowLoadType)
    End Function

    ''' <summary>
    ''' SJP1
    ''' [Valiation_Code]の値変更チェック
    ''' </summary>
    ''' <param name="dVariation">Variation_Code</param>
    ''' <param name="dNowVariation">現在のVariation_Code[C019]</param>
    ''' <returns>変更時　TRUE, 未変更時　FALSE</returns>
    ''' <remarks></remarks>
    ''' <history>
    '''                                     2011/08/24
    ''' </history>
    Public Function IsModeChangeValiationOnSJP1(ByVal dVariation As Double, ByRef dNowVariation As Double) As Boolean
        ' Only the two arguments are compared; dNowVariation is neither looked up nor assigned, so
        ' the caller must supply the current value.
        Return Not (dVariation = dNowVariation)
    End Function

    ''' <summary>
    ''' SJP1 [Variation_Code]
    ''' </summary>
    ''' <param name="val">Variation_Code</param>
    ''' <remarks></remarks>
    ''' <history>
    '''                                     2011/08/24
    ''' </history>
    Public Function InverseModeDependOnSJP1(ByVal val As Double) As Boolean
        Dim nwW As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.WRITE)))
        Dim strRelation() As String

        ' The variation value goes straight into WRITE with no range check, and WRITE's RelationID
        ' list, when present, is then propagated.
        INVInfo.ParamInfo(CInt(nwW)).UserValue = val
        strRelation = Me.INVInfo.ParamInfo(CInt(nwW)).RelationID
        If Not IsNothing(strRelation) Then
            ChangeValueRelationID(strRelation, True)    'ChangeValueRelationID()を呼ぶ。
        End If

        ' No input is rejected, so the result is always True.
        Return True
    End Function

    ''' <summary>
    ''' (拡張インターフェース仕様)
    ''' SJP1 [Variation_Code]
    ''' </summary>
    ''' <param name="dtmParam">DtmParameter</param>
    ''' <param name="val">Variation_Code</param>
    ''' <remarks></remarks>
    ''' <history>
    '''                                     2011/08/24
    ''' </history>
    Public Function InverseModeDependOnSJP1_EX(ByVal dtmParam As DtmParameter, ByVal val As Double) As Boolean
        Dim nwW As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.WRITE)))
        Dim strRelation() As String

        ' This is the same as InverseModeDependOnSJP1, except that propagation uses
        ' ChangeValueRelationID_EX with dtmParam and the flags True, False, False.
        INVInfo.ParamInfo(CInt(nwW)).UserValue = val
        strRelation = Me.INVInfo.ParamInfo(CInt(nwW)).RelationID
        If Not IsNothing(strRelation) Then
            ChangeValueRelationID_EX(dtmParam, strRelation, True, False, False)    'ChangeValueRelationID()を呼ぶ。
        End If

        Return True
    End Function
    ''' <summary>
    ''' SJP1
    ''' [Load_Type][Variation_Code]
    ''' </summary>
    ''' <param name="val1"></param>
    ''' <param name="val2"></param>
    ''' <remarks></remarks>
    ''' <history>
    '''                                     2011/08/23
    ''' </history>
    Private Function ComputeModeDependOnSJP1(ByVal val1 As Double, ByVal val2 As Double) As Double
        Dim nRw As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.READ)))            'Load_Type
        Dim nwW As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.WRITE)))           'Variation_Code
        Dim nth As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.HIDDEN)))          '[Load_Type][Variation_Code]

        ' READ and HIDDEN both receive val2 and WRITE receives val1, so READ and HIDDEN are equal
        ' after this call.
        INVInfo.ParamInfo(CInt(nRw)).UserValue = val2
        INVInfo.ParamInfo(CInt(nwW)).UserValue = val1
        INVInfo.ParamInfo(CInt(nth)).UserValue = val2
        ' CByte rounds to the nearest whole number, with ties going to even, and throws
        ' OverflowException outside 0 to 255, so val1 must fit in a byte.
        mFdtInterfaceImpl.InvTypeInfoVariationCode = CByte(val1)

        ' val2 is returned unchanged as the mode.
        Return val2
    End Function
    ''' <summary>
    ''' SJP1
    ''' センドライト時[b165][b171][b180]
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    '''                                     2011/08/23
    ''' </history>
    Private Sub CompleteModeDependOnSJP1(ByVal val1 As Double, ByVal val2 As Double, ByVal val0 As Double, ByVal isonline As Boolean)
        Dim nRw As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.READ)))              'Load_Type
        Dim nwW As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.WRITE)))             'Variation_Code

        ' After a send, READ's UserValue takes val0 and WRITE takes val1; val2 is unused and
        ' HIDDEN is not touched.
        INVInfo.ParamInfo(CInt(nRw)).UserValue = val0
        INVInfo.ParamInfo(CInt(nwW)).UserValue = val1
        ' Of the Complete methods shown, only this one also moves DefaultValue, so READ's default
        ' follows the mode that was sent.
        INVInfo.ParamInfo(CInt(nRw)).DefaultValue = val0

        If isonline Then
            INVInfo.ParamInfo(CInt(nRw)).ReadValue = val0
            INVInfo.ParamInfo(CInt(nwW)).ReadValue = val1

        End If
        ' The variation code is refreshed as in ComputeModeDependOnSJP1, with the same byte-range
        ' limit on val1.
        mFdtInterfaceImpl.InvTypeInfoVariationCode = CByte(val1)
    End Sub

#End Region ' end 釣地用<MODE>制御関数 SJP1

    '********************************
    'ねこ用<MODE>制御関数   MODEは常時可変(読み出し専用となるため変換処理が簡単となる)

    ''' <summary>
    ''' ねこ用
    ''' MADEPR,MADMOT->MODE変換関数
    ''' </summary>
    ''' <param name="val1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    '''                                 2011/01/24
    ''' </history>
    Private Function ComputeModeDependOnNES1(ByVal val1 As Double) As Double

        'TUE,TUH部分のコードを採用

        Dim nRw As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.READ)))
        Dim nwW As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.WRITE)))
        ' As in ComputeModeDependOnWJ200 but with no second input, WRITE is cleared and the mode
        ' is derived from val1 alone.
        INVInfo.ParamInfo(CInt(nwW)).UserValue = 0
        Dim dVal As Double
        ' val1 0 keeps READ's current mode, 1 maps to 0, and any other value, e.g. 4, is the mode
        ' itself.
        If val1 = 0 Then
            dVal = INVInfo.ParamInfo(CInt(nRw)).UserValue
        ElseIf val1 = 1 Then
            dVal = val1 - 1
        Else
            dVal = val1
        End If
        '<MODE>にValueHelpに変換した値を設定
        INVInfo.ParamInfo(CInt(nRw)).UserValue = dVal
        Return dVal

    End Function

    ''' <summary>
    ''' ねこ用
    ''' センドライト時 MODE-> MADEPR,MADMOT変換関数
    ''' </summary>
    ''' <history>
    '''                                 2011/01/24
    ''' </history>
    Private Function WriteModeDependOnNES1(ByVal val1 As Double, ByVal val0 As Double) As ParamInfoTbl()
        Dim nwW As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.WRITE)))
        ' b180 is looked up by identifier, and its copy is always sent as 1 together with WRITE.
        Dim th As String = CStr(GetParamInfoIndex("b180"))
        ' These are Structure copies, so the changes stay in the returned array.
        Dim mdw As ParamInfoTbl = INVInfo.ParamInfo(CInt(nwW))
        Dim enablemd As ParamInfoTbl = INVInfo.ParamInfo(CInt(th))
        mdw.UserValue = val1
        enablemd.UserValue = 1
        Dim val As Double
        Dim tmp As ParamInfoTbl()
        ' Unlike WJ200 there is no HIDDEN entry; val1 = 1 and other non-zero values differ only in
        ' the derived val, which is 0 for 1 and val1 otherwise.
        If val1 = 0 Then
            'ValueHelpの場合は0に戻る
            val = val0
            tmp = New ParamInfoTbl() {}

        ElseIf val1 = 1 Then '1. EzSQ にしたときは、ValueHelp [EzSQ]の設定をしないと、
                             '［未設定］に戻る
            val = val1 - 1
            tmp = New ParamInfoTbl() {mdw, enablemd}

        Else '6. PID 4. PM にしたときは、ValueHelp [PID][PM]の設定は不要なので、変化はない。
            '  b171に書き込みするときは、b180にも"1"を書き込み必要がある。
            val = val1
            tmp = New ParamInfoTbl() {mdw, enablemd}
        End If

        ' Nothing is sent when val equals val0; e.g. val0 0 with val1 1 gives val 0 and an empty
        ' array, while val0 4 with val1 1 sends WRITE 1 and b180 1.
        If val = val0 Then
            'b180へON書き込みをしない
            tmp = New ParamInfoTbl() {}
        End If

        Return tmp
    End Function

    ''' <summary>
    ''' センドライト時b171廻りを強制書き込み
    ''' </summary>
    ''' <param name="val1"></param>
    ''' <remarks></remarks>
    ''' <history>
    '''                                 2011/01/24
    ''' </history>
    Private Sub CompleteModeDependOnNES1(ByVal val1 As Double, ByVal val0 As Double, ByVal isonline As Boolean)
        Dim nRw As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.READ)))
        Dim nwW As String = CStr(GetParamInfoIndex(INVInfo.ModeSelect(eModeSelectIndex.WRITE)))

        ' READ takes the sent mode val0 and WRITE returns to 0; val1 is unused.
        INVInfo.ParamInfo(CInt(nRw)).UserValue = val0
        INVInfo.ParamInfo(CInt(nwW)).UserValue = 0
        ' Only when online are the ReadValue fields aligned as well.
        If isonline Then
            INVInfo.ParamInfo(CInt(nRw)).ReadValue = val0
            INVInfo.ParamInfo(CInt(nwW)).ReadValue = 0
        End If

    End Sub

    <Serializable> _
    <System.Runtime.InteropServices.ComVisible(False)> _
    Partial Public Structure ParamInfoTbl

        ''' <summary>Parameter Group Name(全機種共通)</summary>
        ''' <remarks></remarks>
        Public GroupName As String

        ''' <summary>Function Code(全機種共通)</summary>
        ''' <remarks></remarks>
        Public Identifier As String

        ''' <summary>Parameter Name(全機種共通)</summary>
        ''' <remarks></remarks>
        Public Name As String

        ''' <summary>Details(全機種共通)</summary>
        ''' <remarks></remarks>
        Public Description As String

        ''' <summary>パラメタアドレス(CPU表記,固定)(全機種共通)</summary>
        Public Address As UInt32

        ''' <summary>パラメータレジスタ番号(Format表記,マスク表記,固定)(全機種共通)</summary>
        Public RegisterNo As UInt32

        ''' <summary>RegisterNo設定有無(全機種共通)</summary>
        Public RegisterNoSpecification As Boolean

        ''' <summary>コイルビット番号(異常履歴クリア用)</summary>
        Public CoilNo As UInt32

        ''' <summary>コイルビット番号設定有無(異常履歴クリア用)</summary>
        Public CoilNoSpecification As Boolean

        ''' <summary>下位レジスタアドレス(Format表記)</summary>
        Public TripPointToAddress As UInt32()

        ''' <summary>上位レジスタ番号(Format表記)</summary>
        Public TripPointToRegisterNo As UInt32()

        ''' <summary>データサイズ(Byte単位/4→long長)</summary>
        Public Size As Integer

        ''' <summary>設定小数点位置(1-32768)</summary>
        Public DecimalPlaces As Integer

        ''' <summary>設定小数点位置解析フラグ(機種選択of 常時)</summary>
        Public IsDecimalPlacesAnalysis As Boolean

        ''' <summary>設定小数点位置解析文字列(機種選択of 常時)</summary>
        Public DecimalPlacesCondition() As String

        ''' <summary>設定小数点位置解析のパーツ要素(機種選択of 常時)</summary>
        Public DecimalPlacesConditionPart() As ConditionPartsTbl

        ''' <summary>表示小数点位置(1-32768)</summary>
        Public DisplayDecimalPlaces As Integer

        ''' <summary>表示小数点位置解析フラグ(機種選択of 常時)</summary>
        Public IsDisplayDecimalPlacesAnalysis As Boolean

        ''' <summary>表示小数点位置解析文字列(機種選択of 常時)</summary>
        Public DisplayDecimalPlacesCondition() As String

        ''' <summary>表示小数点位置解析のパーツ要素(機種選択of 常時)</summary>
        Public DisplayDecimalPlacesConditionPart() As ConditionPartsTbl

        ''' <summary>変換係数(変換係数は１以上の値を入力してください)</summary>
        Public Scale As Double

        ''' <summary>文字表示時の乗算・除算分岐条件</summary>
        Public ConversionMode As Integer

        ''' <summary>
        ''' 文字表示時の値変換値 index0:Min index1:Max
        ''' ※ [d001]出力周波数モニタ / HzのConversionValueはMin=-320.00/Max=320.00
        ''' </summary>
        Public ConversionValue() As Double

        ''' <summary>増減量変更中心値</summary>
        Public ChangePointValue As Long

        ''' <summary>表示形式(無し)</summary>
        Public DisplayKind As String

        ''' <summary>文字列(selvalue_300=○・× は使用不可)</summary>
        Public ValueStrings() As String

        ''' <summary>ヘルプ(使用していない)</summary>
        Public ValueHelp() As String

        ''' <summary>設定値(ValueHelpのインデックス番号)</summary>
        Public Values() As Integer

        ''' <summary>設定値の項目[文字列](<>機種別パラメータリスト.csvの内容)</summary>
        Public Strings() As String

        ''' <summary>連動なし機種(n機種)</summary>
        Public ListRelationID() As String

        ''' <summary>表示条件(ON:() OFF:【】)</summary>
        Public VisibleCondition() As String

        ''' <summary>表示条件のパーツ要素(ON:() OFF:【】)</summary>
        Public VisibleConditionPart() As ConditionPartsTbl

        ''' <summary>表示フラグ(Visibleは使用不可)</summary>
        Public Visible As Boolean

        ''' <summary>読書き区分(R or W or RW)</summary>
        Public AccessType As String

        ''' <summary>Write可否(False Only Read)</summary>
        Public Write As Boolean

        ''' <summary>RTE可否(パラメータリストのValue Help(RTE))</summary>
        Public RTE As Boolean

        ''' <summary>IPW対応(Uのへ対応・・・一部からも呼ばれる)</summary>
        Public InverterProperty As Boolean

        ''' <summary>初期値判別(一部からも呼ばれる)</summary>
        Public DefCondition() As String

        ''' <summary>初期値解析後(全機種)</summary>
        Public DefaultValue As Double

        ''' <summary>初期値解析済フラグ(全機種)</summary>
        Public DefFlag As Boolean

        ''' <summary>初期値解析後表示文字列</summary>
        Public DefDisp As String

        ''' <summary>初期値解析のパーツ要素</summary>
        Public DefConditionPart() As ConditionPartsTbl

        ''' <summary>単位(t/min)</summary>
        Public Unit As String

        ''' <summary>単位解析フラグ(機種選択of 常時)</summary>
        Public IsUnitAnalysis As Boolean

        ''' <summary>単位解析文字列(機種選択of 常時)</summary>
        Public UnitCondition() As String

        ''' <summary>単位解析のパーツ要素(機種選択of 常時)</summary>
        Public UnitConditionPart() As ConditionPartsTbl

        ''' <summary>連動機種判別(一部機種から呼ばれている)</summary>
        Public RelationID() As String

        ''' <summary>ユーザー設定値判別(一部機種から呼ばれてる)</summary>
        Public UserCondition() As String

        ''' <summary>ユーザー設定時フラグ(一部機種から呼ばれてる)</summary>
        Public UserFlag As Boolean

        ''' <summary>ユーザー設定値(一部機種から呼ばれてる)</summary>
        Public UserDisp As String

        ''' <summary>ユーザー設定値のパーツ要素</summary>
        Public UserConditionPart() As ConditionPartsTbl

        ''' <summary>読込時値(一時退避用)</summary>
        Public ReadValue As Double

        ''' <summary>読込時フラグ(一部から参照される)</summary>
        Public ReadFlag As Boolean

        ''' <summary>読込時表示(一部から参照される)</summary>
        Public ReadDisp As String

        ''' <summary>Min判別(doubleに直す必要あり)</summary>
        Public MinCondition() As String

        ''' <summary>Min判別時フラグ</summary>
        Public MinFlag As Boolean

        ''' <summary>Min判別時表示</summary>
        Public MinDisp As String

        ''' <summary>最小値解析のパーツ要素</summary>
        Public MinConditionPart() As ConditionPartsTbl

        ''' <summary>Max判別(doubleに直す必要あり)</summary>
        Public MaxCondition() As String

        ''' <summary>Max判別時フラグ</summary>
        Public MaxFlag As Boolean

        ''' <summary>Max判別時表示</summary>
        Public MaxDisp As String

        ''' <summary>最大値解析のパーツ要素</summary>
        Public MaxConditionPart() As ConditionPartsTbl

        ''' <summary>設定範囲セット</summary>
        Public PermissionValue() As Double

        ''' <summary>ロック対象(1-64)</summary>
        Public LockTarget() As Byte

        ''' <summary>ロック対象複数設定</summary>
        Public LockTargetMulti() As String

        ''' <summary>ソフトロック時書込可否設定タイプ(0-31)</summary>
        Public SFTFlag() As Byte

        ''' <summary>モニタリング条件</summary>
        Public MonitorCondition() As String

        ''' <summary>モニタリング条件のパーツ要素</summary>
        Public MonitorConditionPart() As ConditionPartsTbl

        ''' <summary>モニタリング可否設定</summary>
        Public MonitorFlag As Boolean

        ''' <summary>デフォルト値</summary>
        Public DefValue As Double

        ''' <summary>ユーザー設定値</summary>
        Public UserValue As Double

        ''' <summary>設定範囲下限</summary>
        Public MinValue As Double

        ''' <summary>設定範囲上限</summary>
        Public MaxValue As Double

        ''' <summary>設定範囲セット(ProtectModeが無い機種は0のみ)</summary>
        Public PermValue() As Double

        ''' <summary>値変換(GUI入力時)</summary>
        Public EditValueConvertion As String

        ''' <summary>値変換(インバータ入力時)</summary>
        Public InvValueConvertion As String

        ''' <summary>
        ''' 文字列(Values)に対応するインデックスを取得する
        ''' </summary>
        ''' <param name="nValue"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <history>
        '''                                 2012/02/09
        ''' </history>
        Public Function GetValueIndex(ByVal nValue As Integer) As Integer

            ' Without a Values array there is nothing to search, so -1 is returned.
            If IsNothing(Values) Then
                Return -1
            End If

            ' Index counts positions from 0; it is declared As Object, so the += and the later
            ' comparison are late-bound.
            Dim Index As Object = -1
            For Each nVal As Integer In Values
                Index += 1
                ' The first match wins, so for duplicates the lowest position is returned; e.g.
                ' Values {0, 1, 3} with nValue 3 give 2.
                If nVal = nValue Then
                    Return CInt(Index)
                End If
            Next

            Return -1   ' No element index
        End Function

        ''' <summary>
        ''' パラメータ名称を組み立てる
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>画面表示に使用</remarks>
        Public Function GetNameLabel() As String

            ' Example: Name "Speed" and Identifier "A001" give "Speed(A001)"; a Nothing field
            ' becomes an empty part.
            Return String.Format("{0}({1})", Name, Identifier)

        End Function

        ''' <summary>
        ''' 値を表現するフォーマット文字列を返す
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>UserInterface/InputUserValue で使用</remarks>
        Public Function GetStringFormat(ByVal bAppendUnit As Boolean) As String

            ' The pattern starts with one mandatory integer digit, so values below 1 still show a
            ' leading 0.
            Dim sb As New System.Text.StringBuilder("0")

            ' DecimalPlaces zeros follow the point, so 2 with Unit "Hz" and bAppendUnit True gives
            ' 0.00\H\z, which formats 12.5 as 12.50Hz; a negative DecimalPlaces makes Append throw
            ' ArgumentOutOfRangeException.
            If Me.DecimalPlaces <> 0 Then
                sb.Append(".")
                sb.Append("0"c, Me.DecimalPlaces)
            End If

            If bAppendUnit Then
                ' Each character of Unit is escaped with a backslash, so characters such as
                ' '0', '#', '.', ',' or '%' in it appear as literal text.
                For Each c As Char In If(Me.Unit, String.Empty)
                    sb.Append("\"c).Append(c)
                Next
            End If

            Return sb.ToString

        End Function

        ''' <summary>
        ''' 文字列(Values)に対応する文字列(Strings)を返す
        ''' </summary>
        ''' <param name="nValue"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <history>
        '''                                 2012/02/09
        ''' </history>
        Public Function GetStringMark(ByVal nValue As Integer) As String

            ' GetValueIndex returns -1 when Values is missing or holds no match, and in that case
            ' an empty string is returned.
            Dim Index As Object = GetValueIndex(nValue)
            If Index = -1 Then
                Return String.Empty
            End If

            ' Strings is indexed by the same position as Values, so it needs at least as many
            ' elements; all leading "(" and trailing ")" characters are trimmed first.
            Dim str As String = Strings(CInt(Index)).TrimStart("("c).TrimEnd(")"c)
            ' The text is cut at the first full-width or ASCII colon, so "(A:xyz)" gives "A", and
            ' text without a colon is returned whole after trimming.
            Dim Pos As Object = str.IndexOfAny(New Char() {"："c, ":"c})
            If Pos <> -1 Then
                str = str.Substring(0, CInt(Pos))
            End If

            Return str

        End Function

    End Structure

End Class
