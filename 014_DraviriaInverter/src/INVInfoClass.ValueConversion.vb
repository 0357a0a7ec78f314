' Converts parameter values between the hex strings read from a device, the decimal numbers shown
' on screen and the byte arrays written back, driven by per-parameter metadata in
' INVInfo.ParamInfo located through GetParamInfoIndex. Default and user values come either from a
' stored value or, when DefFlag or UserFlag is set, from a condition part evaluated by
' GetPartsToValue. Those results are truncated to the parameter's DecimalPlaces and written back
' into ParamInfo, so later callers see the cached value. Helpers for decimal-string formatting,
' combo-list clash checks, soft-lock lookup and relation lookup sit alongside. Several _EX
' variants use this instance's INVInfo directly where the plain versions reach it through
' mFdtInterfaceImpl.InvInfoCls.
Option Explicit On 
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Collections.Generic

Imports Jigfdt.fdt100
Imports Draviria.DeviceSchema
Imports System.Runtime.InteropServices

Partial Public Class INVInfoClass

#Region "変数"

#End Region '-- End of 変数 -- 

#Region "関数"
    ''' <summary>
    ''' ID値の小数点桁数取得
    ''' </summary>
    ''' <param name="idval">ID値</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetIDValueDecimalPlaces(ByVal idval As String) As Double
        Dim dp As Double = 0
        Dim ret As Double
        Dim ipr As Integer
        ' Splits the ID at its first dot: text before is the parameter ID and text after is the
        ' property name, so "P1.decimalplaces" gives pid "P1" and prop "decimalplaces". A leading
        ' dot or no dot leaves pid empty, and "a.b.c" gives prop "b.c".
        Dim pos As Integer = idval.IndexOf(".")
        Dim pid As String
        Dim prop As String
        If pos > 0 Then
            pid = idval.Substring(0, pos)
            prop = idval.Substring(pos + 1)
        ElseIf pos = 0 Then
            pid = String.Empty
            prop = idval.Substring(pos + 1)
        Else
            pid = String.Empty
            prop = idval
        End If
        ' When the lookup fails, ret keeps its default of 0. When it succeeds, only the exact
        ' lowercase property "decimalplaces" returns the parameter's DecimalPlaces, and any other
        ' property returns 0.
        ipr = GetParamInfoIndex(pid)
        If ipr >= 0 Then
            If prop = "decimalplaces" Then
                dp = INVInfo.ParamInfo(ipr).DecimalPlaces
            End If
            ret = dp
        End If
        Return ret
    End Function

    ''' <summary>
    ''' 小数点表示
    ''' </summary>
    ''' <param name="inStr">文字列</param>
    ''' <param name="dcml">小数点位置</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 仕様：小数点以下が0の場合 
    '''           小数点以下0を表示、「.」は表示しない 
    '''       小数点がない場合
    '''           小数点以下0を指定パラメータの小数点以下桁分表示、「.」も表示
    ''' </remarks>
    Public Function changeDcmlPnt(ByVal inStr As String, ByVal dcml As Integer) As String
        ' Pads or cuts the digits after the dot to exactly dcml places and never rounds: "12" with
        ' 2 gives "12.00", "3.4" gives "3.40" and "3.456" gives "3.45". Nothing or empty input, or
        ' a negative dcml, is returned unchanged.
        Dim returnStr As String
        Dim strs(-1) As String
        returnStr = inStr
        If Not (IsNothing(inStr)) And Not (inStr = "") And dcml >= 1 Then
            strs = inStr.Split(".") 'データを分割
            If Not (IsNothing(strs)) Then
                If strs.Length = 1 Then
                    '小数点が無い場合
                    returnStr = strs(0) & "."
                    ' One zero is appended per decimal place after the dot added above.
                    For i As Integer = 1 To dcml
                        returnStr = returnStr & "0"
                    Next i
                ElseIf strs.Length > 1 Then
                    '小数点が有る場合
                    returnStr = strs(1)
                    ' Appending dcml zeros first guarantees the fraction is at least dcml long, so
                    ' Substring(0, dcml) cannot run past its end. With "1.2.3" only "2" is used
                    ' and "3" is dropped.
                    For i As Integer = 1 To dcml
                        returnStr = returnStr & "0"
                    Next i
                    returnStr = returnStr.Substring(0, dcml)
                    returnStr = strs(0) & "." & returnStr
                Else
                    '通常はないが念のため
                    returnStr = inStr
                End If
            End If
        ElseIf dcml = 0 AndAlso Not (IsNothing(inStr)) Then
            ' With zero places the fractional part is discarded without rounding, so "7.9" becomes
            ' "7".
            strs = inStr.Split(".") 'データを分割
            If Not (IsNothing(strs)) Then
                returnStr = strs(0)
            End If
        End If
        Return returnStr
    End Function

    ''' <summary>
    ''' 選択リスト用にサイズ減らした値を大きいサイズにしてデフォルト取得
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="defval"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDefValue(ByVal index As Integer, ByVal defval As Double) As Double
        ' When DefFlag is off, the stored DefValue (or defval when it is Nothing) is returned as
        ' is. Because sc is 1, nothing is scaled or truncated, and DefValue is not updated.
        Try
            If Not INVInfo.ParamInfo(index).DefFlag Then
                Dim sc As Decimal = 1
                If Not IsNothing(INVInfo.ParamInfo(index).DefValue) Then
                    Return INVInfo.ParamInfo(index).DefValue / sc
                Else
                    Return defval / sc
                End If
            Else
                ' When DefFlag is on, the value is evaluated from DefConditionPart, truncated
                ' toward zero to DecimalPlaces and cached in DefValue. For example, 12.3456 with 2
                ' places becomes ×100 = 1234.56, then 1234, then 12.34, and -1.239 gives -1.23.
                ' The places are read through mFdtInterfaceImpl.InvInfoCls rather than this
                ' instance's INVInfo.
                GetDefValue = GetPartsToValue(INVInfo.ParamInfo(index).DefConditionPart, defval)
                Dim sc As Decimal = CType(10 ^ mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).DecimalPlaces, Decimal)
                GetDefValue = Decimal.Divide(Decimal.Truncate(Decimal.Multiply(CType(GetDefValue, Decimal), sc)), sc)
                INVInfo.ParamInfo(index).DefValue = GetDefValue
            End If
        Catch ex As Exception
            ' Any failure traces the message and stack trace, returns 0 and resets DefValue to 0,
            ' so later reads see 0 rather than a partial result.
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message + ex.StackTrace)
            GetDefValue = 0
            INVInfo.ParamInfo(index).DefValue = 0
        End Try
    End Function

    ''' <summary>
    ''' GUI反映用デフォルト取得
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="defval"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDefValue_EX(ByVal index As Integer, ByVal defval As Double) As Double
        ' Passes no ID list, so GetPartsToValue_in receives Nothing for idList.
        Return GetDefValue_in(index, defval, Nothing)
    End Function
    Private Function GetDefValue_in(ByVal index As Integer, ByVal defval As Double, Optional ByRef idList As List(Of String) = Nothing) As Double
        ' Unlike GetDefValue, this truncates to DecimalPlaces in every branch, so a stored 1.999
        ' with 1 place gives 1.9. The result is stored in both DefValue and DefaultValue. idList
        ' is handed on ByRef to GetPartsToValue_in.
        Dim res As Double = 0
        Try
            ' sc is computed before the branch, so an index outside ParamInfo throws here and
            ' lands in the Catch.
            Dim sc As Decimal = CType(10 ^ INVInfo.ParamInfo(index).DecimalPlaces, Decimal)
            If Not INVInfo.ParamInfo(index).DefFlag Then
                If Not IsNothing(INVInfo.ParamInfo(index).DefValue) Then
                    res = Decimal.Divide(Decimal.Truncate(Decimal.Multiply(CType(INVInfo.ParamInfo(index).DefValue, Decimal), sc)), sc)
                Else
                    res = Decimal.Divide(Decimal.Truncate(Decimal.Multiply(CType(defval, Decimal), sc)), sc)
                End If
            Else
                res = GetPartsToValue_in(INVInfo.ParamInfo(index).DefConditionPart, defval, idList)
                res = Decimal.Divide(Decimal.Truncate(Decimal.Multiply(CType(res, Decimal), sc)), sc)
            End If
            INVInfo.ParamInfo(index).DefValue = res
            INVInfo.ParamInfo(index).DefaultValue = res

        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message + vbLf + ex.StackTrace)
            ' On error, 0 is returned and written to both DefValue and DefaultValue, the same two
            ' fields a success writes.
            res = 0
            INVInfo.ParamInfo(index).DefValue = 0
            INVInfo.ParamInfo(index).DefaultValue = 0
        End Try
        Return res
    End Function

    ''' <summary>
    ''' 選択リスト用にサイズ減らした値を大きいサイズにしてユーザー値で取得
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="defval"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUserValue(ByVal index As Integer, ByVal defval As Double) As Double
        Try
            ' Same scheme as GetDefValue, applied to UserFlag, UserValue and UserConditionPart.
            ' With the flag off, the stored or fallback value passes through unscaled and
            ' UserValue is left alone.
            If Not INVInfo.ParamInfo(index).UserFlag Then
                Dim sc As Decimal = 1
                If Not IsNothing(INVInfo.ParamInfo(index).UserValue) Then
                    Return INVInfo.ParamInfo(index).UserValue / sc
                Else
                    Return defval / sc
                End If
            Else
                ' The evaluated value is truncated toward zero to DecimalPlaces (read via
                ' mFdtInterfaceImpl.InvInfoCls) and cached in UserValue, so 0.129 with 2 places
                ' gives 0.12.
                GetUserValue = GetPartsToValue(INVInfo.ParamInfo(index).UserConditionPart, defval)
                Dim sc As Decimal = CType(10 ^ mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).DecimalPlaces, Decimal)
                GetUserValue = Decimal.Divide(Decimal.Truncate(Decimal.Multiply(CType(GetUserValue, Decimal), sc)), sc)
                INVInfo.ParamInfo(index).UserValue = GetUserValue
            End If
        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message + ex.StackTrace)
            ' A failure returns 0 and resets UserValue to 0.
            GetUserValue = 0
            INVInfo.ParamInfo(index).UserValue = 0
        End Try
    End Function

    ''' <summary>
    ''' GUI反映用ユーザー値取得
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="defval"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUserValue_EX(ByVal index As Integer, ByVal defval As Double) As Double
        ' Passes Nothing as the ID list to GetUserValue_in.
        Return GetUserValue_in(index, defval, Nothing)
    End Function
    Private Function GetUserValue_in(ByVal index As Integer, ByVal defval As Double, ByRef idList As List(Of String)) As Double
        ' Mirrors GetDefValue_in for user values: every branch is truncated to DecimalPlaces, and
        ' only UserValue is written, while DefaultValue is not touched.
        Dim res As Double = 0
        Try
            Dim sc As Decimal = CType(10 ^ INVInfo.ParamInfo(index).DecimalPlaces, Decimal)
            If Not INVInfo.ParamInfo(index).UserFlag Then
                If Not IsNothing(INVInfo.ParamInfo(index).UserValue) Then
                    res = Decimal.Divide(Decimal.Truncate(Decimal.Multiply(CType(INVInfo.ParamInfo(index).UserValue, Decimal), sc)), sc)
                Else
                    res = Decimal.Divide(Decimal.Truncate(Decimal.Multiply(CType(defval, Decimal), sc)), sc)
                End If
            Else
                res = GetPartsToValue_in(INVInfo.ParamInfo(index).UserConditionPart, defval, idList)
                res = Decimal.Divide(Decimal.Truncate(Decimal.Multiply(CType(res, Decimal), sc)), sc)
            End If
            INVInfo.ParamInfo(index).UserValue = res
        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message + vbLf + ex.StackTrace)
            res = 0
            INVInfo.ParamInfo(index).UserValue = 0
        End Try
        Return res
    End Function

    ''' <summary>
    ''' あるパラメータのコンボボックスを変更した時他のコンボボックス値と関連するか？
    ''' </summary>
    ''' <param name="chkID"></param>
    ''' <param name="cmbIdx"></param>
    ''' <param name="ival"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckComboList(ByVal chkID As String, ByRef cmbIdx As Integer, ByRef ival As Integer) As Boolean

        Dim i As Integer
        Dim ipr As Integer
        Dim indx As Integer
        Dim dflt As Double

        ' Returns True only when the selection changes (cmbIdx differs from ival) and some
        ' parameter named in chkID's ListRelationID already holds cmbIdx as its UserValue. Neither
        ' ByRef argument is modified.
        CheckComboList = False

        If Not (cmbIdx = ival) Then
            ipr = mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(chkID)
            If ipr >= 0 Then
                If Not IsNothing(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(ipr).ListRelationID) Then
                    ' dflt is the all-ones value for chkID's byte Size (255, 65535, 16777215, or
                    ' -1 for 4 bytes), and a related UserValue equal to it is not counted as a
                    ' clash. Sizes outside 1 to 4 leave dflt at 0, so a related UserValue of 0 is
                    ' then ignored.
                    If mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(ipr).Size = 1 Then
                        dflt = 256 - 1
                    ElseIf mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(ipr).Size = 2 Then
                        dflt = 65536 - 1
                    ElseIf mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(ipr).Size = 3 Then
                        dflt = 16777216 - 1
                    ElseIf mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(ipr).Size = 4 Then
                        dflt = -1
                    End If
                    If mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(ipr).ListRelationID.Length > 0 Then
                        For i = 0 To mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(ipr).ListRelationID.Length - 1
                            indx = mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(ipr).ListRelationID(i))
                            ' Example: with ListRelationID {"B","C"}, cmbIdx 3 and C.UserValue 3,
                            ' the loop stops at C with True. With Size 1 and cmbIdx 255, a related
                            ' UserValue of 255 is skipped because it equals dflt. The sentinel is
                            ' taken from chkID's Size, not from the related parameter's.
                            If (mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(indx).UserValue = cmbIdx) And Not (dflt = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(indx).UserValue) Then
                                CheckComboList = True
                                Exit For
                            End If
                        Next i
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' あるパラメータのコンボボックスを変更した時他のコンボボックス値と関連するか？
    ''' </summary>
    ''' <param name="chkID"></param>
    ''' <param name="cmbIdx"></param>
    ''' <param name="ival"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckComboList_EX(ByVal chkID As String, ByRef cmbIdx As Integer, ByRef ival As Integer) As Boolean

        Dim i As Integer
        Dim ipr As Integer
        Dim indx As Integer
        Dim dflt As Double

        ' Performs the same check as CheckComboList, but looks up IDs and ParamInfo on this
        ' instance instead of through mFdtInterfaceImpl.InvInfoCls.
        CheckComboList_EX = False

        If Not (cmbIdx = ival) Then
            ipr = GetParamInfoIndex(chkID)
            If ipr >= 0 Then
                If Not IsNothing(INVInfo.ParamInfo(ipr).ListRelationID) Then
                    If INVInfo.ParamInfo(ipr).Size = 1 Then
                        dflt = 256 - 1
                    ElseIf INVInfo.ParamInfo(ipr).Size = 2 Then
                        dflt = 65536 - 1
                    ElseIf INVInfo.ParamInfo(ipr).Size = 3 Then
                        dflt = 16777216 - 1
                    ElseIf INVInfo.ParamInfo(ipr).Size = 4 Then
                        dflt = -1
                    End If
                    If INVInfo.ParamInfo(ipr).ListRelationID.Length > 0 Then
                        For i = 0 To INVInfo.ParamInfo(ipr).ListRelationID.Length - 1
                            indx = GetParamInfoIndex(INVInfo.ParamInfo(ipr).ListRelationID(i))
                            If (INVInfo.ParamInfo(indx).UserValue = cmbIdx) And Not (dflt = INVInfo.ParamInfo(indx).UserValue) Then
                                CheckComboList_EX = True
                                Exit For
                            End If
                        Next i
                    End If
                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' ソフトロックの取得
    ''' </summary>
    ''' <param name="id"></param>
    ''' <param name="orw"></param>
    ''' <param name="osft"></param>
    ''' <remarks></remarks>
    Public Sub GetsoftlockCheck(ByVal id As String, ByRef orw As Boolean, ByRef osft As Integer)
        '##ソフトロックフラグの取得
        Dim ipr As Integer
        ' With no parameters loaded or an unknown id, orw and osft keep whatever values the caller
        ' passed in.
        If INVInfo.ParamInfo.Length > 0 Then
            ipr = GetParamInfoIndex(id)
            If ipr >= 0 Then
                ' orw takes the parameter's Write flag, and osft comes from the lock-check helper
                ' chosen below.
                orw = INVInfo.ParamInfo(ipr).Write
                ' When IsSpecifiedType reports true for the combined SJP1/WJC1 flags, the
                ' multi-target LockTargetMulti is checked by SFTCheckMultiSJP1; otherwise the
                ' single LockTarget goes to SFTCheck. Both receive the same SFTFlag and RTE.
                If mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) Then
                    osft = mFdtInterfaceImpl.SFTCheckMultiSJP1(INVInfo.ParamInfo(ipr).LockTargetMulti, INVInfo.ParamInfo(ipr).SFTFlag, INVInfo.ParamInfo(ipr).RTE)
                Else
                    osft = mFdtInterfaceImpl.SFTCheck(INVInfo.ParamInfo(ipr).LockTarget, INVInfo.ParamInfo(ipr).SFTFlag, INVInfo.ParamInfo(ipr).RTE)
                End If
            End If
        End If
    End Sub

    Public Function GetRelationProperty(ByVal id As String) As RelationalProperty
        ' An unknown ID yields Nothing instead of the exception that indexing the dictionary
        ' directly would raise.
        If relations.ContainsKey(id) Then Return relations(id)
        Return Nothing
    End Function

    ''' <summary>
    ''' デバイスからReadした値を画面表示単位の変換し、バイト列から数値を取り出す。
    ''' </summary>
    ''' <param name="dt">デバイスからReadした値</param>
    ''' <param name="sz">サイズ</param>
    ''' <param name="dec">表示単位:小数点位置</param>
    ''' <param name="odbl">出力した値</param>
    ''' <param name="endian">読込みエンディアン</param>
    ''' <returns>TRUE:成功 FALSE:失敗 bit5-FALSE読込み失敗 bit4-FALSE読込み失敗</returns>
    ''' <remarks></remarks>
    Public Function ChangeReadData(ByVal dt As String, ByVal sz As Integer, ByVal dec As Integer, ByRef odbl As Double, ByVal endian As Boolean) As Boolean

        ' dt holds two hex characters per byte. Only sizes 1, 2, 4 and 8 are decoded, any other
        ' size returns False, and odbl is assigned only on success.
        Dim tmp As Double
        Dim res() As Byte
        ReDim res(7)

        Try
            If IsNothing(dt) Then
                Return False
            End If
            'サイズが設定データと異なっていたら、エラー
            If sz * 2 > dt.Length Then
                Return False
            End If
            ' tmp is 10^dec, so raw 1234 with dec 2 gives 12.34.
            tmp = 10 ^ dec

            If sz = 1 Then
                ' Size 1 is always read unsigned, so "7B" gives 123, or 12.3 with dec 1. A non-hex
                ' pair makes CByte throw, which the Catch turns into False.
                res(0) = CByte("&H" + dt.Substring(0, 2))
                odbl = ByteToUInt8(res, 0) / tmp
                Return True
            End If

            If sz = 2 Then
                res(0) = CByte("&H" + dt.Substring(0, 2))
                res(1) = CByte("&H" + dt.Substring(2, 2))
                ' Sizes 2, 4 and 8 go through the signed converters using the caller's endian
                ' flag.
                odbl = ByteToInt16(res, 0, endian) / tmp
                Return True
            End If

            If sz = 4 Then
                res(0) = CByte("&H" + dt.Substring(0, 2))
                res(1) = CByte("&H" + dt.Substring(2, 2))
                res(2) = CByte("&H" + dt.Substring(4, 2))
                res(3) = CByte("&H" + dt.Substring(6, 2))
                odbl = ByteToInt32(res, 0, endian) / tmp
                Return True
            End If


            If sz = 8 Then
                res(0) = CByte("&H" + dt.Substring(0, 2))
                res(1) = CByte("&H" + dt.Substring(2, 2))
                res(2) = CByte("&H" + dt.Substring(4, 2))
                res(3) = CByte("&H" + dt.Substring(6, 2))
                res(4) = CByte("&H" + dt.Substring(8, 2))
                res(5) = CByte("&H" + dt.Substring(10, 2))
                res(6) = CByte("&H" + dt.Substring(12, 2))
                res(7) = CByte("&H" + dt.Substring(14, 2))
                odbl = ByteToInt64(res, 0, endian) / tmp
                Return True
            End If

            Return False

        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message + ex.StackTrace)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' デバイスからReadした値を画面表示単位の変換し、バイト列から数値を取り出す。
    ''' </summary>
    ''' <param name="id"></param>
    ''' <param name="rddt">デバイスからReadした値</param>
    ''' <param name="sz">サイズ</param>
    ''' <param name="odbl">出力した値</param>
    ''' <param name="endian">読込みエンディアン</param>
    ''' <returns>TRUE:成功 FALSE:失敗 bit5-FALSE読込み失敗 bit4-FALSE読込み失敗</returns>
    ''' <remarks></remarks>
    Public Function ChangeReadData(ByVal id As String, ByVal rddt As String, ByVal sz As Integer, ByRef odbl As Double, ByVal endian As Boolean) As Boolean
        ' Decodes using the parameter's own metadata rather than caller-supplied decimals. sc is
        ' 10^DecimalPlaces, a nonzero Scale becomes the calibration divisor mb, and lc is a fixed
        ' factor of 1. An unknown id or a too-short rddt throws and returns False, and only the
        ' message is traced.
        Try
            Dim kc As Integer
            Dim sc As Decimal
            Dim lc As Double ''等倍
            Dim mb As Double
            Dim ft As Double
            Dim v As Double
            Dim res() As Byte
            ReDim res(7)

            '小数点表示や、拡張、キャリブレーションの倍制の場合を考慮して
            kc = GetParamInfoIndex(id)
            sc = 10 ^ INVInfo.ParamInfo(kc).DecimalPlaces
            If Not INVInfo.ParamInfo(kc).Scale = 0 Then
                mb = INVInfo.ParamInfo(kc).Scale
            Else
                mb = 1
            End If
            lc = 1

            If sz = 1 Then
                ' For size 1, a one-character string is parsed as a single hex digit and stored
                ' without dividing by sc, so "9" gives 9 whatever DecimalPlaces is. Two characters
                ' give a byte scaled by sc, read signed when MinValue is negative.
                If rddt.Length = 1 Then
                    res(0) = CByte("&H" & rddt.Substring(0, 1))
                    v = ByteToUInt8(res, 0)
                Else
                    res(0) = CByte("&H" & rddt.Substring(0, 2))
                    If INVInfo.ParamInfo(kc).MinValue < 0 Then
                        v = ByteToInt8(res, 0) * lc / sc
                    Else
                        v = ByteToUInt8(res, 0) * lc / sc
                    End If
                End If
            ElseIf sz = 2 Then
                res(0) = CByte("&H" & rddt.Substring(0, 2))
                res(1) = CByte("&H" & rddt.Substring(2, 2))
                ' Signed decoding is chosen when MinValue is below zero or ChangePointValue is
                ' nonzero, otherwise unsigned. ChangePointValue is passed to either converter.
                If INVInfo.ParamInfo(kc).MinValue < 0 Or Not INVInfo.ParamInfo(kc).ChangePointValue = 0 Then
                    v = ByteToInt16(res, 0, endian, INVInfo.ParamInfo(kc).ChangePointValue) * lc / sc
                Else
                    v = ByteToUInt16(res, 0, endian, INVInfo.ParamInfo(kc).ChangePointValue) * lc / sc
                End If
            ElseIf sz = 4 Then
                res(0) = CByte("&H" & rddt.Substring(0, 2))
                res(1) = CByte("&H" & rddt.Substring(2, 2))
                res(2) = CByte("&H" & rddt.Substring(4, 2))
                res(3) = CByte("&H" & rddt.Substring(6, 2))
                If INVInfo.ParamInfo(kc).MinValue < 0 Or Not INVInfo.ParamInfo(kc).ChangePointValue = 0 Then
                    v = ByteToInt32(res, 0, endian, INVInfo.ParamInfo(kc).ChangePointValue) * lc / sc
                Else
                    v = ByteToUInt32(res, 0, endian, INVInfo.ParamInfo(kc).ChangePointValue) * lc / sc
                End If
            ElseIf sz = 8 Then
                res(0) = CByte("&H" & rddt.Substring(0, 2))
                res(1) = CByte("&H" & rddt.Substring(2, 2))
                res(2) = CByte("&H" & rddt.Substring(4, 2))
                res(3) = CByte("&H" & rddt.Substring(6, 2))
                res(4) = CByte("&H" & rddt.Substring(8, 2))
                res(5) = CByte("&H" & rddt.Substring(10, 2))
                res(6) = CByte("&H" & rddt.Substring(12, 2))
                res(7) = CByte("&H" & rddt.Substring(14, 2))
                If INVInfo.ParamInfo(kc).MinValue < 0 Or Not INVInfo.ParamInfo(kc).ChangePointValue = 0 Then
                    v = ByteToInt64(res, 0, endian, INVInfo.ParamInfo(kc).ChangePointValue) * lc / sc
                Else
                    v = ByteToUInt64(res, 0, endian, INVInfo.ParamInfo(kc).ChangePointValue) * lc / sc
                End If
            Else
                ' Sizes other than 1, 2, 4 and 8 return False and leave odbl unchanged.
                Return False
            End If

            '### キャリブレーション処理
            If Not (mb = 1) Then
                ft = v * sc
                ft = ft / mb
                v = Fix(ft)

                '### キャリブレーション処理(=<メモリマップ直前>)
                v = v / sc
            End If

            odbl = v
            Return True

        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' デバイスからReadした値を画面表示単位の変換し、バイト列から数値を取り出す。
    ''' </summary>
    ''' <param name="id"></param>
    ''' <param name="rddt">デバイスからReadした値</param>
    ''' <param name="sz">サイズ</param>
    ''' <param name="odbl">出力した値</param>
    ''' <param name="endian">読込みエンディアン</param>
    ''' <returns>TRUE:成功 FALSE:失敗 bit5-FALSE読込み失敗 bit4-FALSE読込み失敗</returns>
    ''' <remarks></remarks>
    Public Function ChangeReadData_EX(ByVal id As String, ByVal rddt As String, ByVal sz As Integer, ByRef odbl As Double, ByVal endian As Boolean) As Boolean
        ' Same decoding and calibration as the id-based ChangeReadData, step for step; on failure
        ' the trace also includes the stack trace.
        Try
            Dim kc As Integer
            Dim sc As Decimal
            Dim lc As Double ''等倍
            Dim mb As Double
            Dim ft As Double
            Dim v As Double
            Dim res() As Byte
            ReDim res(7)

            '小数点表示や、拡張、キャリブレーションの倍制の場合を考慮して
            kc = GetParamInfoIndex(id)
            sc = 10 ^ INVInfo.ParamInfo(kc).DecimalPlaces
            If Not INVInfo.ParamInfo(kc).Scale = 0 Then
                mb = INVInfo.ParamInfo(kc).Scale
            Else
                mb = 1
            End If
            lc = 1

            If sz = 1 Then
                If rddt.Length = 1 Then
                    ' As in ChangeReadData, a single hex digit is taken raw without dividing by
                    ' sc.
                    res(0) = CByte("&H" + rddt.Substring(0, 1))
                    v = ByteToUInt8(res, 0)
                Else
                    res(0) = CByte("&H" + rddt.Substring(0, 2))
                    If INVInfo.ParamInfo(kc).MinValue < 0 Then
                        v = ByteToInt8(res, 0) * lc / sc
                    Else
                        v = ByteToUInt8(res, 0) * lc / sc
                    End If
                End If
            ElseIf sz = 2 Then
                res(0) = CByte("&H" + rddt.Substring(0, 2))
                res(1) = CByte("&H" + rddt.Substring(2, 2))
                If INVInfo.ParamInfo(kc).MinValue < 0 Or Not INVInfo.ParamInfo(kc).ChangePointValue = 0 Then
                    v = ByteToInt16(res, 0, endian, INVInfo.ParamInfo(kc).ChangePointValue) * lc / sc
                Else
                    v = ByteToUInt16(res, 0, endian, INVInfo.ParamInfo(kc).ChangePointValue) * lc / sc
                End If
            ElseIf sz = 4 Then
                res(0) = CByte("&H" + rddt.Substring(0, 2))
                res(1) = CByte("&H" + rddt.Substring(2, 2))
                res(2) = CByte("&H" + rddt.Substring(4, 2))
                res(3) = CByte("&H" + rddt.Substring(6, 2))
                If INVInfo.ParamInfo(kc).MinValue < 0 Or Not INVInfo.ParamInfo(kc).ChangePointValue = 0 Then
                    v = ByteToInt32(res, 0, endian, INVInfo.ParamInfo(kc).ChangePointValue) * lc / sc
                Else
                    v = ByteToUInt32(res, 0, endian, INVInfo.ParamInfo(kc).ChangePointValue) * lc / sc
                End If
            ElseIf sz = 8 Then
                res(0) = CByte("&H" + rddt.Substring(0, 2))
                res(1) = CByte("&H" + rddt.Substring(2, 2))
                res(2) = CByte("&H" + rddt.Substring(4, 2))
                res(3) = CByte("&H" + rddt.Substring(6, 2))
                res(4) = CByte("&H" + rddt.Substring(8, 2))
                res(5) = CByte("&H" + rddt.Substring(10, 2))
                res(6) = CByte("&H" + rddt.Substring(12, 2))
                res(7) = CByte("&H" + rddt.Substring(14, 2))
                If INVInfo.ParamInfo(kc).MinValue < 0 Or Not INVInfo.ParamInfo(kc).ChangePointValue = 0 Then
                    v = ByteToInt64(res, 0, endian, INVInfo.ParamInfo(kc).ChangePointValue) * lc / sc
                Else
                    v = ByteToUInt64(res, 0, endian, INVInfo.ParamInfo(kc).ChangePointValue) * lc / sc
                End If
            Else
                Return False
            End If

            '### キャリブレーション処理
            If Not (mb = 1) Then
                ' Same calibration: v goes back to raw units, is divided by Scale, truncated by
                ' Fix and scaled down again.
                ft = v * sc
                ft = ft / mb
                v = Fix(ft)

                '### キャリブレーション処理(=<メモリマップ直前>)
                v = v / sc
            End If

            odbl = v
            Return True

        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message + ex.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 画面入力した値をデバイスに書込むための変換をする。
    ''' </summary>
    ''' <param name="dbl">画面入力した値</param>
    ''' <param name="sz">サイズ</param>
    ''' <param name="dec">小数点</param>
    ''' <param name="min">最小値</param>
    ''' <param name="max">最大値</param>
    ''' <param name="owtdt">デバイスに書込む値</param>
    ''' <param name="endian">書込みエンディアン</param>
    ''' <returns>TRUE 成功 FALSE 失敗</returns>
    ''' <remarks></remarks>
    Public Function ChangeWriteData(ByVal dbl As Double, ByVal sz As Integer, ByVal dec As Integer, ByVal min As Double, ByVal max As Double, ByRef owtdt() As Byte, ByVal endian As Boolean) As Boolean

        ' The inverse direction of ChangeReadData: the screen value is multiplied by 10^dec and
        ' made whole by CLng before being packed, so 12.34 with dec 2 gives 1234.
        Dim tmp As Double
        Dim tdbl As Double

        Try
            tmp = 10 ^ dec
            ' CLng rounds half to even, so 2.5 raw units become 2 and 3.5 become 4. A value
            ' outside Long range throws OverflowException, which is caught and reported as False.
            tdbl = dbl * tmp
            ' owtdt is cleared first, so an unsupported size returns False with owtdt set to
            ' Nothing.
            owtdt = Nothing

            If sz = 1 Then
                ReDim owtdt(0)
                ' Size 1 gets a one-byte array and is always packed with endian True, whatever
                ' flag the caller passed.
                Int16ToByte(CLng(tdbl), owtdt, True, 0)
            ElseIf sz = 2 Then
                Int16ToByte(CLng(tdbl), owtdt, endian, 0)
            ElseIf sz = 4 Then
                Int32ToByte(CLng(tdbl), owtdt, endian, 0)
            ElseIf sz = 8 Then
                Int64ToByte(CLng(tdbl), owtdt, endian, 0)
            Else
                Return False
            End If

            Return True

        Catch ex As Exception
            ' Any conversion error is traced with its stack trace and reported as False.
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message + ex.StackTrace)
            Return False
        End Try
    End Function

#End Region '  関数

End Class
