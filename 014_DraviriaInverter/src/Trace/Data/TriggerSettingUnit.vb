' Reads one trigger unit: which trigger source is selected, how it triggers, and at what level.
' The selection value looks up an item whose source type (analog, digital or trip) decides which
' further registers are read. The copy and blank constructors fill the same fields without reading
' the inverter.
Imports Draviria.Inverter.Parameter
Namespace Trace.Data
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class TriggerSettingUnit
        ''' <summary>
        ''' Raw selection code, which also keys the item lookup in Item_TriggerSelect.
        ''' </summary>
        Public Selection As Double
        ''' <summary>
        ''' Trigger action code from the analog or the digital action register, depending on the
        ''' source type.
        ''' </summary>
        Public Action As Double
        ''' <summary>
        ''' Trigger level: read only for analog sources and fixed at 0 for digital ones.
        ''' </summary>
        Public Level As Double

        Private mIsValid As Boolean = False
        Public Property isValid() As Boolean
            Get
                Return mIsValid
            End Get
            Set(ByVal value As Boolean)
                mIsValid = value
            End Set
        End Property

        Public Sub New(ByVal number As Integer, ByVal invTraceInfo As InvTraceInfoClass, ByVal dataAccess As DataAccess)
            Call InitializeMember(number, invTraceInfo, dataAccess)
        End Sub
        Public Sub New(ByVal newValue As TriggerSettingUnit)
            If (newValue Is Nothing) Then
                Call InitializeMember()
            Else
                With newValue
                    Selection = .Selection
                    Action = .Action
                    Level = .Level
                    mIsValid = .isValid
                End With
            End If
        End Sub
        Public Sub New()
            Call InitializeMember()
            mIsValid = False
        End Sub

        '=========================================================================================
        '管理パラメータ取得
        '-----------------------------------------------------------------------------------------
        Private Sub InitializeMember(ByVal number As Integer, ByVal invTraceInfo As InvTraceInfoClass, ByVal dataAccess As DataAccess)
            ' Starting invalid means the exit for an unknown type leaves the unit unusable.
            mIsValid = False

            Dim paramInfoTbl As INVInfoClass.ParamInfoTbl
            paramInfoTbl = New INVInfoClass.ParamInfoTbl

            '選択項目の取得・設定
            Dim sectTriggerUnit As InvTraceInfoClass.Section_TriggerUnit
            sectTriggerUnit = invTraceInfo.SectTriggerUnit(number)
            ' A missing register or failed read leaves Selection unset without exiting.
            If (sectTriggerUnit.RegName_TriggerSelect IsNot Nothing) Then
                If (dataAccess.GetParam(sectTriggerUnit.RegName_TriggerSelect.regname, paramInfoTbl) = True) Then
                    Selection = paramInfoTbl.UserValue
                End If
            End If

            'トリガ変数種別毎に処理
            Dim type As TriggerSrcType
            type = TriggerSrcType.Analog
            ' Looks up the item by the user value currently in paramInfoTbl. Its type picks one of
            ' three branches, and any other type exits invalid.
            If (sectTriggerUnit.Item_TriggerSelect.Item(paramInfoTbl.UserValue).type = TriggerSrcType.Analog) Then
                'アナログ変数
                type = TriggerSrcType.Analog
            ElseIf (sectTriggerUnit.Item_TriggerSelect.Item(paramInfoTbl.UserValue).type = TriggerSrcType.Digital) Then
                'デジタル変数
                type = TriggerSrcType.Digital
            ElseIf (sectTriggerUnit.Item_TriggerSelect.Item(paramInfoTbl.UserValue).type = TriggerSrcType.Trip) Then
                'トリップ変数
                type = TriggerSrcType.Trip
            Else
                Exit Sub
            End If

            ' Analog sources read both action and level; a failed read leaves that field unset,
            ' but the unit still becomes valid.
            If (type = TriggerSrcType.Analog) Then
                '処理
                If (sectTriggerUnit.RegName_TriggerActionA IsNot Nothing) Then
                    If (dataAccess.GetParam(sectTriggerUnit.RegName_TriggerActionA.regname, paramInfoTbl) = True) Then
                        Action = paramInfoTbl.UserValue
                    End If
                End If

                'レベル

                If (sectTriggerUnit.RegName_TriggerLevel IsNot Nothing) Then
                    If (dataAccess.GetParam(sectTriggerUnit.RegName_TriggerLevel.regname, paramInfoTbl) = True) Then
                        Level = paramInfoTbl.UserValue
                    End If
                End If
            ElseIf (type = TriggerSrcType.Digital) Then
                '処理
                If (sectTriggerUnit.RegName_TriggerActionD IsNot Nothing) Then
                    ' Digital sources read only the action register.
                    If (dataAccess.GetParam(sectTriggerUnit.RegName_TriggerActionD.regname, paramInfoTbl) = True) Then
                        Action = paramInfoTbl.UserValue
                    End If
                End If

                'レベル
                '　※上りエッジ
                Level = 0

            ElseIf (type = TriggerSrcType.Trip) Then
                '未表示

            Else
                Exit Sub
            End If

            ' Trip sources reach here with Action and Level untouched and still count as valid.
            mIsValid = True
        End Sub
        ''' <summary>
        ''' Zeroes all values and marks the unit invalid.
        ''' </summary>
        Private Sub InitializeMember()
            Selection = 0
            Action = 0
            Level = 0
            mIsValid = False
        End Sub
    End Class
End Namespace
