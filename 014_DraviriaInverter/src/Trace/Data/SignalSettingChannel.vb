' Builds one digital trace channel from the inverter's trace definition, or copies or blanks it.
' Reading goes in order: channel count, enable flag, input/output direction, then the terminal and
' legend for that direction, all through one reused ParamInfoTbl. Every channel that reaches the
' end plots between 0 and 1. Early exits leave isValid False, and reaching the end sets it True.
Imports System.Drawing
Imports Draviria.Inverter.Parameter

Namespace Trace.Data
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class SignalSettingChannel
        Public Enabled As Boolean
        ''' <summary>
        ''' Direction taken from the DIO register; it decides which source register supplies
        ''' Terminal and Legend.
        ''' </summary>
        Public IO As IOType
        ''' <summary>
        ''' Selected terminal number: the user value of the source register for the channel's
        ''' direction.
        ''' </summary>
        Public Terminal As Double
        Public Legend As String
        Public LineColor As Color
        Public MinValue As Double
        Public MaxValue As Double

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
        ''' <summary>
        ''' Field-by-field copy including the validity flag; Nothing gives the blank, invalid
        ''' channel.
        ''' </summary>
        Public Sub New(ByVal newValue As SignalSettingChannel)
            If (newValue Is Nothing) Then
                Call InitializeMember()
            Else
                With newValue
                    Enabled = .Enabled
                    IO = .IO
                    Terminal = .Terminal
                    Legend = .Legend
                    LineColor = .LineColor
                    MinValue = .MinValue
                    MaxValue = .MaxValue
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
            ' Starting invalid means every early exit leaves the channel unusable.
            mIsValid = False

            Dim maxChannel As Integer
            Dim sectGeneral As InvTraceInfoClass.Section_General
            Dim paramInfoTbl As INVInfoClass.ParamInfoTbl
            Dim sectChDigitalUnit As InvTraceInfoClass.Section_ChDigitalUnit

            paramInfoTbl = New INVInfoClass.ParamInfoTbl
            sectGeneral = invTraceInfo.SectGeneral

            '有効チャネル数の取得
            maxChannel = 0
            ' The count register value clamped to its range, or the number of digital units when
            ' there is no register. It matters only when the channel has no enable register.
            If (sectGeneral.RegName_TraceCountD IsNot Nothing) Then
                If (dataAccess.GetParam(sectGeneral.RegName_TraceCountD.regname, paramInfoTbl) = False) Then
                    Exit Sub
                Else
                    maxChannel = CInt(Math.Min(Math.Max(paramInfoTbl.UserValue, paramInfoTbl.MinValue), paramInfoTbl.MaxValue))
                End If
            Else
                maxChannel = invTraceInfo.SectChDigitalUnit.Count
            End If

            '有効フラグ
            sectChDigitalUnit = invTraceInfo.SectChDigitalUnit(number)
            ' Enabled is not cleared before the comparisons. A value that matches neither code
            ' leaves it as it was, which is False for a new instance; the disable code is checked
            ' last and wins.
            If (sectChDigitalUnit.RegName_CH_EnableD IsNot Nothing) Then
                If (dataAccess.GetParam(sectChDigitalUnit.RegName_CH_EnableD.regname, paramInfoTbl) = False) Then
                    Enabled = False
                    Exit Sub
                Else
                    If (sectChDigitalUnit.Value_CH_EnableD IsNot Nothing) Then
                        If (paramInfoTbl.UserValue = sectChDigitalUnit.Value_CH_EnableD.value) Then
                            Enabled = True
                        End If
                    End If
                    If (sectChDigitalUnit.Value_CH_DisableD IsNot Nothing) Then
                        If (paramInfoTbl.UserValue = sectChDigitalUnit.Value_CH_DisableD.value) Then
                            Enabled = False
                        End If
                    End If
                End If
            Else
                ' Channels whose index is below the count are enabled, e.g. a count of 3 enables
                ' 0, 1 and 2.
                If (number < maxChannel) Then
                    Enabled = True
                Else
                    Enabled = False
                End If
            End If

            '設定入出力
            If (sectChDigitalUnit.RegName_DIO IsNot Nothing) Then
                ' A failed read exits invalid.
                ' Input is tested first, so a value that fits both masks counts as Input. A value
                ' that fits neither exits invalid.
                If (dataAccess.GetParam(sectChDigitalUnit.RegName_DIO.regname, paramInfoTbl) = False) Then
                    Exit Sub
                End If

                Dim value1 As Double = sectChDigitalUnit.Value_DIO_Input.value
                Dim bitmask1 As Double = sectChDigitalUnit.Value_DIO_Input.bitmask

                Dim value0 As Double = sectChDigitalUnit.Value_DIO_Output.value
                Dim bitmask0 As Double = sectChDigitalUnit.Value_DIO_Output.bitmask

                If ((CLng(paramInfoTbl.UserValue) And CLng(bitmask1)) = value1) Then
                    IO = IOType.Input
                ElseIf ((CLng(paramInfoTbl.UserValue) And CLng(bitmask0)) = value0) Then
                    IO = IOType.Output
                Else
                    Exit Sub
                End If
            Else
                ' Without a DIO register, the channel is treated as an input.
                IO = IOType.Input
            End If

            '設定番号
            If (IO = IOType.Input) Then
                ' Legend is the display string at the position of the current value in the
                ' register's value list. A failed read leaves Terminal and Legend unset, yet the
                ' channel still becomes valid.
                If (dataAccess.GetParam(sectChDigitalUnit.RegName_SourceD_Input.regname, paramInfoTbl) = True) Then
                    Terminal = paramInfoTbl.UserValue
                    Dim index As Object = paramInfoTbl.GetValueIndex(CInt(paramInfoTbl.UserValue))
                    Legend = paramInfoTbl.ValueStrings(CInt(index))
                End If
            ElseIf (IO = IOType.Output) Then
                If (dataAccess.GetParam(sectChDigitalUnit.RegName_SourceD_Output.regname, paramInfoTbl) = True) Then
                    Terminal = paramInfoTbl.UserValue
                    Dim index As Object = paramInfoTbl.GetValueIndex(CInt(paramInfoTbl.UserValue))
                    Legend = paramInfoTbl.ValueStrings(CInt(index))
                End If
            Else
                Exit Sub
            End If

            LineColor = Color.Black

            ' Digital signals are plotted on a fixed 0 to 1 scale.
            MinValue = 0
            MaxValue = 1

            mIsValid = True
        End Sub
        ''' <summary>
        ''' Resets to a disabled input with a 0..1 range, marked invalid.
        ''' </summary>
        Private Sub InitializeMember()
            Enabled = False
            IO = IOType.Input
            Terminal = 0.0
            Legend = String.Empty
            LineColor = Color.Black
            MinValue = 0.0
            MaxValue = 1.0
            mIsValid = False
        End Sub
    End Class
End Namespace
