' Hosts the trace graph as a DTM ActiveX control. Init connects the control to the DTM and its
' container, loads the trace settings, and then calls UpdateSetting. UpdateSetting rebuilds the
' graph's axes, plots, channel panels and cursors from those settings. PrepareToRelease reverses
' startup: it notifies close subscribers asynchronously, stops the timers and clears the DTM
' references. The private helpers refresh the labels, cursor readouts, scroll bar and status text
' from shared fields such as mSetting, mChannels, mState and mSelectedIndex. They tie everything
' to Timespan, so mSamplingCount, mXZoom and mSamplingInterval must be set before any axis or
' scroll bar update.
Option Explicit On
Option Strict On

Imports Jigfdt.Fdt100
Imports System.Drawing.Imaging
Imports NationalInstruments.UI

Namespace Trace.Forms
Partial Public Class MainForm
    Inherits System.Windows.Forms.UserControl
    Implements IDtmActiveXControl

#Region "変数定義"

#End Region

#Region "初期化"

    ''' <summary>
    ''' Completion callback for the asynchronous close notifications raised in PrepareToRelease. The
    ''' delegate arrives through AsyncState, so EndInvoke can be called on the same delegate that
    ''' started the call; any exception from a subscriber surfaces here.
    ''' </summary>
    Private Shared Sub ApplicationClosedCallback(ByVal ar As IAsyncResult)
        Dim application As ApplicationClosedDelegate = CType(ar.AsyncState, ApplicationClosedDelegate)
        application.EndInvoke(ar)
    End Sub
    ''' <summary>
    ''' Same BeginInvoke/EndInvoke pairing as ApplicationClosedCallback, but for
    ''' ActiveXControlClosingDelegate instances passed as the async state.
    ''' </summary>
    Private Shared Sub ActiveXControlClosingCallback(ByVal ar As IAsyncResult)
        Dim closing As ActiveXControlClosingDelegate = CType(ar.AsyncState, ActiveXControlClosingDelegate)
        closing.EndInvoke(ar)
    End Sub
    ''' <summary>
    ''' 起動情報出力初期化処理
    ''' </summary>
    ''' <param name="invokeId">起動ユニークID</param>
    ''' <param name="functionCall">起動情報</param>
    ''' <param name="dtm">受け渡すインターフェース</param>
    ''' <returns>実行結果</returns>
    ''' <remarks></remarks>
    Public Function Init(ByVal invokeId As String, ByVal functionCall As String, ByVal dtm As IDtm) As Boolean Implements IDtmActiveXControl.Init
        ' The DTM passed in must actually be an FdtInterfaceImpl, because the CType cast below
        ' throws otherwise; the container it exposes must also implement IDtmEvents.
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmActiveXControl::Init")

        mIDtm = dtm
        mFdtInterfaceImpl = CType(mIDtm, FdtInterfaceImpl)
        mInvokeId = invokeId
        mDataAccess = New DataAccess(mFdtInterfaceImpl)
        mDtmEvents = CType(mFdtInterfaceImpl.FdtContainer, IDtmEvents)

        ' Fails before any setting or display work when the session's trace info is missing or
        ' invalid; the caller then gets False and no fields beyond the DTM references are set.
        If mDataAccess.mInvTraceInfo Is Nothing OrElse Not mDataAccess.mInvTraceInfo.IsValid Then
            ' セッションファイルが無いはずはない
            Return False
        End If

        mSetting = New Data.Setting(mDataAccess)

        ' 最後に図を保存した時の設定に上書き
        RestoreGraphSettings(mFdtInterfaceImpl.GraphSettings, mSetting)

        ' Applies the restored graph appearance to the designer controls; UpdateSetting later
        ' recreates the X axis, so its grid setting is applied again there.
        TextBoxTitle.Visible = mSetting.Graph.GraphTitleVisible
        Graph.PlotAreaColor = mSetting.Graph.GraphBackColor
        XAxis1.MajorDivisions.GridVisible = mSetting.Graph.MeasureVisible
        YAxis1.MajorDivisions.GridVisible = mSetting.Graph.MeasureVisible
        HCursor1.Color = mSetting.Graph.HCur1Color
        HCursor2.Color = mSetting.Graph.HCur2Color
        VCursor1.Color = mSetting.Graph.VCur1Color
        VCursor2.Color = mSetting.Graph.VCur2Color

        ' Invalid trace info or settings do not abort Init: the control is put into the cannot-use
        ' state, the error is reported, and execution still continues to UpdateSetting and returns
        ' True.
        If mFdtInterfaceImpl.InvTraceInfo.IsValid = False Or mSetting.isValid = False Then
            'txtファイル値が不正なら表示不可
            ChangeState(STATE_CANNOTT_USE)

            ' The resource text holds the caption and the body separated by ';', with literal \n
            ' sequences standing for line breaks. Element 0 becomes the dialog title and element 1
            ' the body.
            Dim message As String = My.Resources.Strings.TraceConfigFileValueError
            Dim errArr() As String = message.Split(New Char() {";"c})
            Dim errmsg As String = errArr(1).Replace("\n", Environment.NewLine)

            '読み込もうとしたファイル名をメッセージに添える
            Dim messageFinally As String = String.Concat(" [", mFdtInterfaceImpl.InvTraceInfo.FilePath, "]")
            ' The dialog shows only the body, while the log entry and the container error event
            ' below also get the file path appended in brackets.
            System.Windows.Forms.MessageBox.Show(errmsg, errArr(0), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)

            Dim errmsg_finally As String = String.Concat(errmsg, messageFinally)
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, errmsg_finally)
            mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, errmsg_finally)
        End If

        ' With zero analog data items and zero digital signals there is nothing to trace, so
        ' starting is blocked.
        If mSetting.Data.DataCount = 0.0 And mSetting.Signal.SignalCount = 0.0 Then
            ButtonStart.Enabled = False '選択なし
        End If
        ' Marks the trace function as open and notifies listeners; PrepareToRelease clears the
        ' flag and notifies again.
        mFdtInterfaceImpl.InvTraceFlag = True
        mFdtInterfaceImpl.FunctionInfo.NotifyChanged()

        ' CQ-10588 対策
        TimerOnlineStatus.Interval = 2000
        ' Starts periodic online-status polling every 2000 ms; PrepareToRelease disables this
        ' timer again.
        TimerOnlineStatus.Enabled = True

        UpdateSetting()
        Return True
    End Function

    ''' <summary>
    ''' Visible time width of the X axis in ms: (points - 1) × zoom × sampling interval. For
    ''' example, 101 points, zoom 1 and 0.5 ms give 50 ms.
    ''' </summary>
    Private ReadOnly Property Timespan() As Double
        Get
            Return CDbl(mSamplingCount - 1) * mXZoom * mSamplingInterval
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the whole graph from mSetting. Any exception is logged, shown in a dialog and
    ''' forwarded to the container instead of propagating, so a partial rebuild can remain on
    ''' screen.
    ''' </summary>
    Public Sub UpdateSetting()
        Try
            'ボタンを有効にする
            ComboBoxSelectedY.Enabled = True
            ComboBoxZoomAxisX.Enabled = True
            ComboBoxZoomAxisY.Enabled = True
            UpDownPosAxisY.Enabled = True
            ButtonShowDefault.Enabled = True
            CheckBoxHCur1.Enabled = True
            CheckBoxHCur2.Enabled = True
            CheckBoxVCur1.Enabled = True
            CheckBoxVCur2.Enabled = True

            'データ設定の表示更新
            UpdateSettingDisplay()

            'サンプリング周期
            If mSetting.Sampling.isValid = True Then
                ' Uses the configured interval only when the sampling section is valid; if
                ' TryParse fails the interval becomes 0, and if the section is invalid the
                ' previous value is kept.
                Double.TryParse(CStr(mSetting.Sampling.IntervalTime), mSamplingInterval)
            End If

            UpdateGraphView()

            'pack_sizeとunit_size
            Dim peek_size As UInt16
            Dim package_size As UInt16
            ' Cleared before the trigger position is recomputed, so the trigger label stays empty
            ' until the point is set again.
            mIsSetTriggerPoint = False
            peek_size = mDataAccess.CalcUnitSize(mSetting)
            package_size = mDataAccess.CalcPackSize(mSetting)

            ' Points per trigger are the pack size divided by the unit size, e.g. 1000 / 10 = 100.
            ' A zero or non-smaller unit size gives 0 instead of a meaningless quotient.
            If peek_size > 0 And package_size > 0 And peek_size < package_size Then
                mPlotCountPerTrigger = package_size / peek_size
            Else
                mPlotCountPerTrigger = 0 '割ると信じられない値になる
            End If

            ' The trigger setting is a percentage of the points per trigger; 25 % of 100 points
            ' gives 25.
            mTriggerPoint = mPlotCountPerTrigger * mSetting.Trigger.Point / 100

            'トリガポイントの設定
            SetTriggerPoint()

            'X軸設定
            Graph.XAxes.Clear()

            ' A fresh X axis is created each time, and every channel built below is bound to this
            ' instance.
            Dim newXAxis As New NationalInstruments.UI.XAxis
            newXAxis.BaseLineVisible = True
            newXAxis.OriginLineColor = Color.Black
            newXAxis.BaseLineColor = Color.Black

            'プロットされる点の数=mSamplingCountで固定
            mSamplingCount = CInt(mPlotCountPerTrigger)
            Dim xRange As New NationalInstruments.UI.Range(0, Timespan)
            newXAxis.Range = xRange

            newXAxis.LogBase = 10.0
            newXAxis.MajorDivisions.GridVisible = mSetting.Graph.MeasureVisible
            newXAxis.MajorDivisions.GridLineStyle = NationalInstruments.UI.LineStyle.Dot
            ' Keeps the major divisions at the configured count instead of letting the axis choose
            ' them.
            newXAxis.AutoSpacing = False   '目盛り数を設定された値に固定する
            newXAxis.Mode = CType(4, NationalInstruments.UI.AxisMode)
            Graph.XAxes.Add(newXAxis)

            'グラフの初期化
            Graph.Plots.Clear()
            Graph.YAxes.Clear()
            mChannels.Clear()
            Me.FlowLayoutPanel.Controls.Clear()
            FlowLayoutChSignalPanel.Controls.Clear()
            ComboBoxSelectedY.Items.Clear()

            mAnalogCount = CInt(mSetting.Data.DataCount)
            mDigitalCount = CInt(mSetting.Signal.SignalCount)
            Dim selectedMode As Integer = 0

            Dim analogCount As Integer = 0

            ' When the analog trace count has a register name, the configured DataCount decides
            ' how many channels are scanned; otherwise every configured channel is scanned. Either
            ' way, Channels(i) must exist for each index.
            If Not mFdtInterfaceImpl.InvTraceInfo.SectGeneral.RegName_TraceCountA Is Nothing Then
                analogCount = CInt(mSetting.Data.DataCount)
            Else
                analogCount = mSetting.Data.Channels.Count
            End If

            ' Only enabled channels get a Channel object. selectedMode counts those channels and
            ' keeps counting through the digital loop, so digital channels continue the numbering
            ' after the analog ones.
            For i As Integer = 0 To analogCount - 1
                '有効のみ
                If mSetting.Data.Channels(i).Enabled = False Then
                    Continue For
                End If
                Dim dataChannel As New Channel(mFdtInterfaceImpl, selectedMode, i, mSetting.Data.Channels(i), newXAxis)
                AddHandler dataChannel.ChannelSelected, AddressOf Channels_ChannelSelected
                AddHandler dataChannel.SetChannelLineColorDelegate, AddressOf SetChannelColorHandler
                dataChannel.SamplingInterval = mSamplingInterval
                dataChannel.IsVCursor1 = Me.VCursor1.Visible
                dataChannel.IsVCursor2 = Me.VCursor2.Visible
                ' Analog channels compute their measured values immediately; digital channels
                ' below do not.
                dataChannel.UpdateCalcY(False)
                mChannels.Add(dataChannel)
                Me.FlowLayoutPanel.Controls.Add(dataChannel.DataControl)
                Graph.YAxes.Add(dataChannel.YAxis)
                Graph.Plots.Add(dataChannel.GraphPlot)
                ' Combo items are added in the same order as mChannels, so a combo index matches
                ' the mChannels index.
                ComboBoxSelectedY.Items.Add(dataChannel.DataControl.Title)
                selectedMode += 1
            Next

            Dim digitalCount As Integer = 0

            ' Same count rule as for analog channels, using the digital register name, SignalCount
            ' and the signal channel list.
            If Not mFdtInterfaceImpl.InvTraceInfo.SectGeneral.RegName_TraceCountD Is Nothing Then
                digitalCount = CInt(mSetting.Signal.SignalCount)
            Else
                digitalCount = mSetting.Signal.Channels.Count
            End If

            For i As Integer = 0 To digitalCount - 1
                '有効のみ
                If mSetting.Signal.Channels(i).Enabled = False Then
                    Continue For
                End If
                Dim signalChannel As New Channel(mFdtInterfaceImpl, selectedMode, i, mSetting.Signal.Channels(i), newXAxis)
                AddHandler signalChannel.ChannelSelected, AddressOf Channels_ChannelSelected
                AddHandler signalChannel.SetChannelLineColorDelegate, AddressOf SetChannelColorHandler
                signalChannel.SamplingInterval = mSamplingInterval
                signalChannel.IsVCursor1 = Me.VCursor1.Visible
                signalChannel.IsVCursor2 = Me.VCursor2.Visible
                mChannels.Add(signalChannel)
                Me.FlowLayoutChSignalPanel.Controls.Add(signalChannel.SignalControl)
                Graph.YAxes.Add(signalChannel.YAxis)
                Graph.Plots.Add(signalChannel.GraphPlot)
                ComboBoxSelectedY.Items.Add(signalChannel.SignalControl.Title)
                selectedMode += 1
            Next

            ' Selects the first channel when any exist; an empty combo is left without a
            ' selection.
            If ComboBoxSelectedY.Items.Count > 0 Then
                ComboBoxSelectedY.SelectedIndex = 0
            End If

            'ここでカーソルのプロットを設定
            If mChannels.Count > 0 Then
                HCursor1.Plot = mChannels(0).GraphPlot
                HCursor2.Plot = mChannels(0).GraphPlot
                VCursor1.Plot = mChannels(0).GraphPlot
                VCursor2.Plot = mChannels(0).GraphPlot
                TriggerPointCursor.Plot = mChannels(0).GraphPlot
            End If

            ' These refreshes depend on the channels, the axis and the Timespan set above, so they
            ' must run last.
            UpdateVCursorValue()
            UpdateHCursorValue()
            ChangeXAxisRange(mXZoom)
            UpdateXAxisTime()
            UpdateStatus()
        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message)
            System.Windows.Forms.MessageBox.Show(ex.Message, String.Empty, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, ex.Message)
        End Try
    End Sub

