' Reads the trace trigger setup: the trigger condition, the pre-trigger point and one
' TriggerSettingUnit per trigger unit defined in the trace info. Both single values must read
' successfully before any unit is built; a failure there leaves Units empty and isValid False. The
' set is marked valid once all units are built, whether or not each unit is valid itself. The
' other constructors deep-copy the units or create blank ones.
Imports System.Collections.Generic
Imports Draviria.Inverter.Parameter

Namespace Trace.Data
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class TriggerSetting
        Public Condition As Double
        Public Point As Double
        Public Units As List(Of TriggerSettingUnit)

        Private mIsValid As Boolean = False
        Public Property isValid() As Boolean
            Get
                Return mIsValid
            End Get
            Set(ByVal value As Boolean)
                mIsValid = value
            End Set
        End Property

        Public Sub New(ByVal invTraceInfo As InvTraceInfoClass, ByVal dataAccess As DataAccess)
            Call InitializeMember(invTraceInfo, dataAccess)
        End Sub
        ''' <summary>
        ''' Each unit is rebuilt through its copy constructor, so the lists share no unit objects. A
        ''' non-Nothing source needs a non-Nothing Units list for the loop.
        ''' </summary>
        Public Sub New(ByVal newValue As TriggerSetting)
            If (newValue Is Nothing) Then
                Condition = 0.0
                Point = 0.0
                Units = New List(Of TriggerSettingUnit)
                mIsValid = False
            Else
                With newValue
                    Condition = .Condition
                    Point = .Point
                    Units = New List(Of TriggerSettingUnit)
                    For Each triggerSettingUnit As TriggerSettingUnit In .Units
                        Units.Add(New TriggerSettingUnit(triggerSettingUnit))
                    Next
                    mIsValid = .isValid
                End With
            End If
        End Sub
        ''' <summary>
        ''' Builds blank, invalid units, one per defined trigger unit, without reading the inverter.
        ''' </summary>
        Public Sub New(ByVal invTraceInfo As InvTraceInfoClass)
            Condition = 0
            Point = 0
            Units = New List(Of TriggerSettingUnit)
            For i As Integer = 0 To invTraceInfo.SectTriggerUnit.Count - 1
                Dim triggerSettingUnit As TriggerSettingUnit = New TriggerSettingUnit
                Units.Add(triggerSettingUnit)
            Next
            mIsValid = False
        End Sub

        '=========================================================================================
        '管理パラメータ取得
        '-----------------------------------------------------------------------------------------
        Private Sub InitializeMember(ByVal invTraceInfo As InvTraceInfoClass, ByVal dataAccess As DataAccess)
            Condition = 0.0
            Point = 0.0
            Units = New List(Of TriggerSettingUnit)
            mIsValid = False

            'トリガ条件、プレトリガ
            Dim paramInfoTbl As INVInfoClass.ParamInfoTbl
            Dim sectTriggerConv As InvTraceInfoClass.Section_TriggerConv = invTraceInfo.SectTriggerConv

            paramInfoTbl = New INVInfoClass.ParamInfoTbl
            If (dataAccess.GetParam(sectTriggerConv.RegName_TriggerCondition.regname, paramInfoTbl) = False) Then
                Exit Sub
            End If
            ' Condition holds the raw condition code and Point the raw pre-trigger register value.
            Condition = paramInfoTbl.UserValue
            If (dataAccess.GetParam(sectTriggerConv.RegName_PreTrigger.regname, paramInfoTbl) = False) Then
                Exit Sub
            End If
            Point = paramInfoTbl.UserValue

            'トリガユニット
            If (invTraceInfo.SectTriggerUnit Is Nothing) Then
                Exit Sub
            End If
            ' Each unit reads its own registers by index, in the order of SectTriggerUnit.
            For number As Integer = 0 To invTraceInfo.SectTriggerUnit.Count - 1
                Dim triggerSettingUnit As TriggerSettingUnit = New TriggerSettingUnit _
                 (number, invTraceInfo, dataAccess)
                Units.Add(triggerSettingUnit)
            Next
            mIsValid = True
        End Sub
    End Class
End Namespace
