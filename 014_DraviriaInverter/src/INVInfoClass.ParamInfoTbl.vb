Imports System.Globalization

Partial Public Class INVInfoClass

    ''' <summary>
    ''' The text forms of a parameter for lists, templates and the wizards: numbers with the
    ''' parameter's decimal places, menu labels (parallel to Values), ranges with unit,
    ''' and the check of a value against the range and the permitted values.
    ''' </summary>
    Partial Public Structure ParamInfoTbl

        Private ReadOnly Property IsMenu() As Boolean
            Get
                Return DisplayKind = "Menu" OrElse DisplayKind = "MenuOnly"
            End Get
        End Property

        ''' <summary>.NET format of the value: "F" and the decimal places.</summary>
        Public ReadOnly Property NumberFormat() As String
            Get
                Return "F" & Math.Max(0, DecimalPlaces).ToString(CultureInfo.InvariantCulture)
            End Get
        End Property

        ''' <summary>The menu's labels as DtmParameter names its entries: ValueStrings ("1:Terminal") for a "Menu", Strings for a "MenuOnly".</summary>
        Private ReadOnly Property MenuLabels() As String()
            Get
                Return If(DisplayKind = "Menu" AndAlso ValueStrings IsNot Nothing, ValueStrings, Strings)
            End Get
        End Property

        Public Function MenuLabel(ByVal index As Integer) As String
            If MenuLabels Is Nothing OrElse index < 0 OrElse index >= MenuLabels.Length Then Return String.Empty
            Return MenuLabels(index)
        End Function

        Public Function GetMenuLabelList() As String()
            If MenuLabels Is Nothing Then Return New String() {}
            Return CType(MenuLabels.Clone(), String())
        End Function

        Public Function GetCurrentMenuString() As String
            Return MenuLabel(GetValueIndex(CInt(UserValue)))
        End Function

        Private Function ValueText(ByVal value As Double, ByVal culture As CultureInfo) As String
            If IsMenu Then
                Dim idx As Integer = GetValueIndex(CInt(value))
                If idx >= 0 Then Return MenuLabel(idx)
            End If
            Return value.ToString(NumberFormat, culture)
        End Function

        Public Function GetUserValueString() As String
            Return ValueText(UserValue, CultureInfo.InvariantCulture)
        End Function

        Public Function GetUserValueStringCulture() As String
            Return ValueText(UserValue, CultureInfo.CurrentCulture)
        End Function

        Public Function GetDefaultValueStringCulture() As String
            Return ValueText(DefaultValue, CultureInfo.CurrentCulture)
        End Function

        ''' <summary>The help text of a menu value (ValueHelp, else its label).</summary>
        Public Function GetValuesHelp(ByVal value As Double) As String
            Dim idx As Integer = GetValueIndex(CInt(value))
            If idx < 0 Then Return String.Empty
            If ValueHelp IsNot Nothing AndAlso idx < ValueHelp.Length AndAlso Not String.IsNullOrEmpty(ValueHelp(idx)) Then Return ValueHelp(idx)
            Return MenuLabel(idx)
        End Function

        ''' <summary>"min - max" in the current culture, with the permitted single values after it.</summary>
        Public Function GetRangeString() As String
            Dim s As String = MinValue.ToString(NumberFormat, CultureInfo.CurrentCulture) & " - " & MaxValue.ToString(NumberFormat, CultureInfo.CurrentCulture)
            If PermissionValue IsNot Nothing Then
                For Each v As Double In PermissionValue
                    s &= ", " & v.ToString(NumberFormat, CultureInfo.CurrentCulture)
                Next
            End If
            Return s
        End Function

        ''' <summary>The unit and the range scaled by factor, e.g. "Hz (0.00 - 400.00)"; unitText replaces the unit.</summary>
        Public Function GetUnitRangeString(Optional ByVal factor As Double = 1, Optional ByVal unitText As String = Nothing, Optional ByVal appendUnit As Boolean = True) As String
            Dim u As String = If(unitText, Unit)
            Dim fmt As String = NumberFormat
            Dim range As String = "(" & (MinValue * factor).ToString(fmt, CultureInfo.CurrentCulture) & " - " & (MaxValue * factor).ToString(fmt, CultureInfo.CurrentCulture) & ")"
            If appendUnit AndAlso Not String.IsNullOrEmpty(u) Then Return u & " " & range
            Return range
        End Function

        ''' <summary>A menu value must be one of Values; a number must lie in the range or be a permitted value.</summary>
        Public Function ValidateValue(ByVal value As Double) As Boolean
            If IsMenu AndAlso Values IsNot Nothing Then Return GetValueIndex(CInt(value)) >= 0 AndAlso CInt(value) = value
            If PermissionValue IsNot Nothing AndAlso Array.IndexOf(PermissionValue, value) >= 0 Then Return True
            Return MinValue <= value AndAlso value <= MaxValue
        End Function

        ''' <summary>
        ''' Sets the user value from text in the current culture (or a menu label); value gets the
        ''' number. False when the text is neither.
        ''' </summary>
        Public Function SetUserValueCulture(ByVal text As String, ByRef value As Double) As Boolean
            If text Is Nothing Then Return False
            If IsMenu AndAlso Strings IsNot Nothing Then
                Dim idx As Integer = Array.IndexOf(Strings, text)
                If idx >= 0 AndAlso Values IsNot Nothing AndAlso idx < Values.Length Then
                    value = Values(idx)
                    UserValue = value
                    UserDisp = value.ToString(CultureInfo.InvariantCulture)
                    Return True
                End If
            End If
            If Not Double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, value) Then Return False
            UserValue = value
            UserDisp = value.ToString(CultureInfo.InvariantCulture)
            Return True
        End Function
    End Structure

End Class