#End Region

#Region "破棄"

    ''' <summary>
    ''' Close subscribers are invoked asynchronously and not awaited, so they may still be running
    ''' when this returns True; each one is completed by ApplicationClosedCallback.
    ''' </summary>
    Public Function PrepareToRelease() As Boolean Implements IDtmActiveXControl.PrepareToRelease
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmActiveXControl::PrepareToRelease")

        ' Raise event PrepareToRelease.
        Dim args As New ApplicationEventArgs()
        Dim asyncResult As IAsyncResult
        args.InvokeId = mInvokeId
        args.IDtmPtr = mIDtm
        For Each application As ApplicationClosedDelegate In ApplicationClosedHandler.GetInvocationList()
            asyncResult = application.BeginInvoke(args, AddressOf ApplicationClosedCallback, application)
        Next
        ' Stops every timer before the DTM references are cleared, so no tick runs against a
        ' released DTM.
        TimerCheckTraceState.Enabled = False
        TimerGetData.Enabled = False
        TimerOnlineStatus.Enabled = False
        TimerUpdate.Enabled = False
        mIDtm = Nothing
        mInvokeId = Nothing
        mFdtInterfaceImpl.InvTraceFlag = False
        mFdtInterfaceImpl.FunctionInfo.NotifyChanged()
        Return True
    End Function

