Imports System.Globalization

''' <summary>
''' The lookups and value computations of the device definition that the other INVInfoClass
''' pieces, the DTM and the communication classes call: the parameter index, registers and coils,
''' the model type names, the evaluation of the condition lines of an .isf file and the
''' re-computation of dependent parameters.
'''
''' Condition lines (DefCondition, UserCondition, MinCondition, MaxCondition, VisibleCondition,
''' MonitorCondition, Unit, DecimalPlaces, DisplayDecimalPlaces) may repeat; each holds
''' comma-separated parts. The last part is the result; the parts before it are conditions
''' "ID.n", true while parameter ID holds the user value n. The first line whose conditions all
''' hold gives the result. A result is a number, a parameter reference "ID" or "ID.property"
''' (value, default, min, max, unit, valuestring, decimalplaces) or, for Unit, a plain text.
''' InvTypeList entries are "code:name" with code = power * 100 + voltage.
''' </summary>
Partial Public Class INVInfoClass

    ''' <summary>Positions in ModeSelect: the mode parameter read, the one written and the hidden one.</summary>
    Friend Enum eModeSelectIndex
        READ = 0
        WRITE = 1
        HIDDEN = 2
    End Enum

#Region "Index and dictionaries"
    ''' <summary>Rebuilds the identifier index and the model type names after a read.</summary>
    Public Sub MakeDictionary()
        mParameterIndex = New Dictionary(Of String, Integer)
        If INVInfo.ParamInfo IsNot Nothing Then
            For i As Integer = 0 To INVInfo.ParamInfo.Length - 1
                Dim id As String = INVInfo.ParamInfo(i).Identifier
                If id IsNot Nothing AndAlso Not mParameterIndex.ContainsKey(id) Then mParameterIndex.Add(id, i)
            Next
        End If
        mInvTypeNameOnPxV = New Dictionary(Of Integer, String)
        mInvTypeNameOnConv = New Dictionary(Of Integer, String)
        If INVInfo.InvTypeList IsNot Nothing Then
            Dim codes() As Integer = Nothing
            Dim names() As String = Nothing
            GetCombinationList(INVInfo.InvTypeList, codes, names)
            For i As Integer = 0 To codes.Length - 1
                mInvTypeNameOnPxV(codes(i)) = names(i)
                Dim conv As String = Nothing
                If INVInfo.InvTypeListName IsNot Nothing AndAlso names(i) IsNot Nothing AndAlso INVInfo.InvTypeListName.TryGetValue(names(i), conv) Then
                    mInvTypeNameOnConv(codes(i)) = conv
                Else
                    mInvTypeNameOnConv(codes(i)) = names(i)
                End If
            Next
        End If
        mPowerNameOnValue = New Dictionary(Of Integer, String)
        If INVInfo.PowerListCmb IsNot Nothing Then
            For Each p As ListCombinationTbl In INVInfo.PowerListCmb
                mPowerNameOnValue(p.ID) = p.Name
            Next
        End If
    End Sub

    ''' <summary>Index of the parameter in INVInfo.ParamInfo, -1 when there is none.</summary>
    Public Function GetParamInfoIndex(ByVal id As String) As Integer
        If id Is Nothing Then Return -1
        If mParameterIndex Is Nothing Then MakeDictionary()
        Dim idx As Integer
        If mParameterIndex.TryGetValue(id, idx) Then Return idx
        Return -1
    End Function

    ''' <summary>Model type name of a power and voltage code ("" when the list has none).</summary>
    Public Function GetInvType(ByVal power As Integer, ByVal voltage As Integer) As String
        If mInvTypeNameOnPxV Is Nothing Then MakeDictionary()
        Dim name As String = Nothing
        If mInvTypeNameOnPxV.TryGetValue(power * 100 + voltage, name) Then Return name
        Return String.Empty
    End Function

    ''' <summary>The type name as another model's parameter file writes it (InvTypeListName), else GetInvType.</summary>
    Public Function GetInvTypeConv(ByVal power As Integer, ByVal voltage As Integer) As String
        If mInvTypeNameOnConv Is Nothing Then MakeDictionary()
        Dim name As String = Nothing
        If mInvTypeNameOnConv.TryGetValue(power * 100 + voltage, name) Then Return name
        Return String.Empty
    End Function

    ''' <summary>Power and voltage code of a model type name; region is kept. False when the name is unknown.</summary>
    Public Function TypeCodeToPwVlCode(ByVal typeCode As String, ByRef region As Integer, ByRef power As Integer, ByRef voltage As Integer) As Boolean
        If mInvTypeNameOnPxV Is Nothing Then MakeDictionary()
        For Each entry As KeyValuePair(Of Integer, String) In mInvTypeNameOnPxV
            If String.Equals(entry.Value, typeCode, StringComparison.Ordinal) Then
                power = entry.Key \ 100
                voltage = entry.Key Mod 100
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>True when invClass is one of the models in type (InvType flags, named as the .isf Class).</summary>
    Public Shared Function IsSpecifiedType(ByVal invClass As String, ByVal type As InvType) As Boolean
        If String.IsNullOrEmpty(invClass) Then Return False
        For Each t As InvType In [Enum].GetValues(GetType(InvType))
            If t <> InvType.Unspecified AndAlso (type And t) = t AndAlso String.Equals(t.ToString(), invClass, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function
#End Region

#Region "Registers"
    ''' <summary>Holding register and byte size of a parameter; False for a coil or an unknown id.</summary>
    Public Function GetIDToReg(ByVal id As String, ByRef regNo As UShort, ByRef size As Byte) As Boolean
        Dim idx As Integer = GetParamInfoIndex(id)
        If idx < 0 Then Return False
        With INVInfo.ParamInfo(idx)
            If .CoilNoSpecification AndAlso Not .RegisterNoSpecification Then Return False
            regNo = CUShort(If(.RegisterNoSpecification, .RegisterNo, .Address))
            size = CByte(.Size)
        End With
        Return True
    End Function

    ''' <summary>Coil number of a bit parameter (count 1); False when it has none.</summary>
    Public Function GetCoilNo(ByVal id As String, ByRef coilNo As UShort, ByRef count As Byte) As Boolean
        Dim idx As Integer = GetParamInfoIndex(id)
        If idx < 0 OrElse Not INVInfo.ParamInfo(idx).CoilNoSpecification Then Return False
        coilNo = CUShort(INVInfo.ParamInfo(idx).CoilNo)
        count = 1
        Return True
    End Function

    ''' <summary>The parameter at register address; an empty table when none is there.</summary>
    Public Function GetRegToParam(ByVal address As Double) As ParamInfoTbl
        If INVInfo.ParamInfo IsNot Nothing Then
            For Each p As ParamInfoTbl In INVInfo.ParamInfo
                If p.Address = address Then Return p
            Next
        End If
        Return New ParamInfoTbl
    End Function

    Public Function GetIDToUserVal(ByVal id As String, ByRef value As Double) As Boolean
        Dim idx As Integer = GetParamInfoIndex(id)
        If idx < 0 Then Return False
        value = INVInfo.ParamInfo(idx).UserValue
        Return True
    End Function

    ''' <summary>
    ''' The address ranges of the parameter image read at once: the first block below
    ''' AddressPartition (ParamAddrMin1..Max1), the second from it on (ParamAddrMin2..Max2).
    ''' </summary>
    Public Sub ParameterAddrCheck()
        INVInfo.ParamAddrMin1 = 1 : INVInfo.ParamAddrMax1 = 0
        INVInfo.ParamAddrMin2 = 1 : INVInfo.ParamAddrMax2 = 0
        If INVInfo.ParamInfo Is Nothing Then Return
        Dim first1 As Boolean = True, first2 As Boolean = True
        For Each p As ParamInfoTbl In INVInfo.ParamInfo
            If p.Address = 0 Then Continue For
            If INVInfo.AddressPartition = 0 OrElse p.Address < INVInfo.AddressPartition Then
                If first1 OrElse p.Address < INVInfo.ParamAddrMin1 Then INVInfo.ParamAddrMin1 = CInt(p.Address)
                If first1 OrElse p.Address > INVInfo.ParamAddrMax1 Then INVInfo.ParamAddrMax1 = CInt(p.Address)
                first1 = False
            Else
                If first2 OrElse p.Address < INVInfo.ParamAddrMin2 Then INVInfo.ParamAddrMin2 = CInt(p.Address)
                If first2 OrElse p.Address > INVInfo.ParamAddrMax2 Then INVInfo.ParamAddrMax2 = CInt(p.Address)
                first2 = False
            End If
        Next
    End Sub
#End Region

#Region "Values with conditions"
    Public Function GetVisible(ByVal index As Integer) As Boolean
        Return INVInfo.ParamInfo(index).Visible
    End Function

    Public Function GetMinValue(ByVal index As Integer, ByVal defval As Double) As Double
        With INVInfo.ParamInfo(index)
            If .MinFlag Then .MinValue = Truncate(GetPartsToValue(.MinConditionPart, defval), .DecimalPlaces)
            Return .MinValue
        End With
    End Function

    Public Function GetMaxValue(ByVal index As Integer, ByVal defval As Double) As Double
        With INVInfo.ParamInfo(index)
            If .MaxFlag Then .MaxValue = Truncate(GetPartsToValue(.MaxConditionPart, defval), .DecimalPlaces)
            Return .MaxValue
        End With
    End Function

    Public Function GetMinValue_EX(ByVal index As Integer, ByVal defval As Double) As Double
        Return GetMinValue(index, defval)
    End Function

    Public Function GetMaxValue_EX(ByVal index As Integer, ByVal defval As Double) As Double
        Return GetMaxValue(index, defval)
    End Function

    Public Function GetDecimalPlacesValue(ByVal index As Integer) As Integer
        With INVInfo.ParamInfo(index)
            If .IsDecimalPlacesAnalysis AndAlso .DecimalPlacesConditionPart IsNot Nothing Then Return CInt(GetPartsToDecimalPlaces(.DecimalPlacesConditionPart, .DecimalPlaces))
            Return .DecimalPlaces
        End With
    End Function

    Public Function GetDisplayDecimalPlacesValue(ByVal index As Integer) As Integer
        With INVInfo.ParamInfo(index)
            If .IsDisplayDecimalPlacesAnalysis AndAlso .DisplayDecimalPlacesConditionPart IsNot Nothing Then Return CInt(GetPartsToDecimalPlaces(.DisplayDecimalPlacesConditionPart, .DisplayDecimalPlaces))
            Return .DisplayDecimalPlaces
        End With
    End Function

    Public Function GetUnitValue(ByVal index As Integer) As String
        With INVInfo.ParamInfo(index)
            If .IsUnitAnalysis AndAlso .UnitConditionPart IsNot Nothing Then Return GetPartsToUnit(.UnitConditionPart)
            Return .Unit
        End With
    End Function

    Private Shared Function Truncate(ByVal value As Double, ByVal decimalPlaces As Integer) As Double
        Dim sc As Decimal = CDec(10 ^ decimalPlaces)
        Return CDbl(Decimal.Truncate(CDec(value) * sc) / sc)
    End Function

    ''' <summary>The result part of the first condition line that holds, Nothing when none does.</summary>
    Private Function SelectPart(ByVal lines() As ConditionPartsTbl, ByVal idList As List(Of String)) As String
        If lines Is Nothing Then Return Nothing
        For Each line As ConditionPartsTbl In lines
            If line.parts Is Nothing OrElse line.parts.Length = 0 Then Continue For
            Dim holds As Boolean = True
            For i As Integer = 0 To line.parts.Length - 2
                Dim cond As String = TrimString(line.parts(i))
                Dim dot As Integer = cond.LastIndexOf("."c)
                If dot <= 0 Then holds = False : Exit For
                Dim idx As Integer = GetParamInfoIndex(cond.Substring(0, dot))
                If idList IsNot Nothing AndAlso idx >= 0 AndAlso Not idList.Contains(cond.Substring(0, dot)) Then idList.Add(cond.Substring(0, dot))
                Dim n As Double
                If idx < 0 OrElse Not Double.TryParse(cond.Substring(dot + 1), NumberStyles.Float, CultureInfo.InvariantCulture, n) _
                    OrElse INVInfo.ParamInfo(idx).UserValue <> n Then
                    holds = False
                    Exit For
                End If
            Next
            If holds Then Return TrimString(line.parts(line.parts.Length - 1))
        Next
        Return Nothing
    End Function

    ''' <summary>The value of a result part: a number or a parameter reference; defval when it is neither.</summary>
    Private Function PartValue(ByVal part As String, ByVal defval As Double, ByVal idList As List(Of String)) As Double
        If part Is Nothing Then Return defval
        Dim n As Double
        If Double.TryParse(part, NumberStyles.Float, CultureInfo.InvariantCulture, n) Then Return n
        If isHexInvariant(part) Then Return CDbl(part)
        Dim id As String = part
        Dim prop As String = "value"
        Dim dot As Integer = part.LastIndexOf("."c)
        If dot > 0 AndAlso GetParamInfoIndex(part) < 0 Then
            id = part.Substring(0, dot)
            prop = part.Substring(dot + 1).ToLowerInvariant()
        End If
        Dim idx As Integer = GetParamInfoIndex(id)
        If idx < 0 Then Return defval
        If idList IsNot Nothing AndAlso Not idList.Contains(id) Then idList.Add(id)
        With INVInfo.ParamInfo(idx)
            Select Case prop
                Case "default", "defaultvalue" : Return .DefaultValue
                Case "min", "minvalue" : Return .MinValue
                Case "max", "maxvalue" : Return .MaxValue
                Case "decimalplaces" : Return .DecimalPlaces
                Case Else : Return .UserValue
            End Select
        End With
    End Function

    Private Function GetPartsToValue(ByVal lines() As ConditionPartsTbl, ByVal defval As Double) As Double
        Return PartValue(SelectPart(lines, Nothing), defval, Nothing)
    End Function

    ''' <summary>As GetPartsToValue; the ids the value depends on are added to idList.</summary>
    Private Function GetPartsToValue_in(ByVal lines() As ConditionPartsTbl, ByVal defval As Double, ByRef idList As List(Of String)) As Double
        Return PartValue(SelectPart(lines, idList), defval, idList)
    End Function

    Private Function GetPartsToDecimalPlaces(ByVal lines() As ConditionPartsTbl, ByVal defval As Double) As Double
        Dim part As String = SelectPart(lines, Nothing)
        If part IsNot Nothing AndAlso part.EndsWith(".decimalplaces", StringComparison.OrdinalIgnoreCase) Then Return GetIDValueDecimalPlaces(part)
        Return PartValue(part, defval, Nothing)
    End Function

    ''' <summary>True/False (or 1/0) of the line that holds; True when no line holds.</summary>
    Private Function GetPartsToBool(ByVal lines() As ConditionPartsTbl) As Boolean
        Dim part As String = SelectPart(lines, Nothing)
        If part Is Nothing Then Return True
        Dim b As Boolean
        If StrToBool(part, b) Then Return b
        Return PartValue(part, 1, Nothing) <> 0
    End Function

    ''' <summary>The unit text of the line that holds: a literal, "ID.unit" or "ID.valuestring".</summary>
    Private Function GetPartsToUnit(ByVal lines() As ConditionPartsTbl) As String
        Dim part As String = SelectPart(lines, Nothing)
        If part Is Nothing Then Return String.Empty
        Dim dot As Integer = part.LastIndexOf("."c)
        If dot > 0 Then
            Dim idx As Integer = GetParamInfoIndex(part.Substring(0, dot))
            If idx >= 0 Then
                Select Case part.Substring(dot + 1).ToLowerInvariant()
                    Case "unit" : Return INVInfo.ParamInfo(idx).Unit
                    Case "valuestring" : Return INVInfo.ParamInfo(idx).GetUserValueString()
                End Select
            End If
        End If
        Return part
    End Function
#End Region

#Region "Re-computation of dependent parameters"
    ''' <summary>
    ''' Re-evaluates the conditions of every parameter, in the order of the dependency levels
    ''' (CreateHierarchy) when they are known. The flags of the callers are not needed here.
    ''' </summary>
    Public Sub ChangeValueAllParameter(ByVal initial As Boolean, ByVal online As Boolean, ByVal notify As Boolean)
        If INVInfo.ParamInfo Is Nothing Then Return
        Dim ids As New List(Of String)
        For Each p As ParamInfoTbl In INVInfo.ParamInfo
            ids.Add(p.Identifier)
        Next
        Dim ordered() As ParamInfoTbl = If(relations IsNot Nothing AndAlso relations.Count > 0, SortOrderByPriority(ids), INVInfo.ParamInfo)
        For Each p As ParamInfoTbl In ordered
            ReComputeValueWithCondition(p.Identifier)
        Next
    End Sub

    ''' <summary>
    ''' Re-evaluates the parameters that depend on a changed one (its RelationID list) and, in
    ''' turn, those depending on them. resetUserValue puts their user values back to the default
    ''' (after a mode change).
    ''' </summary>
    Public Sub ChangeValueRelationID(ByVal ids() As String, Optional ByVal resetUserValue As Boolean = False)
        ChangeRelated(Nothing, ids, resetUserValue, New List(Of String))
    End Sub

    Public Sub ChangeValueRelationID(ByVal ids() As String, ByVal resetUserValue As Boolean, ByVal online As Boolean, ByVal notify As Boolean)
        ChangeRelated(Nothing, ids, resetUserValue, New List(Of String))
    End Sub

    ''' <summary>As above; the DTM's parameter list (dtmParam) is brought up to date for each.</summary>
    Public Sub ChangeValueRelationID(ByVal dtmParam As DtmParameter, ByVal ids() As String, ByVal resetUserValue As Boolean, ByVal online As Boolean)
        ChangeRelated(dtmParam, ids, resetUserValue, New List(Of String))
    End Sub

    Public Sub ChangeValueRelationID_EX(ByVal dtmParam As DtmParameter, ByVal ids() As String, ByVal resetUserValue As Boolean, ByVal online As Boolean, ByVal notify As Boolean)
        ChangeRelated(dtmParam, ids, resetUserValue, New List(Of String))
    End Sub

    Private Sub ChangeRelated(ByVal dtmParam As DtmParameter, ByVal ids() As String, ByVal resetUser As Boolean, ByVal done As List(Of String))
        If ids Is Nothing Then Return
        For Each id As String In ids
            Dim idx As Integer = GetParamInfoIndex(id)
            If idx < 0 OrElse done.Contains(id) Then Continue For
            done.Add(id)
            ReComputeValueWithCondition(id)
            If resetUser Then
                If INVInfo.ParamInfo(idx).UserFlag Then
                    ResetUserValue(id)
                Else
                    INVInfo.ParamInfo(idx).UserValue = INVInfo.ParamInfo(idx).DefaultValue
                End If
            End If
            If dtmParam IsNot Nothing Then dtmParam.ChangeValueListPn(dtmParam, id)
            ChangeRelated(dtmParam, INVInfo.ParamInfo(idx).RelationID, resetUser, done)
        Next
    End Sub
#End Region

#Region "PID display conversion"
    ''' <summary>The PID-enable parameter of a ConvertUiValueForPID conversion, "" for any other.</summary>
    Public Function ParameterPid(ByVal editValueConvertion As String) As String
        If String.IsNullOrEmpty(editValueConvertion) Then Return String.Empty
        Dim args() As String = editValueConvertion.Split(","c)
        If args(0) = "ConvertUiValueForPID" AndAlso args.Length > 1 Then Return args(1)
        Return String.Empty
    End Function

    ''' <summary>Switches the PID-enable parameter pid over (0 and 1) and returns its value before.</summary>
    Public Function ParameterPidInverse(ByVal pid As String) As Double
        Dim idx As Integer = GetParamInfoIndex(pid)
        If idx < 0 Then Return 0
        Dim before As Double = INVInfo.ParamInfo(idx).UserValue
        INVInfo.ParamInfo(idx).UserValue = If(before = 0, 1, 0)
        Return before
    End Function

    ''' <summary>The parameter's range scaled by factor and cut to pitch steps, then its single permitted values.</summary>
    Private Function CreateParameterAttributeRanges(ByVal info As ParamInfoTbl, ByVal factor As Double, ByVal pitch As Double) As IList(Of ParameterAttribute.RangeTbl)
        Dim ranges As New List(Of ParameterAttribute.RangeTbl)
        Dim r As ParameterAttribute.RangeTbl
        r.Lower = CDec(Math.Ceiling(info.MinValue * factor * pitch) / pitch)
        r.Upper = CDec(Math.Floor(info.MaxValue * factor * pitch) / pitch)
        ranges.Add(r)
        If info.PermissionValue IsNot Nothing Then
            For Each v As Double In info.PermissionValue
                r.Lower = CDec(v * factor)
                r.Upper = r.Lower
                ranges.Add(r)
            Next
        End If
        Return ranges
    End Function

    ''' <summary>value as the attribute's display format ("%12.2lf": two decimals) gives it.</summary>
    Public Function ValueToDisplayString(ByVal value As Double, ByVal attr As ParameterAttribute) As String
        Dim decimals As Integer = 0
        If attr IsNot Nothing AndAlso Not String.IsNullOrEmpty(attr.DisplayFormat) AndAlso attr.DisplayFormat.Contains(".") Then
            Integer.TryParse(attr.DisplayFormat.Substring(attr.DisplayFormat.IndexOf(".") + 1, 1), decimals)
        End If
        Return value.ToString("F" & decimals, CultureInfo.CurrentCulture)
    End Function
#End Region

End Class
