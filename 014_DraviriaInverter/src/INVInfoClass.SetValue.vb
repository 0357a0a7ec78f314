' Turns the condition strings parsed from an inverter parameter definition into the working
' numeric values, display strings, flags, units and decimal places held in INVInfo.ParamInfo, and
' splits "id:name" style list strings into tables. SetValue and SetDefMinMaxValue share one
' pattern: a condition that is a single literal number or hex value is stored at once and its flag
' cleared, while anything else sets the flag so a later parser can evaluate it. Both read only the
' first condition part of each kind. GetAddrToSize looks a parameter up by its address, taking the
' trip point that mFdtInterfaceImpl currently selects into account. Option Strict Off is what lets
' hex strings and other strings be assigned to numeric fields here without explicit conversions.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports System.Globalization

Partial Public Class INVInfoClass

#Region " Parser "

	''' <summary>
	''' Walks every ParamInfo entry and fills in Def, User, Min, Max, PermValue, Unit and the two
	''' decimal-place settings for it. Always returns True, and does nothing when ParamInfo is
	''' Nothing or empty.
	''' </summary>
	Public Function SetValue() As Boolean
		Dim i, j As Integer
		Dim dVal As Double
		Dim n2v, sval As String
		Dim revalue As Double

		SetValue = True
		If IsNothing(INVInfo.ParamInfo) = False AndAlso INVInfo.ParamInfo.Length > 0 Then
			For i = 0 To INVInfo.ParamInfo.Length - 1
				' revalue is reset to 1.0 for each parameter and dVal is always 1.0, so each (x *
				' dVal) / revalue below gives back the parsed value unchanged (e.g. "12.5" gives
				' 12.5). Changing either factor rescales Def, User, Min, Max and PermValue alike.
				revalue = 1.0#
				' Only DefConditionPart(0) is examined and later condition parts are ignored. If
				' its parts array is Nothing, DefFlag and the values keep whatever they held
				' before.
				If IsNothing(INVInfo.ParamInfo(i).DefConditionPart) = False AndAlso 1 <= INVInfo.ParamInfo(i).DefConditionPart.Length Then
					If IsNothing(INVInfo.ParamInfo(i).DefConditionPart(0).parts) = False Then
						If INVInfo.ParamInfo(i).DefConditionPart(0).parts.Length = 1 Then
							sval = INVInfo.ParamInfo(i).DefConditionPart(0).parts(0)
							' The number test runs before the hex test, so a string that passes
							' both goes through Double.Parse. The invariant culture makes "1.5"
							' read as 1.5 even on a machine whose locale uses a comma as the
							' decimal separator.
							If isNumberInvariant(TrimString(sval)) Then
								INVInfo.ParamInfo(i).DefFlag = False
								INVInfo.ParamInfo(i).DefaultValue = Double.Parse(TrimString(sval), CultureInfo.InvariantCulture)
								dVal = 1.0#
								INVInfo.ParamInfo(i).DefValue = (INVInfo.ParamInfo(i).DefaultValue * dVal) / revalue
								' A literal default also seeds UserValue. The User block below
								' runs after this one, so a literal user condition overwrites it,
								' while a variable user condition leaves the default in place.
								INVInfo.ParamInfo(i).UserValue = INVInfo.ParamInfo(i).DefValue
							ElseIf isHexInvariant(TrimString(sval)) Then
								INVInfo.ParamInfo(i).DefFlag = False
								' The trimmed hex string is assigned directly, and Option Strict
								' Off converts it at run time by Visual Basic conversion rules
								' rather than by Double.Parse.
								INVInfo.ParamInfo(i).DefaultValue = TrimString(sval)
								dVal = 1.0#
								INVInfo.ParamInfo(i).DefValue = (INVInfo.ParamInfo(i).DefaultValue * dVal) / revalue
								INVInfo.ParamInfo(i).UserValue = INVInfo.ParamInfo(i).DefValue
							Else
								'DefConditionに複数の値か、変数が含まれていた
								INVInfo.ParamInfo(i).DefFlag = True
							End If
						Else
							'DefConditionに複数の値か、変数が含まれていた
							INVInfo.ParamInfo(i).DefFlag = True
						End If
					End If
				End If
				If IsNothing(INVInfo.ParamInfo(i).UserConditionPart) = False AndAlso 1 <= INVInfo.ParamInfo(i).UserConditionPart.Length Then
					If IsNothing(INVInfo.ParamInfo(i).UserConditionPart(0).parts) = False Then
						If INVInfo.ParamInfo(i).UserConditionPart(0).parts.Length = 1 Then
							sval = INVInfo.ParamInfo(i).UserConditionPart(0).parts(0)
							' The same number-then-hex order decides how the user condition is
							' read. A literal sets both UserValue and its display text, and clears
							' UserFlag.
							If isNumberInvariant(TrimString(sval)) Then
								INVInfo.ParamInfo(i).UserFlag = False
								dVal = 1.0#
								INVInfo.ParamInfo(i).UserValue = (Double.Parse(TrimString(sval), CultureInfo.InvariantCulture) * dVal) / revalue
								' UserDisp is the invariant-culture text of the stored number, not
								' the source string, so "1.50" is displayed as "1.5".
								INVInfo.ParamInfo(i).UserDisp = INVInfo.ParamInfo(i).UserValue.ToString(CultureInfo.InvariantCulture)
							ElseIf isHexInvariant(TrimString(sval)) Then
								INVInfo.ParamInfo(i).UserFlag = False
								dVal = 1.0#
								' The hex string is multiplied by dVal, and late conversion under
								' Option Strict Off turns it into a number before the arithmetic.
								INVInfo.ParamInfo(i).UserValue = (TrimString(sval) * dVal) / revalue
								INVInfo.ParamInfo(i).UserDisp = INVInfo.ParamInfo(i).UserValue.ToString(CultureInfo.InvariantCulture)
							Else
								'UserConditionに複数の値か、変数が含まれていた
								INVInfo.ParamInfo(i).UserFlag = True
							End If
						Else
							'UserConditionに複数の値か、変数が含まれていた
							INVInfo.ParamInfo(i).UserFlag = True
						End If
					End If
				End If
				' Min follows the same pattern as User: a literal sets MinValue and MinDisp and
				' clears MinFlag, and anything else only sets MinFlag.
				If IsNothing(INVInfo.ParamInfo(i).MinConditionPart) = False AndAlso 1 <= INVInfo.ParamInfo(i).MinConditionPart.Length Then
					If IsNothing(INVInfo.ParamInfo(i).MinConditionPart(0).parts) = False Then
						If INVInfo.ParamInfo(i).MinConditionPart(0).parts.Length = 1 Then
							sval = INVInfo.ParamInfo(i).MinConditionPart(0).parts(0)
							If isNumberInvariant(TrimString(sval)) Then
								INVInfo.ParamInfo(i).MinFlag = False
								dVal = 1.0#
								INVInfo.ParamInfo(i).MinValue = (Double.Parse(TrimString(sval), CultureInfo.InvariantCulture) * dVal) / revalue
								INVInfo.ParamInfo(i).MinDisp = INVInfo.ParamInfo(i).MinValue.ToString(CultureInfo.InvariantCulture)
							ElseIf isHexInvariant(TrimString(sval)) Then
								INVInfo.ParamInfo(i).MinFlag = False
								dVal = 1.0#
								INVInfo.ParamInfo(i).MinValue = (TrimString(sval) * dVal) / revalue
								INVInfo.ParamInfo(i).MinDisp = INVInfo.ParamInfo(i).MinValue.ToString(CultureInfo.InvariantCulture)
							Else
								'MinConditionに複数の値か、変数が含まれていた
								INVInfo.ParamInfo(i).MinFlag = True
							End If
						Else
							'MinConditionに複数の値か、変数が含まれていた
							INVInfo.ParamInfo(i).MinFlag = True
						End If
					End If
				End If
				' Max mirrors Min exactly, with its own flag, value and display string.
				If IsNothing(INVInfo.ParamInfo(i).MaxConditionPart) = False AndAlso 1 <= INVInfo.ParamInfo(i).MaxConditionPart.Length Then
					If IsNothing(INVInfo.ParamInfo(i).MaxConditionPart(0).parts) = False Then
						If INVInfo.ParamInfo(i).MaxConditionPart(0).parts.Length = 1 Then
							sval = INVInfo.ParamInfo(i).MaxConditionPart(0).parts(0)
							If isNumberInvariant(TrimString(sval)) Then
								INVInfo.ParamInfo(i).MaxFlag = False
								dVal = 1.0#
								INVInfo.ParamInfo(i).MaxValue = (Double.Parse(TrimString(sval), CultureInfo.InvariantCulture) * dVal) / revalue
								INVInfo.ParamInfo(i).MaxDisp = INVInfo.ParamInfo(i).MaxValue.ToString(CultureInfo.InvariantCulture)
							ElseIf isHexInvariant(TrimString(sval)) Then
								INVInfo.ParamInfo(i).MaxFlag = False
								dVal = 1.0#
								INVInfo.ParamInfo(i).MaxValue = (TrimString(sval) * dVal) / revalue
								INVInfo.ParamInfo(i).MaxDisp = INVInfo.ParamInfo(i).MaxValue.ToString(CultureInfo.InvariantCulture)
							Else
								'MaxConditionに複数の値か、変数が含まれていた
								INVInfo.ParamInfo(i).MaxFlag = True
							End If
						Else
							'MaxConditionに複数の値か、変数が含まれていた
							INVInfo.ParamInfo(i).MaxFlag = True
						End If
					End If
				End If
				' PermValue is reallocated to PermissionValue's length on every call, which
				' discards its earlier contents. Each element j is copied through the same scale
				' factors. A Nothing or empty PermissionValue leaves PermValue as it was.
				If IsNothing(INVInfo.ParamInfo(i).PermissionValue) = False AndAlso 1 <= INVInfo.ParamInfo(i).PermissionValue.Length Then
					ReDim INVInfo.ParamInfo(i).PermValue(INVInfo.ParamInfo(i).PermissionValue.Length - 1)
					For j = 0 To INVInfo.ParamInfo(i).PermissionValue.Length - 1
						dVal = 1.0#
						INVInfo.ParamInfo(i).PermValue(j) = (INVInfo.ParamInfo(i).PermissionValue(j) * dVal) / revalue
					Next
				End If

				' Only parts(0) of the unit condition is split on ".". Exactly two pieces whose
				' second is "valuestring" or "unit" mark the unit for later analysis: "p.unit"
				' splits into ["p","unit"], but "a.b.unit" gives three pieces and is not matched.
				If IsNothing(INVInfo.ParamInfo(i).UnitConditionPart) = False AndAlso 1 <= INVInfo.ParamInfo(i).UnitConditionPart.Length Then
					If IsNothing(INVInfo.ParamInfo(i).UnitConditionPart(0).parts) = False Then
						n2v = INVInfo.ParamInfo(i).UnitConditionPart(0).parts(0)
						Dim n4() As String = n2v.Split(CType(".", Char))
						If n4.Length = 2 Then
							If n4(1) = "valuestring" Then
								INVInfo.ParamInfo(i).IsUnitAnalysis = True
							ElseIf n4(1) = "unit" Then
								INVInfo.ParamInfo(i).IsUnitAnalysis = True
							End If
						End If
						' IsUnitAnalysis is only ever set to True before this test and never
						' cleared, so a True left by an earlier call skips the direct assignment.
						' Example: a single part "mm" gives Unit = "mm", while two or more parts
						' set the analysis flag.
						If INVInfo.ParamInfo(i).IsUnitAnalysis = False Then
							If INVInfo.ParamInfo(i).UnitConditionPart(0).parts.Length = 1 Then
								'valueが単一の場合はそのまま設定する
								INVInfo.ParamInfo(i).Unit = INVInfo.ParamInfo(i).UnitConditionPart(0).parts(0)
								INVInfo.ParamInfo(i).IsUnitAnalysis = False
							Else
								'valueが複数の場合は、後でパーサで解析する為の設定を行う
								INVInfo.ParamInfo(i).IsUnitAnalysis = True
							End If
						End If
					End If
				End If

				' Same scheme as the unit block, with "decimalplaces" as the only keyword after
				' the dot.
				If IsNothing(INVInfo.ParamInfo(i).DecimalPlacesConditionPart) = False AndAlso 1 <= INVInfo.ParamInfo(i).DecimalPlacesConditionPart.Length Then
					If IsNothing(INVInfo.ParamInfo(i).DecimalPlacesConditionPart(0).parts) = False Then
						n2v = INVInfo.ParamInfo(i).DecimalPlacesConditionPart(0).parts(0)
						Dim n4() As String = n2v.Split(CType(".", Char))
						If n4.Length = 2 Then
							If n4(1) = "decimalplaces" Then
								INVInfo.ParamInfo(i).IsDecimalPlacesAnalysis = True
							End If
						End If
						If INVInfo.ParamInfo(i).IsDecimalPlacesAnalysis = False Then
							If INVInfo.ParamInfo(i).DecimalPlacesConditionPart(0).parts.Length = 1 Then
								'valueが単一の場合はそのまま設定する
								INVInfo.ParamInfo(i).DecimalPlaces = INVInfo.ParamInfo(i).DecimalPlacesConditionPart(0).parts(0)
								INVInfo.ParamInfo(i).IsDecimalPlacesAnalysis = False
							Else
								'valueが複数の場合は、後でパーサで解析する為の設定を行う
								INVInfo.ParamInfo(i).IsDecimalPlacesAnalysis = True
							End If
						End If
					End If
				End If

				' DisplayDecimalPlaces is tested with the same keyword but keeps its own flag, so
				' it is decided independently of DecimalPlaces.
				If IsNothing(INVInfo.ParamInfo(i).DisplayDecimalPlacesConditionPart) = False AndAlso 1 <= INVInfo.ParamInfo(i).DisplayDecimalPlacesConditionPart.Length Then
					If IsNothing(INVInfo.ParamInfo(i).DisplayDecimalPlacesConditionPart(0).parts) = False Then
						n2v = INVInfo.ParamInfo(i).DisplayDecimalPlacesConditionPart(0).parts(0)
						Dim n4() As String = n2v.Split(CType(".", Char))
						If n4.Length = 2 Then
							If n4(1) = "decimalplaces" Then
								INVInfo.ParamInfo(i).IsDisplayDecimalPlacesAnalysis = True
							End If
						End If
						If INVInfo.ParamInfo(i).IsDisplayDecimalPlacesAnalysis = False Then
							If INVInfo.ParamInfo(i).DisplayDecimalPlacesConditionPart(0).parts.Length = 1 Then
								'valueが単一の場合はそのまま設定する
								INVInfo.ParamInfo(i).DisplayDecimalPlaces = INVInfo.ParamInfo(i).DisplayDecimalPlacesConditionPart(0).parts(0)
								INVInfo.ParamInfo(i).IsDisplayDecimalPlacesAnalysis = False
							Else
								'valueが複数の場合は、後でパーサで解析する為の設定を行う
								INVInfo.ParamInfo(i).IsDisplayDecimalPlacesAnalysis = True
							End If
						End If
					End If
				End If

			Next i
		End If
	End Function
	''' <summary>
	''' デフォルト、Min.Max.の値を単位を考慮せずに表示単位で設定する(PDN解析前に初期設定を行う)
	''' </summary>
	Public Function SetDefMinMaxValue() As Boolean
		' Same walk as SetValue, with three differences: a literal default does not seed
		' UserValue, a non-literal default is evaluated immediately through GetDefValue, and the
		' user condition only sets UserFlag without storing a value or display text. The
		' PermValue, Unit and decimal-place blocks are identical. Always returns True.
		Dim i, j As Integer
		Dim dVal As Double
		Dim n2v, sval As String

		Dim revalue As Double

		SetDefMinMaxValue = True
		If IsNothing(INVInfo.ParamInfo) = False AndAlso INVInfo.ParamInfo.Length > 0 Then
			For i = 0 To INVInfo.ParamInfo.Length - 1
				revalue = 1.0#
				If IsNothing(INVInfo.ParamInfo(i).DefConditionPart) = False AndAlso 1 <= INVInfo.ParamInfo(i).DefConditionPart.Length Then
					If IsNothing(INVInfo.ParamInfo(i).DefConditionPart(0).parts) = False Then
						If INVInfo.ParamInfo(i).DefConditionPart(0).parts.Length = 1 Then
							sval = INVInfo.ParamInfo(i).DefConditionPart(0).parts(0)
							If isNumberInvariant(TrimString(sval)) Then
								INVInfo.ParamInfo(i).DefFlag = False
								INVInfo.ParamInfo(i).DefaultValue = Double.Parse(TrimString(sval), CultureInfo.InvariantCulture)
								dVal = 1.0#
								INVInfo.ParamInfo(i).DefValue = (INVInfo.ParamInfo(i).DefaultValue * dVal) / revalue
							ElseIf isHexInvariant(TrimString(sval)) Then
								INVInfo.ParamInfo(i).DefFlag = False
								' As in SetValue, the hex string reaches DefaultValue through
								' implicit conversion under Option Strict Off.
								INVInfo.ParamInfo(i).DefaultValue = TrimString(sval)
								dVal = 1.0#
								INVInfo.ParamInfo(i).DefValue = (INVInfo.ParamInfo(i).DefaultValue * dVal) / revalue
							Else
								'DefConditionに複数の値か、変数が含まれていた
								INVInfo.ParamInfo(i).DefFlag = True
								' GetDefValue receives the parameter index and the current
								' DefValue. Its result, divided by revalue (1.0), goes into
								' DefaultValue, and DefValue is not assigned here.
								INVInfo.ParamInfo(i).DefaultValue = GetDefValue(i, INVInfo.ParamInfo(i).DefValue) / revalue
							End If
						Else
							'DefConditionに複数の値か、変数が含まれていた
							INVInfo.ParamInfo(i).DefFlag = True
							' Same evaluation as above for the case where the default condition
							' has several parts.
							INVInfo.ParamInfo(i).DefaultValue = GetDefValue(i, INVInfo.ParamInfo(i).DefValue) / revalue
						End If
					End If
				End If
				If IsNothing(INVInfo.ParamInfo(i).UserConditionPart) = False AndAlso 1 <= INVInfo.ParamInfo(i).UserConditionPart.Length Then
					If IsNothing(INVInfo.ParamInfo(i).UserConditionPart(0).parts) = False Then
						If INVInfo.ParamInfo(i).UserConditionPart(0).parts.Length = 1 Then
							sval = INVInfo.ParamInfo(i).UserConditionPart(0).parts(0)
							' Only the flags are decided here. UserValue and UserDisp keep
							' whatever they held before this call.
							If isNumberInvariant(TrimString(sval)) Then
								INVInfo.ParamInfo(i).UserFlag = False
								dVal = 1.0#
							ElseIf isHexInvariant(TrimString(sval)) Then
								INVInfo.ParamInfo(i).UserFlag = False
								dVal = 1.0#
							Else
								'UserConditionに複数の値か、変数が含まれていた
								INVInfo.ParamInfo(i).UserFlag = True
							End If
						Else
							'UserConditionに複数の値か、変数が含まれていた
							INVInfo.ParamInfo(i).UserFlag = True
						End If
					End If
				End If

				' Min and Max are handled exactly as in SetValue, so for literal bounds both
				' methods leave the same MinValue/MinDisp and MaxValue/MaxDisp.
				If IsNothing(INVInfo.ParamInfo(i).MinConditionPart) = False AndAlso 1 <= INVInfo.ParamInfo(i).MinConditionPart.Length Then
					If IsNothing(INVInfo.ParamInfo(i).MinConditionPart(0).parts) = False Then
						If INVInfo.ParamInfo(i).MinConditionPart(0).parts.Length = 1 Then
							sval = INVInfo.ParamInfo(i).MinConditionPart(0).parts(0)
							If isNumberInvariant(TrimString(sval)) Then
								INVInfo.ParamInfo(i).MinFlag = False
								dVal = 1.0#
								INVInfo.ParamInfo(i).MinValue = (Double.Parse(TrimString(sval), CultureInfo.InvariantCulture) * dVal) / revalue
								INVInfo.ParamInfo(i).MinDisp = INVInfo.ParamInfo(i).MinValue.ToString(CultureInfo.InvariantCulture)
							ElseIf isHexInvariant(TrimString(sval)) Then
								INVInfo.ParamInfo(i).MinFlag = False
								dVal = 1.0#
								INVInfo.ParamInfo(i).MinValue = (TrimString(sval) * dVal) / revalue
								INVInfo.ParamInfo(i).MinDisp = INVInfo.ParamInfo(i).MinValue.ToString(CultureInfo.InvariantCulture)
							Else
								'MinConditionに複数の値か、変数が含まれていた
								INVInfo.ParamInfo(i).MinFlag = True
							End If
						Else
							'MinConditionに複数の値か、変数が含まれていた
							INVInfo.ParamInfo(i).MinFlag = True
						End If
					End If
				End If

				If IsNothing(INVInfo.ParamInfo(i).MaxConditionPart) = False AndAlso 1 <= INVInfo.ParamInfo(i).MaxConditionPart.Length Then
					If IsNothing(INVInfo.ParamInfo(i).MaxConditionPart(0).parts) = False Then
						If INVInfo.ParamInfo(i).MaxConditionPart(0).parts.Length = 1 Then
							sval = INVInfo.ParamInfo(i).MaxConditionPart(0).parts(0)
							If isNumberInvariant(TrimString(sval)) Then
								INVInfo.ParamInfo(i).MaxFlag = False
								dVal = 1.0#
								INVInfo.ParamInfo(i).MaxValue = (Double.Parse(TrimString(sval), CultureInfo.InvariantCulture) * dVal) / revalue
								INVInfo.ParamInfo(i).MaxDisp = INVInfo.ParamInfo(i).MaxValue.ToString(CultureInfo.InvariantCulture)
							ElseIf isHexInvariant(TrimString(sval)) Then
								INVInfo.ParamInfo(i).MaxFlag = False
								dVal = 1.0#
								INVInfo.ParamInfo(i).MaxValue = (TrimString(sval) * dVal) / revalue
								INVInfo.ParamInfo(i).MaxDisp = INVInfo.ParamInfo(i).MaxValue.ToString(CultureInfo.InvariantCulture)
							Else
								'MaxConditionに複数の値か、変数が含まれていた
								INVInfo.ParamInfo(i).MaxFlag = True
							End If
						Else
							'MaxConditionに複数の値か、変数が含まれていた
							INVInfo.ParamInfo(i).MaxFlag = True
						End If
					End If
				End If

				' Reallocates and copies PermValue just as SetValue does.
				If IsNothing(INVInfo.ParamInfo(i).PermissionValue) = False AndAlso 1 <= INVInfo.ParamInfo(i).PermissionValue.Length Then
					ReDim INVInfo.ParamInfo(i).PermValue(INVInfo.ParamInfo(i).PermissionValue.Length - 1)
					For j = 0 To INVInfo.ParamInfo(i).PermissionValue.Length - 1
						dVal = 1.0#
						INVInfo.ParamInfo(i).PermValue(j) = (INVInfo.ParamInfo(i).PermissionValue(j) * dVal) / revalue
					Next
				End If

				' Unit detection identical to SetValue, including the one-way True on
				' IsUnitAnalysis.
				If IsNothing(INVInfo.ParamInfo(i).UnitConditionPart) = False AndAlso 1 <= INVInfo.ParamInfo(i).UnitConditionPart.Length Then
					If IsNothing(INVInfo.ParamInfo(i).UnitConditionPart(0).parts) = False Then
						n2v = INVInfo.ParamInfo(i).UnitConditionPart(0).parts(0)
						Dim n4() As String = n2v.Split(CType(".", Char))
						If n4.Length = 2 Then
							If n4(1) = "valuestring" Then
								INVInfo.ParamInfo(i).IsUnitAnalysis = True
							ElseIf n4(1) = "unit" Then
								INVInfo.ParamInfo(i).IsUnitAnalysis = True
							End If
						End If
						If INVInfo.ParamInfo(i).IsUnitAnalysis = False Then
							If INVInfo.ParamInfo(i).UnitConditionPart(0).parts.Length = 1 Then
								'valueが単一の場合はそのまま設定する
								INVInfo.ParamInfo(i).Unit = INVInfo.ParamInfo(i).UnitConditionPart(0).parts(0)
								INVInfo.ParamInfo(i).IsUnitAnalysis = False
							Else
								'valueが複数の場合は、後でパーサで解析する為の設定を行う
								INVInfo.ParamInfo(i).IsUnitAnalysis = True
							End If
						End If
					End If
				End If

				' Decimal places handled as in SetValue.
				If IsNothing(INVInfo.ParamInfo(i).DecimalPlacesConditionPart) = False AndAlso 1 <= INVInfo.ParamInfo(i).DecimalPlacesConditionPart.Length Then
					If IsNothing(INVInfo.ParamInfo(i).DecimalPlacesConditionPart(0).parts) = False Then
						n2v = INVInfo.ParamInfo(i).DecimalPlacesConditionPart(0).parts(0)
						Dim n4() As String = n2v.Split(CType(".", Char))
						If n4.Length = 2 Then
							If n4(1) = "decimalplaces" Then
								INVInfo.ParamInfo(i).IsDecimalPlacesAnalysis = True
							End If
						End If
						If INVInfo.ParamInfo(i).IsDecimalPlacesAnalysis = False Then
							If INVInfo.ParamInfo(i).DecimalPlacesConditionPart(0).parts.Length = 1 Then
								'valueが単一の場合はそのまま設定する
								INVInfo.ParamInfo(i).DecimalPlaces = INVInfo.ParamInfo(i).DecimalPlacesConditionPart(0).parts(0)
								INVInfo.ParamInfo(i).IsDecimalPlacesAnalysis = False
							Else
								'valueが複数の場合は、後でパーサで解析する為の設定を行う
								INVInfo.ParamInfo(i).IsDecimalPlacesAnalysis = True
							End If
						End If
					End If
				End If

				' Display decimal places handled as in SetValue.
				If IsNothing(INVInfo.ParamInfo(i).DisplayDecimalPlacesConditionPart) = False AndAlso 1 <= INVInfo.ParamInfo(i).DisplayDecimalPlacesConditionPart.Length Then
					If IsNothing(INVInfo.ParamInfo(i).DisplayDecimalPlacesConditionPart(0).parts) = False Then
						n2v = INVInfo.ParamInfo(i).DisplayDecimalPlacesConditionPart(0).parts(0)
						Dim n4() As String = n2v.Split(CType(".", Char))
						If n4.Length = 2 Then
							If n4(1) = "decimalplaces" Then
								INVInfo.ParamInfo(i).IsDisplayDecimalPlacesAnalysis = True
							End If
						End If
						If INVInfo.ParamInfo(i).IsDisplayDecimalPlacesAnalysis = False Then
							If INVInfo.ParamInfo(i).DisplayDecimalPlacesConditionPart(0).parts.Length = 1 Then
								'valueが単一の場合はそのまま設定する
								INVInfo.ParamInfo(i).DisplayDecimalPlaces = INVInfo.ParamInfo(i).DisplayDecimalPlacesConditionPart(0).parts(0)
								INVInfo.ParamInfo(i).IsDisplayDecimalPlacesAnalysis = False
							Else
								'valueが複数の場合は、後でパーサで解析する為の設定を行う
								INVInfo.ParamInfo(i).IsDisplayDecimalPlacesAnalysis = True
							End If
						End If
					End If
				End If

			Next i
		End If
	End Function