#End Region

#Region "描画処理"

    ''' <summary>
    ''' 画面をビットマップに変換する
    ''' </summary>
    ''' <param name="ctrl">変換するコントロール</param>
    ''' <returns>変換された画像</returns>
    ''' <remarks></remarks>
    Private Function CaptureControl(ByVal ctrl As Control) As Bitmap
        ' Copies the pixels currently in the control's client area into a new bitmap of the same
        ' size. Both device contexts are released before their Graphics objects are disposed, and
        ' the caller owns the returned bitmap.
        Using g As System.Drawing.Graphics = ctrl.CreateGraphics
            'ビットマップの作成
            Dim bmp = New Bitmap(ctrl.ClientRectangle.Width, ctrl.ClientRectangle.Height, g)
            Using memg As System.Drawing.Graphics = Graphics.FromImage(bmp)
                'Bitmapに描画
                Dim dc1 As IntPtr = g.GetHdc
                Dim dc2 As IntPtr = memg.GetHdc
                BitBlt(dc2, 0, 0, bmp.Width, bmp.Height, dc1, 0, 0, &HCC0020)
                g.ReleaseHdc(dc1)
                memg.ReleaseHdc(dc2)
            End Using
            Return bmp
        End Using
    End Function
    ''' <summary>
    ''' X軸の表示範囲とscrollbarを更新する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeXAxisRange(ByVal zoom As Double)

        ' Without plots there is no trace data to size the scroll bar against, so the scroll bar
        ' and axis are left unchanged.
        If Graph.Plots.Count = 0 Then
            Return
        End If

        's時間の最大値
        Dim dataMax As Double = mSamplingCount * zoom

        'トレースデータの長さで判断する
        Dim x As Double() = CType(Graph.Plots(0), NationalInstruments.UI.XYPlot).GetXData

        'scrollbarの最大値
        HScrollBarGraph.Maximum = CInt(Math.Max(dataMax - 1 * zoom, x.Length - 1 * zoom) * mSamplingInterval)

        'scrollbarの値が大きい時右のほうに表示されるものの数
        HScrollBarGraph.LargeChange = CInt(Timespan() + 1)


        'データが揃ってない状態ならscrollbarは使用不可
        If HScrollBarGraph.LargeChange < HScrollBarGraph.Maximum Then
            HScrollBarGraph.Enabled = True
        Else
            HScrollBarGraph.Enabled = False
        End If
        ' Resets the view to the start of the trace, matching the scroll value of 0.
        CType(Graph.XAxes(0), XAxis).Range = New Range(0, Timespan)
        HScrollBarGraph.Value = 0
    End Sub

    ''' <summary>
    ''' 表示を現在のVカーソルの位置にする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateVCursorValue()
        ' Cursor X positions are already in ms on this axis, so they are shown directly with one
        ' decimal; an unchecked cursor shows an empty label.
        Dim per As Double

        If CheckBoxVCur1.Checked Then
            Dim t As Double
            per = VCursor1.XPosition
            t = per
            LabelVCur1Pos.Text = String.Format("{0:f1}ms", t)
        Else
            LabelVCur1Pos.Text = ""
        End If


        If CheckBoxVCur2.Checked Then
            Dim t As Double
            per = VCursor2.XPosition
            t = per
            LabelVCur2Pos.Text = String.Format("{0:f1}ms", t)
        Else
            LabelVCur2Pos.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' 表示を現在のHカーソル位置にする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateHCursorValue()
        ' Returns without touching the labels when there are no channels or the selected index
        ' lies past the list.
        If mChannels.Count = 0 Or mChannels.Count <= mSelectedIndex Then
            Exit Sub
        End If

        Dim unit As String = String.Empty
        Dim cursorFormat As String

        unit = mChannels(mSelectedIndex).Unit

        cursorFormat = "{0:f2}{1}"

        ' Analog channels that target a parameter use that setting's decimal places; all others
        ' use 2. For example, 3 places turn "{0:f3}{1}" with 1.23456 and unit V into "1.235V".
        If mChannels(mSelectedIndex).ChannelType = Data.ChannelTypes.Analog Then
            If mChannels(mSelectedIndex).dataSetting.Target = Data.DataTarget.Parameter Then
                cursorFormat = "{0:f" + mChannels(mSelectedIndex).dataSetting.DecimalPlaces.ToString + "}{1}"
            End If
        End If

        'データ設定の精度と単位を反映
        If CheckBoxHCur1.Checked Then
            LabelHCur1Pos.Text = String.Format(cursorFormat, HCursor1.YPosition, unit)
        Else
            LabelHCur1Pos.Text = ""
        End If

        If CheckBoxHCur2.Checked Then
            LabelHCur2Pos.Text = String.Format(cursorFormat, HCursor2.YPosition, unit)
        Else
            LabelHCur2Pos.Text = ""
        End If


    End Sub
    ''' <summary>
    ''' トリガーポイント位置を更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateTriggerPointValue()
        ' The trigger time is shown only when the checkbox is on and a trigger point has been set
        ' since the last UpdateSetting.
        If CheckBoxTrigger.Checked And mIsSetTriggerPoint Then
            LabelTrigger.Text = String.Format("{0:f2}ms", TriggerPointCursor.XPosition)
        Else
            LabelTrigger.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' X軸の時間を更新する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateXAxisTime()
        Dim min As Double
        Dim max As Double
        ' Labels show the current bounds of the first X axis, so they follow both zooming and
        ' scrolling.
        min = CType(Graph.XAxes(0), XAxis).Range.Minimum
        max = CType(Graph.XAxes(0), XAxis).Range.Maximum
        LabelTimeLeft.Text = min.ToString("F1") + "ms"
        LabelTimeRight.Text = max.ToString("F1") + "ms"
    End Sub
    ''' <summary>
    ''' 上部パネル情報の更新(グラフタイトル、サンプリング周期、モード)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateSettingDisplay()
        TextBoxTitle.Text = mSetting.MainFormSetting.GraphName
        LabelModeValue.Text = mSetting.Mode.TraceModeText
        ' The interval is shown as stored in the settings, with ms appended.
        LabelSamplingCycleValue.Text = mSetting.Sampling.IntervalTime.ToString + "ms"
    End Sub
    ''' <summary>
    ''' Scrollbarを更新する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateScrollbar()
        ' Grows the scroll range when the axis has moved past it, then moves the thumb to the
        ' right end. An axis maximum of 300 with Timespan 100 gives Maximum 300 and Value 201.
        If HScrollBarGraph.Maximum < CType(Graph.XAxes(0), XAxis).Range.Maximum Then
            HScrollBarGraph.Maximum = CInt(CType(Graph.XAxes(0), XAxis).Range.Maximum)
            HScrollBarGraph.Value = CInt(HScrollBarGraph.Maximum + 1 - Timespan)
        End If
        UpdateXAxisTime()  '現在scrollbarの領域に表示されている時間をラベルに表示する

        'scrollbarの値が大きい時右のほうに表示されるプロットの数を設定
        HScrollBarGraph.LargeChange = CInt(Timespan() + 1)

        'データが揃ってない状態ならscrollbarは使用不可
        If HScrollBarGraph.LargeChange < HScrollBarGraph.Maximum Then
            HScrollBarGraph.Enabled = True
        Else
            HScrollBarGraph.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' 選択されたチャンネルを更新する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateSelectedChannel()
        ' Clears every channel's selection and then marks only the one at mSelectedIndex, which
        ' must be a valid mChannels index.
        Dim i As Integer
        For i = 0 To mChannels.Count - 1
            mChannels(i).IsSelected = False
        Next i

        mChannels(mSelectedIndex).IsSelected = True

    End Sub
    ''' <summary>
    ''' トレースデータから計測値を更新する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateCalcY()
        ' グラフ状態が停止時でかつVカーソルが両方表示されている状態でVカーソル移動時のみ計測値パネルに表示されている値全てを更新する
        If mState = STATE_IDLE And CheckBoxVCur1.Checked And CheckBoxVCur2.Checked Then
            ' The dirty flag is cleared before recalculating, so a failing channel is not retried
            ' until the cursors move again.
            If mIsVCursorDirty Then
                mIsVCursorDirty = False
                ' Converts cursor times in ms into sample indices, then orders them. At 0.5 ms,
                ' cursors at 12.0 and 3.0 give 24 and 6, which are swapped into 6 and 24.
                Dim vx1 As Integer = CInt(VCursor1.XPosition / mSamplingInterval)
                Dim vx2 As Integer = CInt(VCursor2.XPosition / mSamplingInterval)
                Dim temp As Integer
                If vx1 > vx2 Then
                    temp = vx2
                    vx2 = vx1
                    vx1 = temp
                End If

                For i As Integer = 0 To mChannels.Count - 1
                    ' Stops at the first channel that cannot compute over the range; channels
                    ' after it keep their previous values.
                    If mChannels(i).CalcY(vx1, vx2) = False Then
                        Return
                    End If
                Next

            End If
        Else
            ' Outside idle, or without both V cursors checked, every channel falls back to its own
            ' default calculation.
            For i As Integer = 0 To mChannels.Count - 1
                mChannels(i).UpdateCalcY(False)
            Next
        End If

    End Sub
    ''' <summary>
    ''' 現在の状態をステータスに表示する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateStatus()
        ' Several states share one status text. Only the idle state also refreshes the measured
        ' values, and a state not listed here leaves the label unchanged.
        Select Case mState
            Case STATE_INIT
                LabelStatus.Text = My.Resources.Strings.TraceStatusIdleName
            Case STATE_IDLE
                '停止時の処理
                UpdateCalcY()
                LabelStatus.Text = My.Resources.Strings.TraceStatusIdleName
            Case STATE_CANNOTT_USE
                LabelStatus.Text = My.Resources.Strings.TraceStatusIdleName
            Case STATE_TRACEPROC_WAIT_TRIGGER
                LabelStatus.Text = My.Resources.Strings.TraceStatusTriggerName
            Case STATE_TRACEPROC_GETTNG_DATA
                LabelStatus.Text = My.Resources.Strings.TraceStatusDataReadingName
            Case STATE_DATAREAD_WAIT_FIRST
                LabelStatus.Text = My.Resources.Strings.TraceStatusDataReadingName
            Case STATE_DATAREAD_GETTING_DATA
                LabelStatus.Text = My.Resources.Strings.TraceStatusDataReadingName
            Case STATE_TRACEPROC_CHECK_TRACESTATE
                LabelStatus.Text = My.Resources.Strings.TraceStatusTriggerName
        End Select
    End Sub

#End Region

End Class
End Namespace
