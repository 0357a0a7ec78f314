' Collects the digital trace signals: a signal count plus one SignalSettingChannel per digital
' unit defined in the trace info. The reading constructor takes the count from the digital
' trace-count register, clamped to its range, or from the number of digital units. It then builds
' each channel from the inverter, so once the count is known, Channels has one entry per defined
' unit, independent of SignalCount. The other constructors copy each channel or create blank ones.
Imports System.Collections.Generic
Imports Draviria.Inverter.Parameter

Namespace Trace.Data
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class SignalSetting
        Public SignalCount As Double
        Public Channels As List(Of SignalSettingChannel)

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
        ''' Deep copy: each channel is rebuilt through its own copy constructor, so the two lists
        ''' share no channel objects. A Nothing source or channel list gives an empty, invalid
        ''' setting.
        ''' </summary>
        Public Sub New(ByVal newValue As SignalSetting)
            If ((newValue Is Nothing) OrElse (newValue.Channels Is Nothing)) Then
                SignalCount = 0
                Channels = New List(Of SignalSettingChannel)
                mIsValid = False
            Else
                With newValue
                    SignalCount = .SignalCount
                    Channels = New List(Of SignalSettingChannel)
                    For Each signalSettingChannel As SignalSettingChannel In .Channels
                        Channels.Add(New SignalSettingChannel(signalSettingChannel))
                    Next
                    mIsValid = .isValid
                End With
            End If
        End Sub
        ''' <summary>
        ''' Builds one blank, invalid channel per defined digital unit without reading the inverter.
        ''' </summary>
        Public Sub New(ByVal invTraceInfo As InvTraceInfoClass)
            SignalCount = 0
            Channels = New List(Of SignalSettingChannel)
            For i As Integer = 0 To invTraceInfo.SectChDigitalUnit.Count - 1
                Dim signalSettingChannel As SignalSettingChannel = New SignalSettingChannel
                Channels.Add(signalSettingChannel)
            Next
            mIsValid = False
        End Sub

        '=========================================================================================
        '管理パラメータ取得
        '-----------------------------------------------------------------------------------------
        Private Sub InitializeMember(ByVal invTraceInfo As InvTraceInfoClass, ByVal dataAccess As DataAccess)
            SignalCount = 0
            Channels = New List(Of SignalSettingChannel)
            mIsValid = False

            Dim sectGeneral As InvTraceInfoClass.Section_General
            Dim paramInfoTbl As INVInfoClass.ParamInfoTbl
            paramInfoTbl = New INVInfoClass.ParamInfoTbl
            sectGeneral = invTraceInfo.SectGeneral

            '信号数の取得
            If (sectGeneral.RegName_TraceCountD IsNot Nothing) Then
                If (dataAccess.GetParam(sectGeneral.RegName_TraceCountD.regname, paramInfoTbl) = False) Then
                    Exit Sub
                Else
                    ' Clamps the register's user value into its min/max, e.g. 20 with range 0..16
                    ' gives 16.
                    SignalCount = Math.Min(Math.Max(paramInfoTbl.UserValue, paramInfoTbl.MinValue), paramInfoTbl.MaxValue)
                End If
            Else
                If (invTraceInfo.SectChDigitalUnit Is Nothing) Then
                    Exit Sub
                End If
                SignalCount = invTraceInfo.SectChDigitalUnit.Count
            End If

            ' With no digital units defined, the setting stays invalid with an empty channel list.
            If (invTraceInfo.SectChDigitalUnit Is Nothing) Then
                Exit Sub
            End If
            ' Each channel carries its own validity, so the set becomes valid even when single
            ' channels fail to read.
            For number As Integer = 0 To invTraceInfo.SectChDigitalUnit.Count - 1
                Dim signalSettingChannel As SignalSettingChannel = New SignalSettingChannel _
                 (number, invTraceInfo, dataAccess)
                Channels.Add(signalSettingChannel)
            Next

            mIsValid = True
        End Sub
    End Class
End Namespace
