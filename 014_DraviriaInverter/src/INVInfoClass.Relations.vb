' Builds a dependency graph over the inverter parameter table, finds reference loops, upstream and
' downstream sets and priority levels, and uses them to order parameters. It also runs conversion
' filters by name through reflection, including a paired forward and reverse PID display
' conversion. The fields relations, tracePath and topPriorityLevel are shared by the graph
' methods, which depend on one another's results. InitRelationalData must fill relations first.
' TraceRelationLoop must then fill DefRefedFrom, which TraceRelationAffecting reads. Levels and
' loop ids must be set before SortOrderByPriority or ClassifyByPriority run.
Imports System.IO
Imports System.Reflection
Imports System.Xml.Serialization
Imports System.Text
Imports Draviria.DeviceSchema.V47

Partial Public Class INVInfoClass

    ''' <summary>
    ''' Creates one RelationalProperty per entry of INVInfo.ParamInfo, keyed by Identifier, and
    ''' fills its DefRefTo with the identifiers of other parameters it depends on. A duplicate
    ''' Identifier makes Dictionary.Add throw, so identifiers must be unique. The array position
    ''' given to each node is later used to index INVInfo.ParamInfo and to build sort keys.
    ''' </summary>
    Private Sub InitRelationalData()
        relations = New Dictionary(Of String, RelationalProperty)
        Dim params As ParamInfoTbl() = INVInfo.ParamInfo
        For index As Integer = 0 To params.Length - 1
            '引数index ここで欲しいのは素のindex

            Dim node As New RelationalProperty(params(index), index)

            '最大値面チェック
            If IsNothing(params(index).MaxConditionPart) = False Then
                ' Each condition part is read as "Name.Member"; only the text before the first dot
                ' is a candidate dependency, and only when GetParamInfoIndex finds it. For
                ' example, "Unit.Value" adds "Unit" once.
                For Each partsEle As ConditionPartsTbl In params(index).MaxConditionPart
                    For Each part As String In partsEle.parts
                        If String.IsNullOrEmpty(part) Then
                            Continue For
                        End If

                        Dim elements As String() = part.Split(".")
                        If elements.Length >= 1 Then
                            Dim targetIndex = GetParamInfoIndex(elements(0))
                            If targetIndex >= 0 Then
                                If node.DefRefTo.Contains(elements(0)) = False Then
                                    node.DefRefTo.Add(elements(0))
                                End If
                            End If
                        End If
                    Next
                Next
            End If

            '最小値面チェック
            If IsNothing(params(index).MinConditionPart) = False Then
                For Each partsEle As ConditionPartsTbl In params(index).MinConditionPart
                    For Each part As String In partsEle.parts
                        If String.IsNullOrEmpty(part) Then
                            Continue For
                        End If

                        Dim elements As String() = part.Split(".")
                        If elements.Length >= 1 Then
                            Dim targetIndex = GetParamInfoIndex(elements(0))
                            If targetIndex >= 0 Then
                                If node.DefRefTo.Contains(elements(0)) = False Then
                                    node.DefRefTo.Add(elements(0))
                                End If
                            End If
                        End If
                    Next
                Next
            End If

            ' Relation IDs are added without a GetParamInfoIndex check. Later tracing indexes
            ' relations with every DefRefTo entry, so these must be real identifiers.
            If IsNothing(params(index).ListRelationID) = False Then
                For Each relationId In params(index).ListRelationID
                    If node.DefRefTo.Contains(relationId) = False Then
                        node.DefRefTo.Add(relationId)
                    End If
                Next
            End If

            ' The node is already in the dictionary here. The conversion bindings below are still
            ' added to the same node's DefRefTo.
            relations.Add(params(index).Identifier, node)

            If IsNothing(params(index).EditValueConvertion) = False Then
                ' The comma list holds a method name followed by its arguments. Only elements that
                ' resolve to a parameter index become dependencies, so the method name and literal
                ' arguments are filtered out.
                Dim dataBindings As String() = params(index).EditValueConvertion.Split(",")
                'dataBindings(0) == "Unit[~].Value"
                For Each dataBinding In dataBindings
                    If String.IsNullOrEmpty(dataBinding) Then
                        Continue For
                    End If
                    Dim targetIndex As Integer = GetParamInfoIndex(dataBinding)
                    If targetIndex >= 0 Then
                        If node.DefRefTo.Contains(dataBinding) = False Then
                            node.DefRefTo.Add(dataBinding)
                        End If
                    End If
                Next
            End If
            If IsNothing(params(index).InvValueConvertion) = False Then
                Dim monitorBindings As String() = params(index).InvValueConvertion.Split(",")
                'monitorBindings(0) == "Monitor[~].Value"
                For Each monitorBinding In monitorBindings
                    If String.IsNullOrEmpty(monitorBinding) Then
                        Continue For
                    End If
                    Dim targetIndex As Integer = GetParamInfoIndex(monitorBinding)
                    If targetIndex >= 0 Then
                        If node.DefRefTo.Contains(monitorBinding) = False Then
                            node.DefRefTo.Add(monitorBinding)
                        End If
                    End If
                Next
            End If

            If IsNothing(params(index).UnitConditionPart) = False Then
                For Each partsEle As ConditionPartsTbl In params(index).UnitConditionPart
                    For Each part As String In partsEle.parts
                        If String.IsNullOrEmpty(part) Then
                            Continue For
                        End If

                        Dim elements As String() = part.Split(".")
                        If elements.Length >= 1 Then
                            Dim targetIndex = GetParamInfoIndex(elements(0))
                            If targetIndex >= 0 Then
                                If node.DefRefTo.Contains(elements(0)) = False Then
                                    node.DefRefTo.Add(elements(0))
                                End If
                            End If
                        End If
                    Next
                Next
            End If

            If IsNothing(params(index).DecimalPlacesConditionPart) = False Then
                For Each partsEle As ConditionPartsTbl In params(index).DecimalPlacesConditionPart
                    For Each part As String In partsEle.parts
                        If String.IsNullOrEmpty(part) Then
                            Continue For
                        End If

                        Dim elements As String() = part.Split(".")
                        If elements.Length >= 1 Then
                            Dim targetIndex = GetParamInfoIndex(elements(0))
                            If targetIndex >= 0 Then
                                If node.DefRefTo.Contains(elements(0)) = False Then
                                    node.DefRefTo.Add(elements(0))
                                End If
                            End If
                        End If
                    Next
                Next
            End If
            If IsNothing(params(index).DisplayDecimalPlacesConditionPart) = False Then
                For Each partsEle As ConditionPartsTbl In params(index).DisplayDecimalPlacesConditionPart
                    For Each part As String In partsEle.parts
                        If String.IsNullOrEmpty(part) Then
                            Continue For
                        End If

                        Dim elements As String() = part.Split(".")
                        If elements.Length >= 1 Then
                            Dim targetIndex = GetParamInfoIndex(elements(0))
                            If targetIndex >= 0 Then
                                If node.DefRefTo.Contains(elements(0)) = False Then
                                    node.DefRefTo.Add(elements(0))
                                End If
                            End If
                        End If
                    Next
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Depth-first walk along DefRefTo that records reverse edges, marks loops and gathers every
    ''' transitively referenced name into UpperMembers. A node already checked is skipped unless it
    ''' is in a loop, so loop members are walked again from each entry point.
    ''' </summary>
    Private Sub TraceRelationLoop(ByVal prop As RelationalProperty)

        If prop.UpChecked = True And prop.IsLoop = False Then
            Exit Sub
        End If

        ' tracePath holds the current chain of callers; a target already on it means the chain
        ' closes a loop.
        tracePath.Push(prop)

        'DefRefTo.Value
        For Each name As String In prop.DefRefTo
            ' A self-reference is ignored, so it is neither a loop nor its own upper member.
            If name = prop.MyName Then
                Continue For
            End If

            ' Throws KeyNotFoundException if the name is not a known identifier.
            Dim target As RelationalProperty = relations(name)
            'DefRefedFromに自分を追加しておく
            If target.DefRefedFrom.Contains(prop.MyName) = False Then
                target.DefRefedFrom.Add(prop.MyName)
            End If

            If tracePath.Contains(target) Then
                'ループあり
                Dim loopNames As IList(Of String) = prop.LoopMembers

                ' A Stack enumerates from the most recently pushed item. The walk therefore marks
                ' prop, then its callers, down to the target whose name closed the cycle, and
                ' stops there. For the chain A→B→C→A it marks C, B and A.
                For Each pitem In tracePath
                    pitem.IsLoop = True
                    pitem.LoopMembers = loopNames

                    If loopNames.Contains(pitem.MyName) = False Then
                        loopNames.Add(pitem.MyName)
                    End If

                    If pitem.MyName = name Then
                        Exit For
                    End If
                Next
            Else
                ' The target is recursed into before its UpperMembers are merged, so its own
                ' upstream set is complete at that point.
                If target.UpChecked = False Then
                    TraceRelationLoop(target)
                End If

                If prop.UpperMembers.Contains(target.MyName) = False Then
                    prop.UpperMembers.Add(target.MyName)
                End If

                For Each upperName In target.UpperMembers
                    ' A target that already lists prop upstream would make prop its own upper
                    ' member, so that name is skipped.
                    If upperName = prop.MyName Then
                        'ループとなるのでアップストリームから削除
                        Continue For
                    End If
                    If prop.UpperMembers.Contains(upperName) = False Then
                        prop.UpperMembers.Add(upperName)
                    End If
                Next
            End If
        Next

        ' prop is popped and flagged only after all its targets are done, which keeps tracePath
        ' equal to the active recursion chain.
        tracePath.Pop()
        prop.UpChecked = True
    End Sub

    ''' <summary>
    ''' Mirror of TraceRelationLoop over the reverse edges, filling LowerMembers with every
    ''' parameter that directly or indirectly depends on prop. Cycles are not marked here; a target
    ''' already on the path is simply not followed.
    ''' </summary>
    Private Sub TraceRelationAffecting(ByVal prop As RelationalProperty)

        If prop.DownChecked = True And prop.IsLoop = False Then
            Exit Sub
        End If

        tracePath.Push(prop)

        'DefRefedFrom.Value
        For Each name As String In prop.DefRefedFrom
            Dim target As RelationalProperty = relations(name)
            If tracePath.Contains(target) Then
                'ループのため無視
            Else
                If target.DownChecked = False Then
                    TraceRelationAffecting(target)
                End If

                If prop.LowerMembers.Contains(target.MyName) = False Then
                    prop.LowerMembers.Add(target.MyName)
                End If

                ' Merging the target's completed downstream set makes LowerMembers transitive;
                ' prop's own name is left out so a loop does not list itself.
                For Each lowerName In target.LowerMembers
                    If lowerName = prop.MyName Then
                        'ループ内のメンバは除外
                        Continue For
                    End If
                    If prop.LowerMembers.Contains(lowerName) = False Then
                        prop.LowerMembers.Add(lowerName)
                    End If
                Next
            End If
        Next

        tracePath.Pop()
        prop.DownChecked = True
    End Sub


    ''' <summary>
    ''' Pushes levels down the references so that a referenced parameter sits at least one level
    ''' above whoever refers to it, and records the highest level seen. Starting at A at level 0
    ''' with A→B→C, B gets 1, C gets 2 and topPriorityLevel becomes 2.
    ''' </summary>
    Private Sub TraceRelationLevel(ByVal prop As RelationalProperty)
        topPriorityLevel = Math.Max(topPriorityLevel, prop.MyLevel)

        For Each name As String In prop.DefRefTo
            'DefRefTo.Value
            Dim target As RelationalProperty = relations(name)
            ' Only a target whose level is not already above prop is raised. A target that is
            ' already higher is left alone and not re-walked.
            If prop.MyLevel >= target.MyLevel Then
                ' Members of the same loop get equal levels and are not recursed into, which keeps
                ' the walk from circling the loop forever.
                If prop.IsLoop = True And prop.LoopMembers.Contains(name) Then
                    'ループメンバ間では優先度は上げない
                    target.MyLevel = prop.MyLevel
                Else
                    target.MyLevel = prop.MyLevel + 1
                    TraceRelationLevel(target)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sorts every member list alphabetically and numbers the loops. Each loop member bumps the
    ''' counter and rewrites the id of every name in its shared list. As a result, all members of
    ''' one loop end with the id set by whichever of them is visited last, and different loops get
    ''' different ids.
    ''' </summary>
    Private Sub SortMemberListAndSetLoopId()
        Dim loopId As Integer = 0
        For Each prop As RelationalProperty In relations.Values
            prop.LoopMembers.Sort()
            prop.UpperMembers.Sort()
            prop.LowerMembers.Sort()
            If prop.IsLoop Then
                loopId += 1
                For Each loopName As String In prop.LoopMembers
                    relations(loopName).MyLoopId = loopId
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the table entries for the given identifiers in priority order; unknown identifiers
    ''' are dropped. Each entry gets a fixed-width string key built from level, loop id and index,
    ''' and sorting the strings sorts by those numbers in turn.
    ''' </summary>
    Public Function SortOrderByPriority(ByVal parameterlist As ICollection(Of String)) As ParamInfoTbl()
        Dim newParams As List(Of String) = New List(Of String)()
        For Each name As String In parameterlist
            If relations.ContainsKey(name) = False Then
                Continue For
            End If
            Dim prop As RelationalProperty = relations(name)
            'グラフの右へ行くにしたがい優先度が下がるようにkeyを作っておく。
            Dim toplevel As String = String.Format("{0:00}", topPriorityLevel - prop.MyLevel)
            Dim upkey As String = String.Format("{0:000}", prop.MyLoopId) + String.Format("{0:0000}", prop.MyIndex)
            ' For loop id 2 and index 15 the keys are "0020015" and "0029984". A loop member is
            ' therefore listed twice, once in index order and once in reverse index order.
            Dim downkey As String = String.Format("{0:000}", prop.MyLoopId) + String.Format("{0:0000}", 9999 - prop.MyIndex)

            newParams.Add(toplevel + upkey + prop.MyName)
            If prop.IsLoop Then
                newParams.Add(toplevel + downkey + prop.MyName)
            End If
        Next
        ' The prefix is 2+3+4 = 9 characters, so after sorting Substring(9) recovers the
        ' identifier.
        newParams.Sort()

        Dim arrParamList(newParams.Count - 1) As ParamInfoTbl
        For index As Integer = 0 To newParams.Count - 1
            Dim name As String = newParams(index).Substring(9)

            arrParamList(index) = INVInfo.ParamInfo(relations(name).MyIndex)
        Next
        Return arrParamList
    End Function

    ''' <summary>
    ''' Groups the output of SortOrderByPriority by MyLevel, and each list keeps the sorted order.
    ''' Because loop members appear twice in that output, they also appear twice in their level's
    ''' list.
    ''' </summary>
    Public Function ClassifyByPriority(ByVal parameterlist As ICollection(Of String)) As Dictionary(Of Integer, List(Of INVInfoClass.ParamInfoTbl))
        Dim result As Dictionary(Of Integer, List(Of INVInfoClass.ParamInfoTbl)) = New Dictionary(Of Integer, List(Of INVInfoClass.ParamInfoTbl))()
        Dim sorted As INVInfoClass.ParamInfoTbl() = SortOrderByPriority(parameterlist)

        For Each param As INVInfoClass.ParamInfoTbl In sorted
            If relations.ContainsKey(param.Identifier) = False Then
                Continue For
            End If
            Dim prop = relations(param.Identifier)
            If result.ContainsKey(prop.MyLevel) = False Then
                result.Add(prop.MyLevel, New List(Of INVInfoClass.ParamInfoTbl)())
            End If
            result(prop.MyLevel).Add(param)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Collects the parameters that feed the displayed value of the given ones. These are the
    ''' parameters named in their InvValueConvertion, plus those in EditValueConvertion when its
    ''' method is ConvertUiValueForPID or ConvertUiValueForBCD. The input parameters themselves
    ''' appear only if another one names them; duplicates are kept out.
    ''' </summary>
    Public Function ParametersAffectViewingValue(ByVal parameterlist As ICollection(Of String)) As IList(Of String)
        Dim newParamList As List(Of String) = New List(Of String)()
        For Each param As String In parameterlist
            Dim idx As Integer = GetParamInfoIndex(param)
            If idx >= 0 Then
                If IsNothing(INVInfo.ParamInfo(idx).InvValueConvertion) = False Then
                    Dim invDataBindings As String() = INVInfo.ParamInfo(idx).InvValueConvertion.Split(",")
                    'monitorBindings(0) == "Monitor[~].Value"
                    For Each monitorBinding In invDataBindings
                        If String.IsNullOrEmpty(monitorBinding) Then
                            Continue For
                        End If
                        Dim targetIndex As Integer = GetParamInfoIndex(monitorBinding)
                        If targetIndex >= 0 Then
                            If newParamList.Contains(monitorBinding) = False Then
                                newParamList.Add(monitorBinding)
                            End If
                        End If
                    Next
                End If
                If IsNothing(INVInfo.ParamInfo(idx).EditValueConvertion) = False Then
                    Dim dataBindings As String() = INVInfo.ParamInfo(idx).EditValueConvertion.Split(",")
                    If dataBindings IsNot Nothing AndAlso dataBindings.Length > 0 Then
                        ' Element 0 is the method name. It stays in the loop but is dropped
                        ' because it does not resolve to a parameter index.
                        If dataBindings(0) = "ConvertUiValueForPID" Then
                            'dataBindings(1) == "Unit[~].Value"
                            For Each dataBinding In dataBindings
                                If String.IsNullOrEmpty(dataBinding) Then
                                    Continue For
                                End If
                                Dim targetIndex As Integer = GetParamInfoIndex(dataBinding)
                                If targetIndex >= 0 Then
                                    If newParamList.Contains(dataBinding) = False Then
                                        newParamList.Add(dataBinding)
                                    End If
                                End If
                            Next
                        End If
                    End If
                    If dataBindings IsNot Nothing AndAlso dataBindings.Length > 0 Then
                        If dataBindings(0) = "ConvertUiValueForBCD" Then
                            'dataBindings(1) == "Unit[~].Value"
                            For Each dataBinding In dataBindings
                                If String.IsNullOrEmpty(dataBinding) Then
                                    Continue For
                                End If
                                Dim targetIndex As Integer = GetParamInfoIndex(dataBinding)
                                If targetIndex >= 0 Then
                                    If newParamList.Contains(dataBinding) = False Then
                                        newParamList.Add(dataBinding)
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        Next
        Return newParamList
    End Function

    'ループ性の附加
    Friend Function GetLoopMembers(ByVal id As String) As List(Of String)
        ' A copy is returned, so callers cannot alter the list shared by all members of the loop;
        ' an unknown id gives an empty list.
        If relations.ContainsKey(id) Then
            Dim r As RelationalProperty = relations(id)
            Return New List(Of String)(r.LoopMembers)
        Else
            Return New List(Of String)()
        End If
    End Function
    Friend Sub DebugOutput()
        Dim countDefRefTo As Integer = 0
        Dim countDefRefedFrom As Integer = 0
        Dim countLoop As Integer = 0
        Dim countUpper As Integer = 0
        Dim countLower As Integer = 0

        For Each rel As RelationalProperty In relations.Values
            countDefRefTo += rel.DefRefTo.Count
            countDefRefedFrom += rel.DefRefedFrom.Count
            countLoop += rel.LoopMembers.Count
            countUpper += rel.UpperMembers.Count
            countLower += rel.LowerMembers.Count
        Next

        ' The file is overwritten each time, written as UTF-8 into the application data folder and
        ' named after the device.
        Dim outputPath = SharedResource.applicationDataPath + DeviceName + "_Hierarch.xml"
        Dim serializer As New XmlSerializer(GetType(RelationalProperty()))
        Using writer As New StreamWriter(outputPath, False, Encoding.UTF8)
            serializer.Serialize(writer, XmlSerialize)
        End Using

    End Sub

    ''' <summary>
    ''' データを変換するおためのメソッドが存在する場合にはInvokeする。
    ''' </summary>
    Public Function ExchangingDataFilter(ByVal attr As ParameterAttribute, ByVal val As Object, ByVal convertionMethod As String) As Object()
        ' A missing method name, or no public method of that name on this type, returns the value
        ' unchanged as a one-element array.
        If IsNothing(convertionMethod) Then
            Return {val}
        End If
        Dim arrMethods As String() = convertionMethod.Split(",")
        If IsNothing(arrMethods) OrElse arrMethods.Length < 1 Then
            Return {val}
        End If
        Dim thisType As Type = Me.GetType()
        Dim mi As MethodInfo = thisType.GetMethod(arrMethods(0))
        If IsNothing(mi) Then
            Return {val}
        End If

        ' The whole split array is passed on, so the invoked filter sees its own name at args(0)
        ' and its arguments from args(1). The filter must return Object() for the assignment below
        ' to succeed.
        Dim args As Object() = {attr, val, arrMethods}

        Dim result As Object() = mi.Invoke(Me, args)

        Return result
    End Function

    ''' <summary>
    ''' Filterの逆方向の変換をする。
    ''' </summary>
    Public Function ReverseExchangingDataFilter(ByVal attr As ParameterAttribute, ByVal val As Object, ByVal convertionMethod As String) As Object()
        If IsNothing(convertionMethod) Then
            Return {val}
        End If
        Dim arrMethods As String() = convertionMethod.Split(",")
        If IsNothing(arrMethods) OrElse arrMethods.Length < 1 Then
            Return {val}
        End If
        Dim thisType As Type = Me.GetType()
        ' The reverse filter is found by prefixing "Rev" to the forward name, so
        ' ConvertUiValueForPID pairs with RevConvertUiValueForPID.
        Dim mi As MethodInfo = thisType.GetMethod("Rev" + arrMethods(0))
        If IsNothing(mi) Then
            Return {val}
        End If

        Dim args As Object() = {attr, val, arrMethods}

        Dim result As Object() = mi.Invoke(Me, args)
        Return result
    End Function

#Region "規定のFilter実装"
    ''' <summary>
    ''' UserValue/Statusのin表示をdisp表示へ変換する。
    ''' </summary>
    Public Function ConvertUiValueForPID(ByVal attr As ParameterAttribute, ByVal val As Object, ByVal args As String()) As Object()
        ' args(1) to args(3) name the PID enable, reference and gain parameters, whose current
        ' UserValue is read. args(4) is a printf-style display format and args(5) a unit. The
        ' result is {value, table entry, attribute}.
        Dim index As Integer = GetParamInfoIndex(attr.Name)

        Dim originParamInfo As ParamInfoTbl = INVInfo.ParamInfo(index)
        Dim defaultValueOrigin As Double = originParamInfo.DefaultValue

        Dim enablePidName As String = args(1)
        Dim pidReferenceName As String = args(2)
        Dim pidGainName As String = args(3)
        Dim displayFormat As String = args(4)
        Dim unit As String = args(5)
        Dim enablePidDefaultIs1 As Double = INVInfo.ParamInfo(GetParamInfoIndex(enablePidName)).UserValue
        Dim pidReferenceValue As Decimal = INVInfo.ParamInfo(GetParamInfoIndex(pidReferenceName)).UserValue
        Dim pidGainDefault As Decimal = INVInfo.ParamInfo(GetParamInfoIndex(pidGainName)).UserValue

        Dim newValue As Double = val
        Dim newParamInfo As ParamInfoTbl = originParamInfo
        Dim newAttr As ParameterAttribute = attr
        ' A non-zero enable value switches on scaling by gain*100/reference. A zero reference
        ' makes the Decimal division throw DivideByZeroException.
        If enablePidDefaultIs1 <> 0.0 Then
            Dim decimalPlacesPrm As Integer
            ' Only the single character after the first "." is read, so "%12.1lf" gives one
            ' decimal place and a pitch of 10.
            Integer.TryParse(displayFormat.Substring(displayFormat.IndexOf(".") + 1, 1), decimalPlacesPrm)
            Dim pitch As Decimal = Convert.ToDecimal(Math.Pow(10, decimalPlacesPrm))
            ' The value is truncated to the display precision. With val 12.34, gain 1, reference
            ' 50 and pitch 10, the factor is 2 and 246.8 truncates to 246, giving 24.6.
            newValue = Math.Truncate(Convert.ToDecimal(CDbl(val)) * pidGainDefault * 100 / pidReferenceValue * pitch) / pitch

            newParamInfo.UserValue = newValue
            newParamInfo.DisplayDecimalPlaces = decimalPlacesPrm
            newParamInfo.DecimalPlaces = decimalPlacesPrm
            newParamInfo.Unit = unit
            ' The minimum is rounded up and the maximum rounded down, so the scaled limits never
            ' fall outside the scaled original range.
            newParamInfo.MinValue = Math.Ceiling(Convert.ToDecimal(originParamInfo.MinValue) * pidGainDefault * 100 / pidReferenceValue * pitch) / pitch
            newParamInfo.MaxValue = Math.Floor(Convert.ToDecimal(originParamInfo.MaxValue) * pidGainDefault * 100 / pidReferenceValue * pitch) / pitch
            If IsNothing(originParamInfo.PermissionValue) = False Then
                newParamInfo.PermissionValue = originParamInfo.PermissionValue.Clone()
                For rangeIndex As Integer = 0 To originParamInfo.PermissionValue.Length - 1
                    newParamInfo.PermissionValue(rangeIndex) = originParamInfo.PermissionValue(rangeIndex) * Convert.ToDouble(pidGainDefault) * 100 / Convert.ToDouble(pidReferenceValue)
                Next
            End If
            newParamInfo.DefaultValue = originParamInfo.DefaultValue * Convert.ToDouble(pidGainDefault) * 100 / Convert.ToDouble(pidReferenceValue)

            newAttr.UserValue = CDec(newValue)
            newAttr.DisplayFormat = displayFormat
            newAttr.Unit = unit
            newAttr.Ranges = CreateParameterAttributeRanges(originParamInfo, Convert.ToDouble(pidGainDefault * 100 / pidReferenceValue), CDbl(pitch))

            Dim valueString As String = ValueToDisplayString(newParamInfo.DefaultValue, newAttr)
            newAttr.Descriptor = originParamInfo.Name + "[default=" + valueString + "]"
        Else
            ' With PID off the value is passed through unscaled, and the format, unit and ranges
            ' come from the parameter's own decimal places and unit.
            newAttr.UserValue = CDec(CDbl(val))
            newAttr.DisplayFormat = String.Format("%12.{0}lf", originParamInfo.DisplayDecimalPlaces)
            newAttr.Unit = originParamInfo.Unit
            Dim pitch As Double = Math.Pow(10, CDbl(originParamInfo.DisplayDecimalPlaces))
            newAttr.Ranges = CreateParameterAttributeRanges(originParamInfo, 1.0, pitch)

            Dim valueString As String = ValueToDisplayString(newParamInfo.DefaultValue, newAttr)
            newAttr.Descriptor = originParamInfo.Name + "[default=" + valueString + "]"
        End If

        Return {newValue, newParamInfo, newAttr}
    End Function
    ''' <summary>
    ''' inverterとの差をdispとの差へ逆変換する
    ''' </summary>
    Public Function RevConvertUiValueForPID(ByVal attr As ParameterAttribute, ByVal val As Object, ByVal args As String()) As Object()

        ' Undoes ConvertUiValueForPID. The default reply pairs the value with the parameter's own
        ' format and unit.
        Dim index As Integer = GetParamInfoIndex(attr.Name)
        Dim displayFormat As String = String.Format("%12.{0}lf", INVInfo.ParamInfo(index).DisplayDecimalPlaces)
        Dim unit As String = INVInfo.ParamInfo(index).Unit

        Dim enablePidName As String = args(1)
        Dim pidReferenceName As String = args(2)
        Dim pidGainName As String = args(3)
        Dim displayFormatUi As String = args(4)
        Dim unitUi As String = args(5)
        Dim enablePidDefaultIs1 As Double = INVInfo.ParamInfo(GetParamInfoIndex(enablePidName)).UserValue
        Dim pidReferenceValue As Decimal = INVInfo.ParamInfo(GetParamInfoIndex(pidReferenceName)).UserValue
        Dim pidGainDefault As Decimal = INVInfo.ParamInfo(GetParamInfoIndex(pidGainName)).UserValue

        'PIDの指定があり、かつ、基準値がPIDの対象でないときの処理
        Dim defaultReturnValue As Object() = {val, displayFormat, unit}
        ' Nothing is returned when the attribute's unit does not match the PID state: "%" while
        ' PID is off, or "Hz" while it is on.
        If (enablePidDefaultIs1 = 0 And attr.Unit.Equals("%")) Or (enablePidDefaultIs1 <> 0 And attr.Unit.Equals("Hz")) Then
            Return Nothing
        End If

        ' An attribute already in the parameter's own unit needs no conversion.
        If attr.Unit.Equals(unit) Then
            Return defaultReturnValue
        End If
        Dim pitchOfParam As Decimal = Math.Pow(10, INVInfo.ParamInfo(index).DecimalPlaces)
        Dim decimalPlacesPrm As Integer = 0
        Integer.TryParse(displayFormatUi.Substring(displayFormatUi.IndexOf(".") + 1, 1), decimalPlacesPrm)
        Dim pitch As Decimal = Math.Pow(10, decimalPlacesPrm)
        ' The value is converted back with the inverse factor reference/(gain*100) and rounded up
        ' to the parameter's own decimal places.
        Dim dispValue As Decimal = Math.Ceiling(Convert.ToDecimal(CDbl(val)) * pidReferenceValue / (pidGainDefault * 100) * pitchOfParam) / pitchOfParam
        Dim dispValuePer As Decimal = -dispValue
        Dim globalCount As Integer = 0
        ' The loop converts forward with truncation at display precision and back with rounding,
        ' up to 10 times, until the value stops changing. With factor 2, val 24.6, pitch 10 and
        ' pitchOfParam 100, the first pass gives 12.30; 12.30 goes forward to 24.6 and back to
        ' 12.30, so the loop stops.
        While dispValuePer <> dispValue And globalCount < 10
            globalCount += 1
            Dim dispValueHz As Decimal = Math.Truncate(dispValue * pidGainDefault * 100 / pidReferenceValue * pitch) / pitch
            dispValuePer = dispValue
            dispValue = Math.Round(dispValueHz * pidReferenceValue / (pidGainDefault * 100) * pitchOfParam) / pitchOfParam
        End While
        ' Only the value is replaced; the parameter's own format and unit are returned with it.
        defaultReturnValue(0) = CDbl(dispValue)
        Return defaultReturnValue
    End Function
#End Region

End Class