#End Region

#Region " Combination "

	''' <summary>
	''' Splits each "id:name" string into ID and Name. A Nothing or empty input leaves olst
	''' untouched, because it is only reallocated when there is input.
	''' </summary>
	Public Sub GetCombinationList(ByVal ilst() As String, ByRef olst() As ListCombinationTbl)
		Dim i As Integer
		Dim ss() As String
		If IsNothing(ilst) = False AndAlso ilst.Length > 0 Then
			ReDim olst(ilst.Length - 1)
			For i = 0 To ilst.Length - 1
				' A Nothing element leaves olst(i) as ReDim created it.
				If IsNothing(ilst(i)) = False Then
					' Example: "3:Forward" gives ID 3 and Name "Forward", "Forward" alone gives ID
					' 0, and "1:A:B" gives ID 1 and Name "A" because pieces after the second are
					' ignored.
					ss = ilst(i).Split(CType(":", Char))
					If IsNothing(ss) = False Then
						If ss.Length = 1 Then
							olst(i).ID = 0
							olst(i).Name = TrimString(ss(0))
						ElseIf ss.Length >= 2 Then
							' CType raises InvalidCastException when the first piece is not
							' numeric.
							olst(i).ID = CType(TrimString(ss(0)), Integer)
							olst(i).Name = TrimString(ss(1))
						End If
					End If
				End If
			Next i
		End If
	End Sub

	''' <summary>
	''' Like GetCombinationList, but an optional third piece becomes Offset. Example: "2:Reverse:16"
	''' gives ID 2, Name "Reverse" and Offset 16, while "2:Reverse" gives Offset 0.
	''' </summary>
	Public Sub GetCombinationList2(ByVal ilst() As String, ByRef olst() As ListCombinationTbl2)
		Dim i As Integer
		Dim ss() As String
		If IsNothing(ilst) = False AndAlso ilst.Length > 0 Then
			ReDim olst(ilst.Length - 1)
			For i = 0 To ilst.Length - 1
				If IsNothing(ilst(i)) = False Then
					ss = ilst(i).Split(CType(":", Char))
					If IsNothing(ss) = False Then
						If ss.Length = 1 Then
							olst(i).ID = 0
							olst(i).Name = TrimString(ss(0))
							olst(i).Offset = 0
						ElseIf ss.Length = 2 Then
							olst(i).ID = CType(TrimString(ss(0)), Integer)
							olst(i).Name = TrimString(ss(1))
							olst(i).Offset = 0
						ElseIf ss.Length >= 3 Then
							olst(i).ID = CType(TrimString(ss(0)), Integer)
							olst(i).Name = TrimString(ss(1))
							' Offset conversion fails in the same way as ID when the text is not
							' numeric. Pieces after the third are ignored.
							olst(i).Offset = CType(TrimString(ss(2)), Integer)
						End If
					End If
				End If
			Next i
		End If
	End Sub

	''' <summary>
	''' Splits each string at its first colon only, so the name may itself contain colons: "5:Run:
	''' fast" gives 5 and "Run: fast".
	''' </summary>
	Public Sub GetCombinationList(ByVal ilst() As String, ByRef oilst() As Integer, ByRef oslst() As String)
		Dim i As Integer
		Dim ii As Integer
		If IsNothing(ilst) = False AndAlso ilst.Length > 0 Then
			ReDim oilst(ilst.Length - 1)
			ReDim oslst(ilst.Length - 1)
			For i = 0 To ilst.Length - 1
				If IsNothing(ilst(i)) = False Then
					ii = ilst(i).IndexOf(":")
					If ii > 0 Then
						' The prefix is compared without trimming, so only an exact "no" maps to
						' 0. " no" would go to the integer conversion instead.
						If ilst(i).Substring(0, ii) = "no" Then
							oilst(i) = 0
						Else
							oilst(i) = CType(ilst(i).Substring(0, ii), Integer)
						End If
						oslst(i) = TrimString(ilst(i).Substring(ii + 1))
					ElseIf ii = 0 Then
						oilst(i) = 0
						oslst(i) = TrimString(ilst(i).Substring(ii + 1))
					Else
						oilst(i) = 0
						oslst(i) = TrimString(ilst(i))
					End If
				End If
			Next i
		End If
	End Sub
	''' <summary>
	''' Finds the first parameter whose effective address equals addr and writes its Size into osz.
	''' Returns False and leaves osz unchanged when nothing matches.
	''' </summary>
	Public Function GetAddrToSize(ByVal addr As UShort, ByRef osz As Byte) As Boolean
		Dim i As Integer
		Dim pAdr As UInteger
		GetAddrToSize = False
		If IsNothing(Me.INVInfo) = False AndAlso IsNothing(Me.INVInfo.ParamInfo) = False AndAlso Me.INVInfo.ParamInfo.Length > 0 Then
			For i = 0 To Me.INVInfo.ParamInfo.Length - 1

				If IsNothing(Me.INVInfo.ParamInfo(i).TripPointToAddress) = False Then
					' A per-trip-point address is used only when the table is non-empty and the
					' current TripPoint indexes into it. Example: with two entries, TripPoint 1
					' picks entry 1, while TripPoint 2 falls back to Address. And evaluates both
					' operands.
					If 0 < Me.INVInfo.ParamInfo(i).TripPointToAddress.Length And mFdtInterfaceImpl.TripPoint < Me.INVInfo.ParamInfo(i).TripPointToAddress.Length Then
						pAdr = Me.INVInfo.ParamInfo(i).TripPointToAddress(mFdtInterfaceImpl.TripPoint)
					Else
						pAdr = Me.INVInfo.ParamInfo(i).Address
					End If
				Else
					pAdr = Me.INVInfo.ParamInfo(i).Address
				End If

				' The first match wins, so a later parameter with the same effective address is
				' never reached.
				If pAdr = addr Then
					' CType to Byte raises OverflowException for sizes outside 0 to 255.
					osz = CType(Me.INVInfo.ParamInfo(i).Size, Byte)
					GetAddrToSize = True
					Exit For
				End If
			Next i
		End If
	End Function
#End Region

End Class
