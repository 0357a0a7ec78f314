' Reads the trace sampling interval from the inverter and derives a period in seconds and a
' display string. The reading constructor stores the interval register's user value. Only when the
' cycle table has that value as a key does it call SetIntervalTextTime and mark the setting valid.
' SetIntervalTextTime can also be called after Interval is changed, to refresh the derived fields.
Imports Draviria.Inverter.Parameter
Imports System.Collections.Generic

Namespace Trace.Data
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class SamplingSetting
        ''' <summary>
        ''' Raw selection code from the interval register. It picks the option string by its offset
        ''' from the register minimum.
        ''' </summary>
        Public Interval As Double
        Public IntervalText As String
        ''' <summary>
        ''' Sampling period in seconds, looked up from the cycle table.
        ''' </summary>
        Public IntervalTime As Double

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
        Public Sub New(ByVal newValue As SamplingSetting)
            If (newValue Is Nothing) Then
                Interval = 0.0
                IntervalText = String.Empty
                IntervalTime = 0
                mIsValid = False
            Else
                With newValue
                    Interval = .Interval
                    IntervalText = .IntervalText
                    IntervalTime = .IntervalTime
                    mIsValid = .isValid
                End With
            End If
        End Sub
        Public Sub New()
            mIsValid = False
            Interval = 0.0
            IntervalText = String.Empty
            IntervalTime = 0.0
            mIsValid = False
        End Sub

        '=========================================================================================
        '管理パラメータ取得
        '-----------------------------------------------------------------------------------------
        Public Sub SetIntervalTextTime(ByVal invTraceInfo As InvTraceInfoClass, ByVal dataAccess As DataAccess)
            '変換テーブルから対応する取込周期[s]の取得
            Dim sectGeneral As InvTraceInfoClass.Section_General = invTraceInfo.SectGeneral
            ' Finds the table entry whose id equals Interval; with no match, IntervalTime keeps
            ' its previous value.
            For Each pair As KeyValuePair(Of Double, Draviria.Inverter.Trace.InvTraceInfoClass.Key_IdValue) In sectGeneral.Value_TraceCycle
                If (pair.Value.id = Interval) Then
                    IntervalTime = pair.Value.value
                    Exit For
                End If
            Next

            'MinValue/MaxValueから選択文字列を取得
            Dim paramInfoTbl As INVInfoClass.ParamInfoTbl
            paramInfoTbl = New INVInfoClass.ParamInfoTbl

            ' A failed read leaves Interval and IntervalText unchanged.
            If (dataAccess.GetParam(invTraceInfo.SectGeneral.RegName_TraceCycle.regname, paramInfoTbl) = False) Then
                Exit Sub
            End If
            ' Clamps Interval into the register range, then picks the string at its offset from
            ' the minimum, e.g. range 2..7 with Interval 4 gives Strings(2).
            Interval = Math.Max(Interval, paramInfoTbl.MinValue)
            Interval = Math.Min(Interval, paramInfoTbl.MaxValue)
            IntervalText = paramInfoTbl.Strings(CInt(Interval - paramInfoTbl.MinValue))

        End Sub
        Private Sub InitializeMember(ByVal invTraceInfo As InvTraceInfoClass, ByVal dataAccess As DataAccess)


            Interval = 0.0
            IntervalText = String.Empty
            IntervalTime = 0.0
            mIsValid = False

            '管理パラメータの取込周期[s]の取得
            Dim sectGeneral As InvTraceInfoClass.Section_General = invTraceInfo.SectGeneral

            Dim paramInfoTbl As INVInfoClass.ParamInfoTbl
            paramInfoTbl = New INVInfoClass.ParamInfoTbl

            If (dataAccess.GetParam(invTraceInfo.SectGeneral.RegName_TraceCycle.regname, paramInfoTbl) = False) Then
                Exit Sub
            End If
            ' Only an interval present as a key in the cycle table is accepted. Otherwise the
            ' setting stays invalid, with Interval holding the raw value and an empty text.
            Interval = paramInfoTbl.UserValue
            If (sectGeneral.Value_TraceCycle.ContainsKey(Interval)) Then
                Call SetIntervalTextTime(invTraceInfo, dataAccess)
                mIsValid = True
            End If

        End Sub
    End Class
End Namespace
