' Handles the trace form's file export, printing, cursor moves and periodic timers. Saving and
' printing are allowed only in the idle state. Saving copies each plot's X and Y arrays, keyed by
' plot index, into a trace file. Printing draws a capture of the control scaled to the page
' margins. TimerGetData polls the data access object, moves the trace state machine forward on
' first data and on the end-of-trace status bit, checks that the channel counts agree, and then
' plots each value onto the channel list in order. TimerCheckTraceState polls the device trace
' state and returns the form to idle once that state leaves the trace-start value.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Runtime.InteropServices
Imports System.Resources
Imports Draviria.Inverter.Trace.Data
Imports Jigfdt.Fdt100
Imports Draviria.Inverter.Trace.Utility
Imports Draviria.Inverter.Trace.Adapter
Imports Draviria.Inverter.Trace.Forms
Imports Draviria.Inverter.Trace.Logging
Imports System.IO
Imports NationalInstruments.UI
Imports Draviria.Inverter.Trace.Interface.Base
Imports Draviria.Inverter.Trace.Communication

Namespace Trace.Forms
Partial Public Class MainForm
    Inherits UserControl

    'FDTインタフェースの動作モード

    Public Delegate Sub ActiveXControlClosingDelegate(ByVal args As ApplicationEventArgs)
    Public Delegate Sub ApplicationClosedDelegate(ByVal args As ApplicationEventArgs)

    ''' <summary>
    ''' Groups one setting entry by its type, name, channel, parameter id and value.
    ''' </summary>
    Private Structure UnmatchSetting
        Public SetType As Draviria.Inverter.Trace.Data.SettingType
        Public SetName As String
        Public Channel As Integer
        Public ParamId As String
        Public Value As String
    End Structure

    Private Sub ButtonSaveFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSaveFile.Click
        Dim bls() As String

        ' Export is refused while a trace or data read is running. The resource string holds the
        ' caption and the message separated by ';', and these are used as elements 0 and 1.
        If mState <> STATE_IDLE Then
            bls = My.Resources.Strings.TraceFlieSaveWarning.Split(";"c)
            MessageBox.Show(bls(1), bls(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' Copies the title box into the setting so the exported file carries the current title
        ' even if the box has not been validated yet.
        mSetting.MainFormSetting.GraphName = TextBoxTitle.Text

        Dim ret As DialogResult = DialogResult.OK
        Using saveDialog As New SaveFileDialog
            saveDialog.Filter = "csv File(*.csv)|*.csv|All File(*.*)|*.*"
            ret = saveDialog.ShowDialog()
            If ret = DialogResult.OK Then

                'ファイルに保存
                Dim err As String = String.Empty
                Dim traceFile As New TraceFile(mFdtInterfaceImpl, mDataAccess)
                ' Plot index i is the key in both dictionaries, so the X and Y arrays line up one
                ' to one with Graph.Plots.
                Dim mXDataList As New Dictionary(Of Integer, Double())
                Dim mYDataList As New Dictionary(Of Integer, Double())
                For i As Integer = 0 To Graph.Plots.Count - 1
                    mXDataList.Add(i, CType(Graph.Plots(i), XYPlot).GetXData())
                    mYDataList.Add(i, CType(Graph.Plots(i), XYPlot).GetYData())
                Next
                Dim res As Boolean = traceFile.ExportTraceFile(saveDialog.FileName, _
                                                             mSetting, _
                                                               mXDataList, _
                                                               mYDataList, err)
                ' On failure the message is shown in a dialog and also written to the trace log
                ' and raised through the DTM events. The log and the event both have the export
                ' error text appended.
                If res = False Then
                    bls = My.Resources.Strings.FileSaveError.Split(";"c)
                    MessageBox.Show(bls(1), bls(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    SharedResource.trace.TraceEvent(TraceEventType.Error, 0, bls(1) & " " & err)
                    mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, bls(1) & " " & err)
                End If

            End If
        End Using

        If ret = Windows.Forms.DialogResult.Cancel Then
            Return
        End If
    End Sub

    Private Sub ButtonPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPrint.Click
        If mState <> STATE_IDLE Then
            Dim bls() As String
            bls = My.Resources.Strings.TracePrintWarning.Split(";"c)
            MessageBox.Show(bls(1), bls(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        Using printDlg As New PrintDialog
            If printDlg.ShowDialog() = DialogResult.OK Then
                Try
                    ' The chosen printer settings are applied before Print, which raises PrintPage
                    ' below. Any printing failure is logged, raised as an error event and shown.
                    PrintDocument.PrinterSettings = printDlg.PrinterSettings
                    PrintDocument.Print()
                Catch ex As Exception
                    SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message)
                    mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, ex.Message)
                    MessageBox.Show(ex.Message, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End Using
    End Sub

    Private Sub PrintDocument_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument.PrintPage

        ' The whole control is captured as one bitmap and drawn on a single page. The bitmap is
        ' disposed when the handler ends.
        Using bmp As Bitmap = CaptureControl(Me)

            Dim margin As Rectangle = e.MarginBounds

            'print the image on the margin bounds
            'Using the parameter of keeping the aspect ratio
            If (bmp.Width / bmp.Height) > (margin.Width / margin.Height) Then
                margin.Height = CType(bmp.Height / bmp.Width * margin.Width, Integer)
            Else
                margin.Width = CType(bmp.Width / bmp.Height * margin.Height, Integer)
            End If

            e.Graphics.DrawImage(bmp, margin)
        End Using

    End Sub

    Private Sub TimerGetData_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerGetData.Tick
        Dim ret As Boolean
        Dim channelCount As Integer
        Dim status As Byte
        Dim numChan As Integer
        Dim i As Integer
        Dim base As Integer
        Dim bls() As String
        Dim data As List(Of Double()) = New List(Of Double())()
        Dim dataExted As List(Of Byte()) = New List(Of Byte())()
        ' Nothing happens on this tick when the read fails. status receives the trace status byte,
        ' data receives the trace-unit samples as doubles, and dataExted receives the
        ' extension-unit samples as bytes.
        ret = mDataAccess.GetTraceData(mSetting, status, data, dataExted)
        If ret = False Then
            Return
        End If

        Dim err As String = String.Empty
        ' Each flag is 1 when its list has at least one sample, so the bitwise And below is
        ' nonzero only when both lists have data.
        Dim vaildData As Integer = If(data IsNot Nothing AndAlso data.Count > 0, 1, 0)
        Dim vaildDataExt As Integer = If(dataExted IsNot Nothing AndAlso dataExted.Count > 0, 1, 0)

        If (vaildData And vaildDataExt) <> 0 Then
            ' The first data after waiting for a trigger, or after waiting for the first read,
            ' moves the state machine into its matching getting-data state.
            Select Case mState
                Case STATE_TRACEPROC_WAIT_TRIGGER
                    ChangeState(STATE_TRACEPROC_GETTNG_DATA)
                Case STATE_DATAREAD_WAIT_FIRST
                    ChangeState(STATE_DATAREAD_GETTING_DATA)
            End Select
        End If

        'トレースデータとトレースデータ拡張の取得データ不整合判定
        If data.Count <> dataExted.Count Then
            'チャネル数不整合による確認
            err = My.Resources.Strings.TraceReadDataCountError
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, err)
            mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, err)
            StopTrace()
            Return
        End If

        ' End of trace was seen on an earlier tick. The plots are refreshed once before this
        ' tick's data is added, and then the flag is cleared.
        If mIsEndOfTrace Then
            RefreshPlotData()
            mIsEndOfTrace = False
        End If
        Dim eot As Byte
        ' Bit 2 of the status byte (mask 4) marks end of trace. For example, status 5 gives 4 and
        ' status 3 gives 0.
        eot = CType(status And 1 << 2, Byte)
        If eot <> 0 Then
            mIsEndOfTrace = True
            'Trace is ended.
            Select Case mState
                Case STATE_TRACEPROC_GETTNG_DATA
                    ' Only Single mode stops the trace and returns to idle at end of trace. Other
                    ' modes keep the trace running.
                    If mSetting.Mode.TraceMode = CInt(Modes.Single) Then
                        If StopTrace() Then
                            ChangeState(STATE_IDLE)
                        End If
                    End If
                ' Here the trace ended before any data arrived, so the read is stopped and an
                ' information message is shown.
                Case STATE_DATAREAD_WAIT_FIRST
                    'データトレース中にトリガーがかからないためストップした場合
                    If StopReadData() Then
                        ChangeState(STATE_IDLE)
                    End If
                    bls = My.Resources.Strings.TraceReadDataInfomation.Split(";"c)
                    MessageBox.Show(bls(1), bls(0), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case STATE_DATAREAD_GETTING_DATA
                    'データトレース実行中にトレースが終了した場合.
                    If StopReadData() Then
                        ChangeState(STATE_IDLE)
                    End If
            End Select
        End If

        ' When both units returned data, the per-sample value counts taken from the first entry of
        ' each must add up to the size of the channel list, because the plotting below indexes
        ' mChannels up to that sum. For example, 3 trace values and 2 extension values need 5
        ' channels.
        If data.Count <> 0 And dataExted.Count <> 0 Then

            Dim sampleCntTrace As Integer
            Dim sampleCntExted As Integer

            sampleCntTrace = 0
            If data.Count > 0 Then
                sampleCntTrace = data(0).Length
            End If

            sampleCntExted = 0
            If dataExted.Count > 0 Then
                sampleCntExted = dataExted(0).Length
            End If

            'Check the sampling count in the trace-data and trace-ext-data.
            If mChannels.Count <> (sampleCntTrace + sampleCntExted) Then
                'チャネル数不整合による確認
                err = My.Resources.Strings.TraceReadChannelCountError
                SharedResource.trace.TraceEvent(TraceEventType.Error, 0, err)
                mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, err)
                StopTrace()
                Return
            End If
        End If

        'data(data array) -> mChannel(plot name array)  
        'Plot processing
        channelCount = 0
        base = channelCount
        numChan = 0
        For i = 0 To data.Count - 1
            Dim dataArray As Double() = data(i)

            base = channelCount
            For j As Integer = 0 To dataArray.Length - 1

                'Trace unit
                mChannels(base).Plot(dataArray(j))
                base += 1 'Increment Trace-Unit plot
                numChan = Math.Max(numChan, base) 'Calc. active channel count
            Next j
        Next i

        channelCount += numChan

        For i = 0 To dataExted.Count - 1
            Dim dataArray As Byte() = dataExted(i)

            base = channelCount
            For j As Integer = 0 To dataArray.Length - 1

                'TraceExt unit
                mChannels(base).Plot(dataArray(j))
                base += 1 'Increment TraceExt-Unit plot
            Next j
        Next i

        ' The scrollbar, the status display and UpdateY12Plot run after every successful read,
        ' even when no samples arrived.
        UpdateScrollbar()
        UpdateStatus()
        UpdateY12Plot()

    End Sub

    Private Sub HCursor1_AfterMove(ByVal sender As System.Object, ByVal e As NationalInstruments.UI.AfterMoveXYCursorEventArgs) Handles HCursor1.AfterMove
        Dim idx As Integer
        idx = ComboBoxSelectedY.SelectedIndex
        ' Horizontal cursor positions are stored per channel, and only on the channel chosen in
        ' ComboBoxSelectedY. No selection (-1), or an index beyond the channel list, is ignored.
        If idx < 0 Or idx >= mChannels.Count Then
            Return
        End If

        mChannels(idx).HCursorPos1 = DirectCast(e.YPosition, Double)
        UpdateHCursorValue()
    End Sub

    Private Sub HCursor2_AfterMove(ByVal sender As System.Object, ByVal e As NationalInstruments.UI.AfterMoveXYCursorEventArgs) Handles HCursor2.AfterMove
        Dim idx As Integer
        idx = ComboBoxSelectedY.SelectedIndex
        If idx < 0 Or idx >= mChannels.Count Then
            Return
        End If
        mChannels(idx).HCursorPos2 = DirectCast(e.YPosition, Double)
        UpdateHCursorValue()
    End Sub

    Private Sub VCursor1_AfterMove(ByVal sender As System.Object, ByVal e As NationalInstruments.UI.AfterMoveXYCursorEventArgs) Handles VCursor1.AfterMove
        ' The vertical cursor is a shared X position, so it is stored on every channel before the
        ' readouts and calculated Y values are refreshed. mIsVCursorDirty records that it moved.
        For i As Integer = 0 To mChannels.Count - 1
            mChannels(i).VCursorPos1 = DirectCast(e.XPosition, Double)
        Next
        UpdateVCursorValue()
        UpdateCalcY()
        mIsVCursorDirty = True
    End Sub

    Private Sub VCursor2_AfterMove(ByVal sender As System.Object, ByVal e As NationalInstruments.UI.AfterMoveXYCursorEventArgs) Handles VCursor2.AfterMove
        For i As Integer = 0 To mChannels.Count - 1
            mChannels(i).VCursorPos2 = DirectCast(e.XPosition, Double)
        Next
        UpdateVCursorValue()
        UpdateCalcY()
        mIsVCursorDirty = True
    End Sub

    Private Sub TimerUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerUpdate.Tick
        UpdateCalcY()
    End Sub

    Private Sub TextBoxTitle_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxTitle.Validated
        ' Keeps the graph name in the setting in step with the title box once its input is
        ' validated.
        mSetting.MainFormSetting.GraphName = TextBoxTitle.Text
    End Sub

    Private Sub TimerCheckTraceState_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerCheckTraceState.Tick
        Dim traceState As ULong
        Select Case mState
            ' Polling applies only in the trace-state check state. In any other state the timer
            ' switches itself off.
            Case STATE_TRACEPROC_CHECK_TRACESTATE
                If (mDataAccess.GetTraceState(traceState) = True) Then
                    Dim start As UInt64
                    start = CULng(mFdtInterfaceImpl.InvTraceInfo.SectGeneral.Value_TraceStart.value)
                    ' While the device still reports the configured trace-start value, the timer
                    ' keeps running. Any other value ends the check and returns to idle. A failed
                    ' read leaves the timer as it is, so the check repeats on the next tick.
                    If traceState = start Then
                        Me.TimerCheckTraceState.Enabled = True
                    Else
                        Me.TimerCheckTraceState.Enabled = False
                        ChangeState(STATE_IDLE)
                    End If
                End If
            Case Else
                Me.TimerCheckTraceState.Enabled = False
        End Select
    End Sub


End Class

End Namespace
