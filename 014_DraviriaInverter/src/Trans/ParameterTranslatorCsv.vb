' Translates inverter parameters from a source description to a destination one through a
' translation table. For the SJP1 type it also runs special conversions by reflection. MargedCsv
' builds the working list of parameter IDs. SpecialConvert walks the raw table items at one
' priority level and passes each one to SpecialConvertOneParameter. That method invokes a named
' method on a SpecialConvertSJP1 instance and turns its ConvertResult entries back into table
' items. Shared state lives in base-class fields: the table, the merged list (an entry is dropped
' once a conversion produces it) and the dictionary of converted destination parameters.
Imports Draviria.MotorProgrammingInfo
Imports Draviria.Inverter.Server

Namespace Trans
    <System.Runtime.InteropServices.ComVisible(False)> _
    Friend Class ParameterTranslatorCsv : Inherits BaseParameterTranslator

        'CSV Transレコード数
        Friend Const TransTableCount As Integer = 13

        Protected mAnotherDevice As AnotherDeviceCsv
        ''' <summary>
        ''' Passes TransTableCount to the base constructor along with both parameter sets. It then
        ''' keeps the interface and its container, which are later used to report range errors.
        ''' </summary>
        Friend Sub New(ByVal fdtInterface As FdtInterfaceImpl, ByVal source As INVInfoClass, _
                       ByVal destination As INVInfoClass, ByVal anotherdevice As AnotherDeviceCsv)
            MyBase.New(fdtInterface, source, destination, TransTableCount)
            mAnotherDevice = anotherdevice
            mFdtInterfaceImpl = fdtInterface
            mDtmEvents = mFdtInterfaceImpl.FdtContainer
        End Sub

        ''' <summary>
        ''' 従来機種の全パラメータリストを作成する
        ''' </summary>
        ''' <remarks></remarks>
        Friend Sub MargedCsv()
            ' Every source parameter ID starts in the list. MargedCsv creates a new list each
            ' time, so calling it after conversions would bring back entries those conversions
            ' removed.
            mMergedParameterList = New List(Of String)(mSrcParameter.Parameters.Keys)

            Dim key As String
            Dim trans As List(Of String)
            For Each key In mDstParameter.Parameters.Keys
                trans = mTransTable.GetSrcParamIDList(key)
                ' A destination ID that no source parameter maps to is still added, so every
                ' destination-only parameter appears once after the source IDs.
                If trans.Count = 0 Then
                    mMergedParameterList.Add(key)
                End If
            Next
            ' The literal "dummy" is always the last entry, even when both parameter sets are
            ' empty.
            mMergedParameterList.Add("dummy")
        End Sub

        ''' <summary>
        ''' Converts the destination parameters whose relation level equals priority. Loop members
        ''' that are not yet converted are converted first. Each converted parameter is recorded in
        ''' mConvertedParameters with its destination index. It returns False only for an invalid
        ''' table; it returns True even when the type is not SJP1 and nothing was converted.
        ''' </summary>
        Friend Function SpecialConvert(ByVal priority As Integer, ByRef referdSrcParams As Dictionary(Of String, Integer), ByVal flagEnableConvertDutyMode As Boolean) As Boolean

            If Not mTransTable.Valid Then
                Return False
            End If

            If mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1) Then
                Dim SpecialCsv As New SpecialConvertSJP1(mSrcParameter, mDstParameter)
                ' One SpecialConvertSJP1 instance serves every item in this pass, so its
                ' ConvertResult must be emptied after each use.
                Dim transItems As List(Of TransItem) = mTransTable.GetTransItemRaw()
                Dim paramlevel As INVInfoClass.RelationalProperty
                Dim depenedParams As List(Of String)

                Dim funcArg As String = ""
                Dim func As String = ""
                For Each item As TransItem In transItems

                    paramlevel = mDstParameter.GetRelationProperty(item.ParID2)
                    ' A destination ID with no relation property has no level, so it can never
                    ' match priority and is skipped.
                    If paramlevel Is Nothing Then
                        Continue For
                    End If

                    If paramlevel.MyLevel = priority Then
                        ' Region, capacity and voltage are excluded from this per-level pass.
                        If (item.ParID2 = mTranslatedInvRegionID) Or (item.ParID2 = mTranslatedInvCapacityID) Or _
                            (item.ParID2 = mTranslatedInvVoltageID) Then
                            Continue For
                        End If

                        ' When duty-mode conversion is off, only the first ModeSelect entry is
                        ' skipped. A Nothing or empty ModeSelect skips nothing.
                        If Not flagEnableConvertDutyMode Then
                            If Not IsNothing(mDstParameter.INVInfo.ModeSelect) AndAlso mDstParameter.INVInfo.ModeSelect.Length > 0 _
                                AndAlso item.ParID2 = mDstParameter.INVInfo.ModeSelect(0) Then
                                Continue For
                            End If
                        End If

                        depenedParams = mDstParameter.GetLoopMembers(item.ParID2)

                        For Each param As String In depenedParams
                            ' Dependencies are converted forced, with no limit check and no
                            ' referenced-parameter tracking. A member with no table methods falls
                            ' back to DefaultConvertOneParameter.
                            If Not mConvertedParameters.ContainsKey(param) Then
                                Dim dependedItem As IList(Of TransItem) = mTransTable.GetTransMethodsRaw(param)
                                If Not dependedItem Is Nothing AndAlso dependedItem.Count > 0 Then
                                    For Each dependedTrans As TransItem In dependedItem
                                        SpecialConvertOneParameter(SpecialCsv, dependedTrans, Nothing, True)
                                    Next
                                Else
                                    DefaultConvertOneParameter(param, True)
                                End If
                            End If
                        Next

                        ' The return value is ignored. Only the item itself passes referdSrcParams
                        ' and runs with range limits applied.
                        SpecialConvertOneParameter(SpecialCsv, item, referdSrcParams, False)

                        ' The check stops a duplicate key when the ID was already recorded.
                        ' String.Copy makes the key a separate string instance.
                        If Not mConvertedParameters.ContainsKey(item.ParID2) Then
                            mConvertedParameters.Add(String.Copy(item.ParID2), mDstParameter.GetParamInfoIndex(item.ParID2))
                        End If

                    End If

                Next

            End If

            Return True

        End Function

        ''' <summary>
        ''' The return type is not declared, so it returns Object. Script items return False and
        ''' named-function items return True. An item whose Func is "*" returns False without
        ''' calling anything.
        ''' </summary>
        Friend Function SpecialConvertOneParameter(ByVal mConvertSJP1 As SpecialConvertSJP1, ByVal item As TransItem, ByRef referdSrcParams As Dictionary(Of String, Integer), _
                                                    ByVal forceToNoLimitFlag As Boolean)
            Dim sourceType As Type
            Dim funcArg As String = ""
            Dim func As String = ""
            Dim nativearg() As String
            Dim convertType As Type
            Dim convertMethodInfo As Reflection.MethodInfo
            Dim nativeMethodInfo As Reflection.MethodInfo

            If item.Method = TransItem.MethodType.Script Then
                'スクリプト記述
                Dim result As Boolean
                convertType = mConvertSJP1.GetType
                ' Only a public method taking a single String() matches. If none is found, the
                ' Invoke is skipped, but the removal and result handling below still run on
                ' whatever ConvertResult holds.
                convertMethodInfo = convertType.GetMethod(item.Func, New Type() {GetType(String())})
                ' Script methods always get three elements, in this order: source ID, destination
                ' ID and the raw FuncArg.
                nativearg = {item.ParID1, item.ParID2, item.FuncArg}
                If Not convertMethodInfo Is Nothing Then
                    result = convertMethodInfo.Invoke(mConvertSJP1, New Object() {nativearg})
                End If


                'この変換前パラメータを参照する従を残りテーブルから削除する。
                ' 単独で変換した場合は実行されない
                If Not forceToNoLimitFlag Then
                    ' A forced dependency conversion leaves the table as it is. A normal
                    ' conversion removes the entries for this source/destination pair.
                    mTransTable.RemoveByIDs(item.ParID1, item.ParID2)
                End If

                '-----------------------------------------------------------------------------------------------------
                '変換結果確認
                Dim convertResultItem As TransItem
                Dim convertValue As Double
                Dim dstParIndex As Integer
                ' Each ConvertResult key becomes a table item whose fixed value is the result
                ' string.
                For Each resultsrc As String In mConvertSJP1.ConvertResult.Keys
                    convertResultItem = New TransItem
                    convertResultItem.ParID1 = resultsrc
                    convertResultItem.ParID2 = item.ParID1 '辻褄合わせ(先に操作対象が来る)
                    convertResultItem.FixVal2 = mConvertSJP1.ConvertResult(resultsrc)
                    'Get parameter range ex)min / max / def value
                    convertValue = 0
                    ' Range checking happens only when the result parses as an invariant-culture
                    ' number. A non-numeric result skips the check and any error message, but it
                    ' is still added below.
                    If Double.TryParse(convertResultItem.FixVal2, Globalization.NumberStyles.Number, _
                                       Globalization.CultureInfo.InvariantCulture, convertValue) = True Then
                        'Get destination parameter information
                        dstParIndex = mDstParameter.GetParamInfoIndex(item.ParID2)
                        Dim errormsg As String = String.Empty
                        'Check a range of parameter
                        If dstParIndex <> -1 Then
                            mDstParameter.GetDefValue_EX(dstParIndex, mDstParameter.INVInfo.ParamInfo(dstParIndex).DefValue)
                            mDstParameter.GetMinValue_EX(dstParIndex, mDstParameter.INVInfo.ParamInfo(dstParIndex).DefValue)
                            mDstParameter.GetMaxValue_EX(dstParIndex, mDstParameter.INVInfo.ParamInfo(dstParIndex).DefValue)
                            If Not mDstParameter.INVInfo.ParamInfo(dstParIndex).ValidateValue(convertValue) Then
                                'Set conversion method in case of overrange
                                Dim limitType As TransItem.LimitType
                                ' A forced call always treats the value as NoLimit, which reports
                                ' nothing and keeps the value.
                                If forceToNoLimitFlag Then
                                    limitType = TransItem.LimitType.NoLimit
                                Else
                                    limitType = item.Limit

                                End If
                                Select Case limitType
                                    Case TransItem.LimitType.NoLimit
                                        If forceToNoLimitFlag Then

                                        Else
                                            errormsg = String.Format(My.Resources.Strings.ParametorTranslatorOutOfRangeA, item.ParID1, item.ParID2)
                                        End If
                                    ' Limit clamps both the stored result and UserValue. For
                                    ' example, with Min 0 and Max 400, a value of 450 becomes
                                    ' "400" and message B is sent.
                                    Case TransItem.LimitType.Limit
                                        errormsg = String.Format(My.Resources.Strings.ParametorTranslatorOutOfRangeB, item.ParID1, item.ParID2)
                                        If convertValue < mDstParameter.INVInfo.ParamInfo(dstParIndex).MinValue Then

                                            convertResultItem.FixVal2 = mDstParameter.INVInfo.ParamInfo(dstParIndex).MinValue.ToString
                                            mDstParameter.INVInfo.ParamInfo(dstParIndex).UserValue = mDstParameter.INVInfo.ParamInfo(dstParIndex).MinValue
                                        End If
                                        If convertValue > mDstParameter.INVInfo.ParamInfo(dstParIndex).MaxValue Then

                                            convertResultItem.FixVal2 = mDstParameter.INVInfo.ParamInfo(dstParIndex).MaxValue.ToString
                                            mDstParameter.INVInfo.ParamInfo(dstParIndex).UserValue = mDstParameter.INVInfo.ParamInfo(dstParIndex).MaxValue
                                        End If
                                    ' SetDefault replaces the value with DefValue whichever bound
                                    ' was crossed.
                                    Case TransItem.LimitType.SetDefault
                                        errormsg = String.Format(My.Resources.Strings.ParametorTranslatorOutOfRangeC, item.ParID1, item.ParID2)
                                        convertResultItem.FixVal2 = mDstParameter.INVInfo.ParamInfo(dstParIndex).DefValue.ToString
                                        mDstParameter.INVInfo.ParamInfo(dstParIndex).UserValue = mDstParameter.INVInfo.ParamInfo(dstParIndex).DefValue
                                    ' Any other limit type only reports message A and keeps the
                                    ' out-of-range value.
                                    Case Else
                                        errormsg = String.Format(My.Resources.Strings.ParametorTranslatorOutOfRangeA, item.ParID1, item.ParID2)
                                End Select
                            End If
                        End If
                        ' The message is sent only when both the interface and its container are
                        ' present. Otherwise it is dropped silently.
                        If Not errormsg = String.Empty Then
                            If Not mFdtInterfaceImpl Is Nothing Then
                                If Not mDtmEvents Is Nothing Then
                                    mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, errormsg)
                                End If
                            End If
                        End If
                    End If

                    ' Result items are added to the table only in normal calls, matching the
                    ' removal above.
                    If Not forceToNoLimitFlag Then
                        mTransTable.AddTransItem(convertResultItem)
                    End If

                    'transfer reffered parameter
                    If Not referdSrcParams Is Nothing Then
                        ' The dictionary value is the Boolean True converted to Integer, which is
                        ' -1 in Visual Basic. Only IDs that exist in the source set are recorded.
                        If Not referdSrcParams.ContainsKey(item.ParID1) And SourceParameter.Parameters.ContainsKey(item.ParID1) Then
                            referdSrcParams.Add(item.ParID1, SourceParameter.Parameters.ContainsKey(item.ParID1))
                        End If
                    End If

                    ' Extended-source items are added to the table even in forced calls, each
                    ' carrying the same result value as resultsrc.
                    If Not String.IsNullOrEmpty(resultsrc) Then
                        For Each extendEntry As KeyValuePair(Of String, String) In mConvertSJP1.ExtendSourceParameters
                            Dim extItem As New TransItem
                            extItem.ParID1 = resultsrc
                            extItem.ParID2 = extendEntry.Key
                            extItem.FixVal2 = mConvertSJP1.ConvertResult(resultsrc)
                            mTransTable.AddTransItem(extItem)
                            'transfer reffered parameter
                            If Not referdSrcParams Is Nothing Then
                                If Not referdSrcParams.ContainsKey(extItem.ParID2) And SourceParameter.Parameters.ContainsKey(extItem.ParID2) Then
                                    referdSrcParams.Add(extItem.ParID2, SourceParameter.Parameters.ContainsKey(extItem.ParID2))
                                End If
                            End If
                        Next
                    End If

                    ' A produced ID leaves the merged list.
                    If mMergedParameterList.Contains(resultsrc) Then
                        mMergedParameterList.Remove(resultsrc)
                    End If
                Next
                ' Clearing is required because the same instance is reused for the next item.
                ' Without it, old results would be added again.
                mConvertSJP1.ConvertResult.Clear()
                Return False

            Else
                If item.Func.Equals("*") Then
                    'throw next
                    Return False
                End If
                func = item.Func
                ' A Nothing FuncArg leaves funcArg as "", which takes the String() path below.
                If item.FuncArg Is Nothing Then
                Else
                    funcArg = item.FuncArg
                End If
                sourceType = mConvertSJP1.GetType
                Dim result As Boolean
                ' "*" selects the parameterless overload, which gets no arguments.
                If funcArg = "*" Then
                    nativeMethodInfo = sourceType.GetMethod(func, Type.EmptyTypes)
                    If Not nativeMethodInfo Is Nothing Then
                        result = nativeMethodInfo.Invoke(mConvertSJP1, Nothing)
                    End If

                Else
                    nativeMethodInfo = sourceType.GetMethod(func, New Type() {GetType(String())})
                    ' For example, "A,B" becomes {"A","B"}. An empty funcArg becomes a one-element
                    ' array holding "".
                    Dim methodarg() As String = funcArg.Split(","c)
                    If Not nativeMethodInfo Is Nothing Then
                        result = nativeMethodInfo.Invoke(mConvertSJP1, New Object() {methodarg})
                    End If

                End If

                '変換結果確認
                Dim convertResultItem As TransItem
                ' Unlike the script path, these results get no range check or referenced-parameter
                ' tracking. They are added whether or not the call is forced.
                For Each resultsrc As String In mConvertSJP1.ConvertResult.Keys
                    convertResultItem = New TransItem
                    convertResultItem.ParID1 = resultsrc
                    convertResultItem.ParID2 = item.ParID1
                    convertResultItem.FixVal2 = mConvertSJP1.ConvertResult(resultsrc)
                    mTransTable.AddTransItem(convertResultItem)
                    If mMergedParameterList.Contains(resultsrc) Then
                        mMergedParameterList.Remove(resultsrc)
                    End If
                Next
                mConvertSJP1.ConvertResult.Clear()
                Return True
            End If
        End Function



    End Class
End Namespace
