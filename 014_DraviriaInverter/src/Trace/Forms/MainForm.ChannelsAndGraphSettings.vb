' Keeps the trace graph's channels, the saved graph settings and the start/stop control in step
' for the MainForm user control. A channel whose stored range fits the expected bounds is updated
' in place by ResetRange. Any other channel is rebuilt by ResetAtChannel, which swaps it out of
' four collections that share the same index order (mChannels, the flow panel's controls, the
' graph's Y axes and the graph's plots) and then replays its data. RestoreGraphSettings and
' SaveGraphSettings copy colours, legends, units and ranges between the in-memory Setting and
' ProjectGraphSettings, converting each Color to and from an ARGB integer. MainForm_Load prepares
' the cursors, zoom lists and timer and then enters the Online state. ButtonStart_Click either
' checks and syncs the inverter settings before starting a trace, or stops a trace that is already
' running.
Imports NationalInstruments.UI
Imports Draviria.Inverter.Trace.Data


Namespace Trace.Forms


''' --------------------------------------------------------------------------------
''' <summary>
''' DTM UserControl form
''' </summary>
''' --------------------------------------------------------------------------------
Partial Public Class MainForm
    Inherits System.Windows.Forms.UserControl

    ' state of DtmActiveXControl
    ' received InvokeId
    ' Flag to hold state of DtmActiveXControl
    ' Holds DataAccess layer
    ' List of current channels
    ' Trace setting current info
    ' Current sampling interval (millisecond)
    ' Index of current selected channel in mChannels
    ' Analog channel display count
    ' Digital channel display count


    Private Function NumberToChannelIndex(ByVal number As Integer, ByVal channelType As ChannelTypes) As Integer
        ' Maps a channel number of the given type to its position in mChannels with a linear
        ' search, because analog and digital channels can share the same number. If nothing
        ' matches, or the type is neither case, execution falls off the end and the function
        ' returns Integer's default value, 0.
        Dim index As Integer

        Select Case channelType
            Case ChannelTypes.Analog
                For index = 0 To mChannels.Count - 1
                    ' The type test comes first, so a digital channel numbered 3 is never returned
                    ' when analog channel 3 is requested.
                    If mChannels(index).ChannelType = ChannelTypes.Analog AndAlso _
                    number = mChannels(index).Number Then
                        Return index
                    End If
                Next
            Case ChannelTypes.Digital
                For index = 0 To mChannels.Count - 1
                    If mChannels(index).ChannelType = ChannelTypes.Digital AndAlso _
                    number = mChannels(index).Number Then
                        Return index
                    End If
                Next
        End Select
    End Function

    ''' <summary>
    ''' Applies the stored Y range of one channel, given by its number and type, to the graph.
    ''' mSetting is indexed by the channel number, while mChannels is indexed by the position found
    ''' through NumberToChannelIndex.
    ''' </summary>
    Private Sub ResetRange(ByVal number As Integer, ByVal channelType As ChannelTypes)
        Dim OverValueRange As Boolean = False
        Dim index As Integer = 0

        If channelType = ChannelTypes.Analog Then
            index = Me.NumberToChannelIndex(number, ChannelTypes.Analog)
            ' An analog range is updated in place only when it lies within -32768..32767, the
            ' range of a signed 16-bit value. For example, a range of -100..100 is set directly,
            ' while 0..40000 falls through to the full rebuild below.
            If (mSetting.Data.Channels(number).MinValue >= -32768 And mSetting.Data.Channels(number).MaxValue <= 32767) Then
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                Try
                    ' Exceptions from the channel setters are swallowed. The Finally block still
                    ' restores the default cursor, so the wait cursor can never stay on screen.
                    mChannels(index).YMax = mSetting.Data.Channels(number).MaxValue
                    mChannels(index).YMin = mSetting.Data.Channels(number).MinValue
                    mChannels(index).dataSetting.DecimalPlaces = mSetting.Data.Channels(number).DecimalPlaces
                    mChannels(index).SetYRange()
                Catch ex As Exception
                    'Do nothing
                Finally
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                End Try
            Else
                ' This branch and the digital one below only set the flag, so the rebuild runs
                ' once, after both type branches.
                OverValueRange = True
            End If
        ElseIf channelType = ChannelTypes.Digital Then
            index = Me.NumberToChannelIndex(number, ChannelTypes.Digital)
            ' Digital channels take the in-place path only when their range stays within 0..1.
            If (mSetting.Signal.Channels(number).MinValue >= 0 And mSetting.Signal.Channels(number).MaxValue <= 1) Then
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                Try
                    mChannels(index).YMax = mSetting.Signal.Channels(number).MaxValue
                    mChannels(index).YMin = mSetting.Signal.Channels(number).MinValue
                    mChannels(index).SetYRange()
                Catch ex As Exception
                    'Do nothing
                Finally
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                End Try
            Else
                OverValueRange = True
            End If
        End If
        ' index still holds the position found above. If the type matched neither branch, index is
        ' still 0 and this block is skipped, because the flag stays False.
        If OverValueRange Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Try
                ResetAtChannel(index)
            Catch ex As Exception
                ' do nothing
            Finally
                System.Windows.Forms.Cursor.Current = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Replaces the channel at the given position with a new Channel built from the old one and the
    ''' Y range in mSetting. The plotted data and the X range survive the swap.
    ''' </summary>
    Private Sub ResetAtChannel(ByVal index As Integer)
        Dim oldData As Double()
        Dim newChannel As Channel
        Dim maxYRange As Double
        Dim minYRange As Double
        Dim oldXRange As Range
        ' The Y data and the X range are captured before ClearData, because clearing the plot
        ' would discard them.
        oldData = CType(mChannels(index).GraphPlot, XYPlot).GetYData()
        Dim maxValue As Double = CType(CType(mChannels(index).GraphPlot, XYPlot).XAxis, Scale).Range.Maximum
        Dim minValue As Double = CType(CType(mChannels(index).GraphPlot, XYPlot).XAxis, Scale).Range.Minimum
        oldXRange = New Range(minValue, maxValue)

        ' The stored range is looked up by the channel's Number, not by its position, in either
        ' Signal or Data depending on the channel type.
        mChannels(index).GraphPlot.ClearData()
        If mChannels(index).ChannelType = ChannelTypes.Digital Then
            minYRange = mSetting.Signal.Channels(mChannels(index).Number).MinValue
            maxYRange = mSetting.Signal.Channels(mChannels(index).Number).MaxValue
        Else
            minYRange = mSetting.Data.Channels(mChannels(index).Number).MinValue
            maxYRange = mSetting.Data.Channels(mChannels(index).Number).MaxValue
        End If
        ' The new channel is created before the old one is removed, because its constructor reads
        ' the old channel.
        newChannel = New Channel(mChannels(index), minYRange, maxYRange)

        ' The same index is removed from all four collections. This keeps them aligned position by
        ' position, which the Insert calls below depend on.
        mChannels.RemoveAt(index)
        FlowLayoutPanel.Controls.RemoveAt(index)
        Graph.YAxes.RemoveAt(index)

        Graph.Plots.RemoveAt(index)

        ' The saved values are replayed one at a time through Plot, so the new plot is rebuilt in
        ' its original order.
        If oldData.Length > 0 Then
            For Each value As Double In oldData
                newChannel.Plot(value)
            Next
        End If

        ' Controls.Add always appends at the end, so SetChildIndex then moves that last control
        ' back to the original index. For example, with 4 controls and index 1, the new control is
        ' added at 3 and moved to 1.
        mChannels.Insert(index, newChannel)
        FlowLayoutPanel.Controls.Add(newChannel.DataControl)
        FlowLayoutPanel.Controls.SetChildIndex(FlowLayoutPanel.Controls(FlowLayoutPanel.Controls.Count - 1), index)

        Graph.YAxes.Insert(index, newChannel.YAxis)

        Graph.Plots.Insert(index, newChannel.GraphPlot)

        ' The new instance needs its selection and colour handlers attached here; otherwise clicks
        ' and colour changes on the rebuilt channel would go unhandled.
        AddHandler mChannels(index).ChannelSelected, AddressOf Channels_ChannelSelected
        AddHandler mChannels(index).SetChannelLineColorDelegate, AddressOf SetChannelColorHandler
        ' The X range is restored only after the plot is back in the graph, so the view keeps the
        ' same horizontal span it had before the rebuild.
        CType(CType(mChannels(index).GraphPlot, XYPlot).XAxis, Scale).Range = oldXRange

        ' The sampling interval and the V-cursor visibility are copied from form state, because
        ' the new channel does not inherit them from the old one.
        mChannels(index).SamplingInterval = Me.mSamplingInterval
        mChannels(index).IsVCursor1 = VCursor1.Visible
        mChannels(index).IsVCursor2 = VCursor2.Visible
        UpdateHCursorValue()
    End Sub


    ''' <summary>
    ''' Copies saved project graph settings into a Setting. Colours arrive as ARGB integers and are
    ''' turned back into Color values with Color.FromArgb.
    ''' </summary>
    Private Sub RestoreGraphSettings(ByVal source As FdtInterfaceImpl.ProjectGraphSettings, ByRef dest As Setting)
        Try
            ' A missing destination makes the whole restore a no-op.
            If dest Is Nothing Then
                Return
            End If

            ' Restore display settings
            dest.Graph.GraphTitleVisible = source.GraphTitleVisible
            dest.Graph.MeasureVisible = source.MeasureVisible
            ' Any exception in this method is swallowed, so a failure partway through leaves the
            ' fields copied before it already changed.
            dest.Graph.GraphBackColor = Color.FromArgb(source.GraphBackColor)
            dest.Graph.HCur1Color = Color.FromArgb(source.HCur1Color)
            dest.Graph.HCur2Color = Color.FromArgb(source.HCur2Color)
            dest.Graph.VCur1Color = Color.FromArgb(source.VCur1Color)
            dest.Graph.VCur2Color = Color.FromArgb(source.VCur2Color)
            dest.Graph.TriggerPointColor = Color.FromArgb(source.TriggerPointColor)

            ' Restore data channel graph settings
            If Not source.DataChannelSettings Is Nothing Then
                ' The count is clamped to the smaller side. For example, with a DataCount of 8 and
                ' 6 saved entries, channels 0..5 are restored and channels 6 and 7 keep their
                ' current values.
                Dim dataCount As Integer = CInt(dest.Data.DataCount)
                If dataCount > source.DataChannelSettings.Count Then
                    dataCount = source.DataChannelSettings.Count
                End If
                ' Data channels restore their range, colour, legend and unit.
                For i As Integer = 0 To dataCount - 1
                    dest.Data.Channels(i).MaxValue = source.DataChannelSettings(i).RangeMax
                    dest.Data.Channels(i).MinValue = source.DataChannelSettings(i).RangeMin
                    dest.Data.Channels(i).LineColor = Color.FromArgb(source.DataChannelSettings(i).GraphColor)
                    dest.Data.Channels(i).Legend = source.DataChannelSettings(i).Legend
                    dest.Data.Channels(i).Unit = source.DataChannelSettings(i).Unit
                Next
            End If

            ' Restore data signal channel graph settings
            If Not source.SignalChannelSettings Is Nothing Then
                ' Signal channels are clamped against Signal.Channels.Count in the same way, and
                ' only their colour and legend are restored, because no range is saved for them.
                Dim signalCount As Integer = dest.Signal.Channels.Count
                If signalCount > source.SignalChannelSettings.Count Then
                    signalCount = source.SignalChannelSettings.Count
                End If
                For i As Integer = 0 To signalCount - 1
                    dest.Signal.Channels(i).LineColor = Color.FromArgb(source.SignalChannelSettings(i).GraphColor)
                    dest.Signal.Channels(i).Legend = source.SignalChannelSettings(i).Legend
                Next
            End If

        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of RestoreGraphSettings: writes a Setting into ProjectGraphSettings, converting each
    ''' Color to an integer with ToArgb. dest is only read through its members and is never
    ''' replaced.
    ''' </summary>
    Private Sub SaveGraphSettings(ByVal source As Setting, ByRef dest As FdtInterfaceImpl.ProjectGraphSettings)
        Try
            If source Is Nothing Then
                Return
            End If

            Dim i As Integer

            ' Save display setting
            dest.GraphTitleVisible = source.Graph.GraphTitleVisible
            dest.MeasureVisible = source.Graph.MeasureVisible
            dest.GraphBackColor = source.Graph.GraphBackColor.ToArgb()
            dest.HCur1Color = source.Graph.HCur1Color.ToArgb()
            dest.HCur2Color = source.Graph.HCur2Color.ToArgb()
            dest.VCur1Color = source.Graph.VCur1Color.ToArgb()
            dest.VCur2Color = source.Graph.VCur2Color.ToArgb()
            dest.TriggerPointColor = source.Graph.TriggerPointColor.ToArgb()

            'Save data channel graph settings
            dest.DataChannelSettings = Nothing

            ' Because the list was reset to Nothing just above, a Setting without Data leaves
            ' DataChannelSettings as Nothing rather than keeping a stale list.
            If Not source.Data Is Nothing Then
                dest.DataChannelSettings = New List(Of FdtInterfaceImpl.DataGraphSettings)
                ' A DataCount of 0 makes the loop run from 0 to -1, so no entries are added and an
                ' empty list is saved.
                For i = 0 To CInt(source.Data.DataCount - 1)
                    Dim graphSetting As New FdtInterfaceImpl.DataGraphSettings()

                    graphSetting.RangeMax = source.Data.Channels(i).MaxValue
                    graphSetting.RangeMin = source.Data.Channels(i).MinValue
                    graphSetting.Unit = source.Data.Channels(i).Unit
                    graphSetting.Legend = source.Data.Channels(i).Legend
                    graphSetting.GraphColor = source.Data.Channels(i).LineColor.ToArgb()
                    dest.DataChannelSettings.Add(graphSetting)
                Next
            End If
            'Save data signal channel graph settings
            dest.SignalChannelSettings = Nothing

            ' The signal loop is bounded by SignalCount, whereas RestoreGraphSettings bounds it by
            ' Signal.Channels.Count.
            If Not source.Signal Is Nothing Then
                dest.SignalChannelSettings = New List(Of FdtInterfaceImpl.SignalGraphSettings)
                For i = 0 To CInt(source.Signal.SignalCount - 1)
                    Dim graphSetting As New FdtInterfaceImpl.SignalGraphSettings()

                    graphSetting.GraphColor = source.Signal.Channels(i).LineColor.ToArgb()
                    graphSetting.Legend = source.Signal.Channels(i).Legend
                    dest.SignalChannelSettings.Add(graphSetting)
                Next
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Re-applies the vertical cursors to every channel, but only for the check boxes that are
    ''' ticked. A channel's flags are left unchanged when its box is unticked.
    ''' </summary>
    Private Sub UpdateY12Plot()
        For index As Integer = 0 To mChannels.Count - 1
            If CheckBoxVCur1.Checked Then
                mChannels(index).IsVCursor1 = CheckBoxVCur1.Checked
                ' Assigning the position to itself runs the property setter again with the current
                ' value.
                mChannels(index).VCursorPos1 = mChannels(index).VCursorPos1
            End If
            If CheckBoxVCur2.Checked Then
                mChannels(index).IsVCursor2 = CheckBoxVCur2.Checked
                mChannels(index).VCursorPos2 = mChannels(index).VCursorPos2
            End If
        Next
    End Sub

    ' Number of current sampling data

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Initialize UI for DtmActiveXControl. Input parameter "IProjectGraphSettings" 
    ''' gives setting values of base application to DtmActiveXControl.
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runtime setup is skipped while the form is open in the designer.
        If Me.DesignMode Then
            Return
        End If

        ' Set the focus
        Me.ActiveControl = ButtonStart

        'Initial value about cursor
        HCursor1.Visible = False
        HCursor2.Visible = False
        VCursor1.Visible = False
        VCursor2.Visible = False
        CheckBoxHCur1.Enabled = False
        CheckBoxHCur2.Enabled = False
        CheckBoxVCur1.Enabled = False
        CheckBoxVCur2.Enabled = False

        LabelHCur1Pos.Text = ""
        LabelHCur2Pos.Text = ""
        LabelVCur1Pos.Text = ""
        LabelVCur2Pos.Text = ""

        'Initial value about scroll value
        HScrollBarGraph.Enabled = False
        ' The scroll bar starts with LargeChange equal to Maximum, so the thumb spans the whole
        ' track until the sampling count changes.
        HScrollBarGraph.Minimum = 0
        HScrollBarGraph.Maximum = DEFAULT_SAMPLING_COUNT
        HScrollBarGraph.LargeChange = DEFAULT_SAMPLING_COUNT
        mSamplingCount = DEFAULT_SAMPLING_COUNT

        'initial value about zoom axis X combobox
        With Me.ComboBoxZoomAxisX
            .Items.Clear()
            ' The X zoom combo box is bound to KeyValuePair items. Key supplies the Double zoom
            ' factor as SelectedValue, and Value supplies the label built from the TraceZoom
            ' format string.
            .ValueMember = "Key"
            .DisplayMember = "Value"
            Dim zoomString As String = My.Resources.Strings.TraceZoom
            Dim listORange As New List(Of KeyValuePair(Of Double, String))()

            'Set value for zoom in X axis
            listORange.Add(New KeyValuePair(Of Double, String)(0.01, String.Format(zoomString, "1/100")))
            listORange.Add(New KeyValuePair(Of Double, String)(0.02, String.Format(zoomString, "1/50")))
            listORange.Add(New KeyValuePair(Of Double, String)(0.05, String.Format(zoomString, "1/20")))
            listORange.Add(New KeyValuePair(Of Double, String)(0.1, String.Format(zoomString, "1/10")))
            listORange.Add(New KeyValuePair(Of Double, String)(0.2, String.Format(zoomString, "1/5")))
            listORange.Add(New KeyValuePair(Of Double, String)(0.25, String.Format(zoomString, "1/4")))
            listORange.Add(New KeyValuePair(Of Double, String)(0.5, String.Format(zoomString, "1/2")))
            listORange.Add(New KeyValuePair(Of Double, String)(1, String.Format(zoomString, "1")))
            listORange.Add(New KeyValuePair(Of Double, String)(2, String.Format(zoomString, "2")))
            listORange.Add(New KeyValuePair(Of Double, String)(5, String.Format(zoomString, "5")))
            listORange.Add(New KeyValuePair(Of Double, String)(10, String.Format(zoomString, "10")))
            listORange.Add(New KeyValuePair(Of Double, String)(20, String.Format(zoomString, "20")))
            listORange.Add(New KeyValuePair(Of Double, String)(50, String.Format(zoomString, "50")))
            listORange.Add(New KeyValuePair(Of Double, String)(100, String.Format(zoomString, "100")))
            ' SelectedValue can only be matched against bound keys, so it is set after DataSource.
            ' The X axis starts at a zoom factor of 1.
            .DataSource = listORange
            .SelectedValue = 1.0
            .Enabled = False
        End With

        ' Initial value about zoom axis Y combobox
        With Me.ComboBoxZoomAxisY
            .Items.Clear()
            .ValueMember = "Key"
            .DisplayMember = "Value"
            Dim zoomString As String = My.Resources.Strings.TraceZoom
            Dim listORange As New List(Of KeyValuePair(Of Double, String))()

            'Set value for zoom in Y axis
            listORange.Add(New KeyValuePair(Of Double, String)(0.01, String.Format(zoomString, "1/100")))
            listORange.Add(New KeyValuePair(Of Double, String)(0.02, String.Format(zoomString, "1/50")))
            listORange.Add(New KeyValuePair(Of Double, String)(0.05, String.Format(zoomString, "1/20")))
            listORange.Add(New KeyValuePair(Of Double, String)(0.1, String.Format(zoomString, "1/10")))
            listORange.Add(New KeyValuePair(Of Double, String)(0.2, String.Format(zoomString, "1/5")))
            listORange.Add(New KeyValuePair(Of Double, String)(0.25, String.Format(zoomString, "1/4")))
            listORange.Add(New KeyValuePair(Of Double, String)(0.5, String.Format(zoomString, "1/2")))
            listORange.Add(New KeyValuePair(Of Double, String)(1, String.Format(zoomString, "1")))
            listORange.Add(New KeyValuePair(Of Double, String)(2, String.Format(zoomString, "2")))
            listORange.Add(New KeyValuePair(Of Double, String)(5, String.Format(zoomString, "5")))
            listORange.Add(New KeyValuePair(Of Double, String)(10, String.Format(zoomString, "10")))
            listORange.Add(New KeyValuePair(Of Double, String)(20, String.Format(zoomString, "20")))
            listORange.Add(New KeyValuePair(Of Double, String)(50, String.Format(zoomString, "50")))
            listORange.Add(New KeyValuePair(Of Double, String)(100, String.Format(zoomString, "100")))
            .DataSource = listORange
            ' The Y axis starts at a zoom factor of 0.2, from the same list of factors as the X
            ' axis.
            .SelectedValue = 0.2
            .Enabled = False
        End With

        'Disable toobar functions
        ComboBoxSelectedY.Enabled = False
        UpDownPosAxisY.Enabled = False
        ButtonShowDefault.Enabled = False

        LabelModeValue.Text = ""
        LabelSamplingCycleValue.Text = ""

        ' Initialize trigger point
        TriggerPointCursor.XPosition = 0
        TriggerPointCursor.YPosition = 0
        SetTriggerPoint()

        ' The placeholder label's text and background both match the form's background colour, so
        ' it takes up space without being seen.
        LabelDummyForScrollBar.BackColor = Me.BackColor
        LabelDummyForScrollBar.ForeColor = Me.BackColor

        ' The data timer's Interval is in milliseconds, so it ticks about every 20 ms.
        TimerGetData.Interval = 20

        ' The form enters the Online state only after every control above has been initialised.
        ChangeState(DtmState.Online)

    End Sub

    ''' <summary>
    ''' The sender is the Channel raising the event. Its Index becomes the selection, and the Y
    ''' selection combo box is then moved to the same position, which assumes the combo box lists
    ''' channels in mChannels order.
    ''' </summary>
    Private Sub Channels_ChannelSelected(ByVal sender As Object, ByVal e As EventArgs)
        Dim selectedChannel As Channel = CType(sender, Channel)
        mSelectedIndex = selectedChannel.Index
        UpdateSelectedChannel()
        ComboBoxSelectedY.SelectedIndex = mSelectedIndex
    End Sub

    ''' <summary>
    ''' Writes a colour chosen on a channel back into mSetting, using the channel number. This lets
    ''' SaveGraphSettings later persist the change.
    ''' </summary>
    Private Sub SetChannelColorHandler(ByVal type As ChannelTypes, ByVal number As Integer, ByVal lineColor As Color)
        If type = ChannelTypes.Analog Then
            mSetting.Data.Channels(number).LineColor = lineColor
        ElseIf type = ChannelTypes.Digital Then
            mSetting.Signal.Channels(number).LineColor = lineColor

        End If
    End Sub

    Private Sub TimerOnlineStatus_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerOnlineStatus.Tick
        ' Each tick hands off to the data access layer, and nothing else happens here.
        mDataAccess.TimerOnlineStatus()
    End Sub

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Click event of start button 
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Private Sub ButtonStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        Dim errMesges() As String
        Dim message As String = String.Empty

        Dim currentSetting As Setting
        Dim compResult As EnumCompareResult
        Dim otherCompResult As EnumCompareResult
        Dim syncCfgMsgDlgResult As EnumSyncSettingResult

        ' Resource messages are stored as "title;body" and split on the semicolon. A literal \n in
        ' the body is replaced with a real line break.
        If Not mDataAccess.IsConnect Then
            errMesges = My.Resources.Strings.TraceInverterDisconnect.Split(";"c)
            message = errMesges(1).Replace("\n", Environment.NewLine)
            MessageBox.Show(message, errMesges(0), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        Select Case mState
            'Need some processing in background
            Case DtmState.Online

                ' An invalid setting ends the click without any message.
                If Not mSetting.isValid Then
                    Return
                End If

                currentSetting = Nothing
                ' currentSetting is passed by reference and may come back filled with the settings
                ' read from the inverter, which SyncInverterSetting uses below.
                If Not CompareInverterSetting(False, currentSetting, compResult, otherCompResult) Then
                    Return
                End If

                ' The sync dialog appears only on a mismatch. Closing it with anything other than
                ' OK aborts the start.
                If compResult <> EnumCompareResult.Match Then
                    syncCfgMsgDlgResult = EnumSyncSettingResult.Cancel

                    Using dlg As New SyncConfigMessage()
                        If dlg.ShowDialog() <> DialogResult.OK Then
                            Return
                        End If
                        syncCfgMsgDlgResult = dlg.syncSettingResult
                    End Using

                    ' On a Cancel result, mSetting is written to the inverter. On success the user
                    ' is asked whether to store it, and a failed store aborts the start.
                    If syncCfgMsgDlgResult = EnumSyncSettingResult.Cancel Then
                        If Not mDataAccess.WriteSetting(mSetting) Then
                            errMesges = My.Resources.Strings.TraceSettingError.Split(";"c)
                            MessageBox.Show(errMesges(1), errMesges(0), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                            Return
                        Else
                            errMesges = My.Resources.Strings.TraceSyncSettingINVFinish.Split(";"c)
                            MessageBox.Show(errMesges(1), errMesges(0), MessageBoxButtons.OK, MessageBoxIcon.Information)

                            If MessageBox.Show(My.Resources.Strings.SaveCheck, My.Resources.Strings.FuncMenuInvSave, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                                Using StoreFrom As New InvStoreForm(mFdtInterfaceImpl, mInvokeId)
                                    StoreFrom.ShowDialog()
                                    If Not StoreFrom.storedResult Then
                                        MessageBox.Show(My.Resources.Strings.ParamHSAccessFailMessage, My.Resources.Strings.FuncMenuInvSave, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        Return
                                    End If
                                End Using
                            End If
                        End If
                    ElseIf syncCfgMsgDlgResult = EnumSyncSettingResult.ApplyInverter Then
                        ' On an ApplyInverter result, the settings read from the inverter are
                        ' applied through SyncInverterSetting, and a failure aborts the start.
                        If Not SyncInverterSetting(currentSetting) Then
                            Return
                        End If
                    End If
                End If

                'verify inverter setting
                If mAnalogCount = 0 And mDigitalCount = 0 Then
                    ' At least one analog or digital channel must be enabled before a trace can
                    ' start.
                    errMesges = My.Resources.Strings.TraceEnabledChannelWarning.Split(";"c)
                    message = errMesges(1).Replace("\n", Environment.NewLine)
                    MessageBox.Show(message, errMesges(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If
                If Not mSetting.Trigger.isValid Then
                    errMesges = My.Resources.Strings.TraceTriggerWarning.Split(";"c)
                    message = errMesges(1).Replace("\n", Environment.NewLine)
                    MessageBox.Show(message, errMesges(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If

                ' The plot data is refreshed before StartTrace, so the new trace begins on a fresh
                ' plot.
                RefreshPlotData()

                If Not StartTrace() Then
                    Return
                End If

                ' The state changes only after StartTrace succeeds, so a failed start leaves the
                ' form Online.
                ChangeState(DtmState.TraceProcForStart)
                'Wait for get data from inverter

            Case STATE_TRACEPROC_GETTNG_DATA, DtmState.TraceProcForStart
                ' When a trace is starting or collecting data, the same button stops it, and the
                ' form returns to Online only if StopTrace succeeds.
                If Not StopTrace() Then
                    Return
                End If
                ChangeState(DtmState.Online)
        End Select
    End Sub

End Class
End Namespace
