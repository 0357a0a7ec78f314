' Holds one template's info together with a dictionary of TemplateParameter entries keyed by
' parameter name, and builds or refreshes those entries from ParamInfoTbl tables. AddVariable
' creates an entry once per name, first passing the table's user value through the INVInfoClass
' data filter. SetAttribute later recomputes the unit, default, range, data type, quality and
' selectable items of an entry that already exists. SetValue and SetUserSettingValue change single
' fields of an existing entry by reading it, changing it and storing it back under the same key.
' Items exposes the whole dictionary as an array, and Clone gives a copy with its own dictionary.
Option Strict Off

Imports Draviria.DtmCustomInterface

<Serializable()> _
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class UserTemplateData


    ''' <summary>
    ''' Info is handed out and replaced as a whole, and Clone gives the copy this same value.
    ''' </summary>
    Private _info As TemplateInfo

    ''' <summary>
    ''' Both constructors create this dictionary, so every method uses it without a null check. Keys
    ''' are the names passed to the add methods, except in the Items setter, which keys by each
    ''' parameter's ID.
    ''' </summary>
    Private _params As IDictionary(Of String, TemplateParameter)

    Public Property Info() As TemplateInfo
        Set(ByVal value As TemplateInfo)
            Me._info = value
        End Set
        Get
            Return Me._info
        End Get
    End Property

    Public Property Items As TemplateParameter()
        Set(ByVal value As TemplateParameter())
            ' Adds to the entries already present rather than replacing them; Dictionary.Add
            ' throws ArgumentException when an ID is already a key, including a duplicate within
            ' value itself.
            For Each par As TemplateParameter In value
                Me._params.Add(par.ID, par)
            Next
        End Set
        Get
            ' An empty dictionary yields a zero-length array rather than Nothing; otherwise the
            ' array is sized to Count and filled in the dictionary's enumeration order, so three
            ' entries give a three-element array.
            Dim ret As TemplateParameter() = New TemplateParameter() {}
            If Me._params.Count >= 1 Then
                Array.Resize(ret, Me._params.Count)
                Me._params.Values.CopyTo(ret, 0)
            End If
            Return ret
        End Get
    End Property

    Public Default ReadOnly Property NamedParameter(ByVal name As String) As TemplateParameter
        Get
            ' The dictionary indexer throws KeyNotFoundException for an unknown name, so call
            ' ContainsParam first when the name may be absent.
            Return Me._params(name)
        End Get
    End Property

    Public Sub New()
        Me._params = New Dictionary(Of String, TemplateParameter)
    End Sub

    ''' <summary>
    ''' Starts a fresh TemplateInfo carrying only the given ID, with an empty parameter dictionary.
    ''' </summary>
    Public Sub New(ByVal id As String)
        Me._info = New TemplateInfo()
        Me._info.ID = id
        Me._params = New Dictionary(Of String, TemplateParameter)
    End Sub

#Region "public method"

    Public Function ContainsParam(ByVal parametername As String) As Boolean
        Return Me._params.ContainsKey(parametername)
    End Function

    ''' <summary>
    ''' Returns False instead of throwing when the name is unknown.
    ''' </summary>
    Public Function RemoveParam(ByVal parametername As String) As Boolean
        Dim ret As Boolean = False
        If Me._params.ContainsKey(parametername) Then
            Me._params.Remove(parametername)
            ret = True
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Never overwrites: an existing name leaves the stored entry unchanged and returns False, and
    ''' ReplaceParameter is the way to swap one in.
    ''' </summary>
    Public Function AddParameter(ByVal parametername As String, par As TemplateParameter) As Boolean
        Dim ret As Boolean = False
        If Not Me._params.ContainsKey(parametername) Then
            Me._params.Add(parametername, par)
            ret = True
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Only replaces; an unknown name is not added and gives False.
    ''' </summary>
    Public Function ReplaceParameter(ByVal parametername As String, par As TemplateParameter) As Boolean
        Dim ret As Boolean = False
        If Me._params.ContainsKey(parametername) Then
            Me._params(parametername) = par
            ret = True
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Builds a new entry only when the name is not yet present, and returns True in both cases,
    ''' leaving an existing entry untouched. userValEnable decides whether the user value is written
    ''' to UserSettingValue and so to TemplateValue.
    ''' </summary>
    Public Function AddVariable(ByVal parametername As String, ByVal piraw As INVInfoClass.ParamInfoTbl, ByVal iic As INVInfoClass, ByVal userValEnable As Boolean) As Boolean

        If Not Me._params.ContainsKey(parametername) Then
            Dim paraminfo As INVInfoClass.ParamInfoTbl
            paraminfo = piraw

            '-----setting variable value--
            Dim var As New ParameterAttribute
            var.Name = paraminfo.Identifier
            var.Unit = paraminfo.Unit
            var.ByteLength = paraminfo.Size

            Dim results As Object()
            ' The filter returns an object array whose first element is read as a Double. When the
            ' array has more than two elements and the second is a ParamInfoTbl, that table
            ' replaces piraw for every field below: a three-element result with a table at index 1
            ' supplies the name, unit and values, while a two-element result leaves the caller's
            ' table in use.
            results = iic.ExchangingDataFilter(var, paraminfo.UserValue, paraminfo.EditValueConvertion)
            Dim tmpVarValue As Double = CDbl(results(0))

            If results.Length > 2 AndAlso TypeOf (results(1)) Is INVInfoClass.ParamInfoTbl Then
                paraminfo = CType(results(1), INVInfoClass.ParamInfoTbl)
            End If

            '-----------------------------
            Dim par As TemplateParameter
            par = New TemplateParameter()

            'Add Process 
            par.ID = paraminfo.Identifier
            par.Name = paraminfo.Name
            par.Unit = paraminfo.Unit

            ' A DisplayKind other than the three below leaves the default, range, data type and
            ' user setting unset on the new entry.
            Select Case paraminfo.DisplayKind
                Case "SimpleValue"
                    If userValEnable Then
                        par.UserSettingValue = paraminfo.GetUserValueStringCulture()
                    End If
                    par.DefaultValue = paraminfo.DefaultValue.ToString(paraminfo.NumberFormat)
                    par.Range = paraminfo.GetRangeString()
                    par.DataType = TemplateParameterDataType.String

                Case "Menu"
                    ' A menu value is shown as MenuLabel(index) only if GetValueIndex finds it and
                    ' ValidateValue accepts it; otherwise the raw value is converted to a string.
                    ' Because And does not short-circuit, ValidateValue runs even when the index
                    ' is negative.
                    Dim pIdx As Integer = paraminfo.GetValueIndex(paraminfo.UserValue)
                    Dim dIdx As Integer = paraminfo.GetValueIndex(paraminfo.DefaultValue)

                    If userValEnable Then
                        If (pIdx >= 0) And paraminfo.ValidateValue(paraminfo.UserValue) Then
                            par.UserSettingValue = paraminfo.MenuLabel(pIdx)
                        Else
                            par.UserSettingValue = CType(paraminfo.UserValue, String)
                        End If
                    End If
                    If (dIdx >= 0) And paraminfo.ValidateValue(paraminfo.DefaultValue) Then
                        par.DefaultValue = paraminfo.MenuLabel(dIdx)
                    Else
                        par.DefaultValue = CType(paraminfo.DefaultValue, String)
                    End If
                    par.Range = ""
                    par.DataType = TemplateParameterDataType.List

                ' Handled exactly like Menu.
                Case "MenuOnly"
                    Dim pIdx As Integer = paraminfo.GetValueIndex(paraminfo.UserValue)
                    Dim dIdx As Integer = paraminfo.GetValueIndex(paraminfo.DefaultValue)

                    If userValEnable Then
                        If (pIdx >= 0) And paraminfo.ValidateValue(paraminfo.UserValue) Then
                            par.UserSettingValue = paraminfo.MenuLabel(pIdx)
                        Else
                            par.UserSettingValue = CType(paraminfo.UserValue, String)
                        End If
                    End If
                    If (dIdx >= 0) And paraminfo.ValidateValue(paraminfo.DefaultValue) Then
                        par.DefaultValue = paraminfo.MenuLabel(dIdx)
                    Else
                        par.DefaultValue = CType(paraminfo.DefaultValue, String)
                    End If
                    par.Range = ""
                    par.DataType = TemplateParameterDataType.List
            End Select

            ' TemplateValue starts as the text just placed in UserSettingValue, while the number
            ' comes from the table's user value; a new entry is always marked Valid.
            par.TemplateValue = par.UserSettingValue
            par.TemplateValueNumber = paraminfo.UserValue
            par.Quality = TemplateParameterValueQuality.Valid
            par.WriteEnable = paraminfo.Write

            ' Selectable labels are looked up by the dictionary key, not by the table's
            ' Identifier.
            par.SelectableItems = iic.GetSelectableMenuLabelList(parametername)

            Me._params.Add(parametername, par)

        End If

        Return True
    End Function

    ''' <summary>
    ''' Changes nothing when the name is unknown. Writing par back by key keeps the change whether
    ''' TemplateParameter is a class or a structure.
    ''' </summary>
    Public Function SetValue(ByVal parametername As String, ByVal value As String, ByVal number As Double, ByVal unit As String, ByVal quality As TemplateParameterValueQuality) As Boolean
        If Me._params.ContainsKey(parametername) Then
            Dim par As TemplateParameter
            par = Me._params(parametername)
            par.TemplateValue = value
            par.TemplateValueNumber = number
            par.Unit = unit
            par.Quality = quality
            Me._params(parametername) = par
        End If
    End Function

    Public Function SetUserSettingValue(ByVal parametername As String, ByVal value As String) As Boolean
        If Me._params.ContainsKey(parametername) Then
            Dim par As TemplateParameter
            par = Me._params(parametername)
            par.UserSettingValue = value
            Me._params(parametername) = par
        End If
    End Function

    ''' <summary>
    ''' Refreshes an entry that already exists from a newer table; an unknown name is ignored and
    ''' the result is True in both cases. Unlike AddVariable, it keeps UserSettingValue and
    ''' WriteEnable as they are.
    ''' </summary>
    Public Function SetAttribute(ByVal parametername As String, piraw As INVInfoClass.ParamInfoTbl, ByVal iic As INVInfoClass) As Boolean

        If Me._params.ContainsKey(parametername) Then
            Dim par = Me._params(parametername)

            'get parameter info
            Dim paraminfo As INVInfoClass.ParamInfoTbl
            paraminfo = piraw

            '-----setting variable value--
            Dim var As New ParameterAttribute
            var.Name = paraminfo.Identifier
            var.Unit = paraminfo.Unit
            var.ByteLength = paraminfo.Size

            Dim results As Object()
            results = iic.ExchangingDataFilter(var, paraminfo.UserValue, paraminfo.EditValueConvertion)

            Dim tmpVarValue As Double = CDbl(results(0))
            ' TemplateValueNumber and TemplateValue are updated only when the filter hands back a
            ' table, using the filtered first element and the table's culture-formatted text;
            ' otherwise both keep their previous values.
            If results.Length > 2 AndAlso TypeOf (results(1)) Is INVInfoClass.ParamInfoTbl Then
                paraminfo = CType(results(1), INVInfoClass.ParamInfoTbl)
                par.TemplateValueNumber = tmpVarValue
                par.TemplateValue = paraminfo.GetUserValueStringCulture()
            End If

            '-----------------------------
            par.Unit = paraminfo.Unit

            Select Case paraminfo.DisplayKind
                Case "SimpleValue"
                    par.DefaultValue = paraminfo.DefaultValue.ToString(paraminfo.NumberFormat)
                    par.Range = paraminfo.GetRangeString()
                    par.DataType = TemplateParameterDataType.String

                Case "Menu"
                    Dim pIdx As Integer = paraminfo.GetValueIndex(paraminfo.UserValue)
                    Dim dIdx As Integer = paraminfo.GetValueIndex(paraminfo.DefaultValue)

                    ' Unlike AddVariable, the default becomes a label whenever its index is found,
                    ' without calling ValidateValue.
                    If dIdx >= 0 Then
                        par.DefaultValue = paraminfo.MenuLabel(dIdx)
                    Else
                        par.DefaultValue = CType(paraminfo.DefaultValue, String)
                    End If

                    par.Range = ""
                    par.DataType = TemplateParameterDataType.List

                Case "MenuOnly"
                    Dim pIdx As Integer = paraminfo.GetValueIndex(paraminfo.UserValue)
                    Dim dIdx As Integer = paraminfo.GetValueIndex(paraminfo.DefaultValue)

                    If dIdx >= 0 Then
                        par.DefaultValue = paraminfo.MenuLabel(dIdx)
                    Else
                        par.DefaultValue = CType(paraminfo.DefaultValue, String)
                    End If

                    par.Range = ""
                    par.DataType = TemplateParameterDataType.List
            End Select

            ' Hidden or read-only parameters are Invalid whatever their value; otherwise the user
            ' value decides between Valid and Suspect, so a visible, writable parameter whose user
            ' value fails ValidateValue becomes Suspect.
            If Not paraminfo.Visible Or Not paraminfo.Write Then
                par.Quality = TemplateParameterValueQuality.Invalid
            ElseIf paraminfo.ValidateValue(paraminfo.UserValue) Then
                par.Quality = TemplateParameterValueQuality.Valid
            Else
                par.Quality = TemplateParameterValueQuality.Suspect
            End If

            par.SelectableItems = iic.GetSelectableMenuLabelList(parametername)

            ' Stored back under the same key so the refreshed fields replace the old entry.
            Me._params(parametername) = par
        End If

        Return True
    End Function

    Public Function Clone() As UserTemplateData
        ' The fresh TemplateInfo made by this constructor is overwritten at once with this
        ' object's Info. The new dictionary copies the current entries, so adding or removing
        ' parameters on the clone leaves the original's dictionary unchanged.
        Dim obj As UserTemplateData = New UserTemplateData(Me._info.ID)
        obj._info = Me._info
        obj._params = New Dictionary(Of String, TemplateParameter)(Me._params)
        Return obj
    End Function

#End Region


End Class
