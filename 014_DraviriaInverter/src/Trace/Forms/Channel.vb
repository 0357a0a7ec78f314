' Builds and drives one trace channel on a shared waveform graph: each instance owns a
' WaveformPlot bound to the common X axis and to its own hidden, fixed-range Y axis. An analog
' channel is paired with a DataControl panel that shows cursor readouts, range labels and
' statistics; a digital channel is paired with a SignalControl. Zoom and position settings are
' turned into a Y range by UpdateYRange, and samples are appended through Plot. Events from the
' panel are relayed outward as ChannelSelected and SetChannelLineColorDelegate, and the copy
' constructor moves the plot, axis and panel to a new instance with different Y limits.
Imports NationalInstruments
Imports NationalInstruments.UI

Namespace Trace.Forms
<System.Runtime.InteropServices.ComVisible(True)> Partial Public Class Channel

#Region "メンバー関数"

    ''' <summary>
    ''' Set only by the analog constructor and stays Nothing for digital channels; LineColor writes
    ''' the chosen colour back into it.
    ''' </summary>
    Public dataSetting As Draviria.Inverter.Trace.Data.DataSettingChannel = Nothing
    ''' <summary>
    ''' Set only by the digital constructor; the analog constructor leaves it Nothing.
    ''' </summary>
    Public signalSetting As Draviria.Inverter.Trace.Data.SignalSettingChannel = Nothing

    ''' <summary>
    ''' Analog constructor: builds a DataControl panel from the setting and takes unit, legend and Y
    ''' limits from it.
    ''' </summary>
    Public Sub New(ByVal fdtInterface As FdtInterfaceImpl, ByVal index As Integer, ByVal number As Integer, _
            ByVal setting As Data.DataSettingChannel, ByVal xAxis As NationalInstruments.UI.XAxis)
        mFdtInterface = fdtInterface
        dataSetting = setting
        mIndex = index
        mNumber = number
        mDataControl = New DataControl(number, setting)
        AddHandler mDataControl.DataVisibleChanged, AddressOf DataControl_DataVisibleChanged
        AddHandler mDataControl.DataSelected, AddressOf DataControl_DataSelected
        AddHandler mDataControl.ChangeColor, AddressOf DataControl_ChangeColor
        mChannelType = Data.ChannelTypes.Analog
        mUnit = setting.Unit
        mLegend = setting.Legend

        ' Zoom 1 and position 0 make the visible Y range exactly MinValue..MaxValue; DefaultYAxis
        ' later restores these values.
        mYZoomDefault = 1.0
        mYPosDefault = 0.0
        mGraphXAxis = xAxis
        mYZoom = mYZoomDefault
        mYPos = mYPosDefault
        mYMin = setting.MinValue
        mYMax = setting.MaxValue
        InitYAxis()
        ' InitYAxis coloured the axis from mLineColor, which no constructor has set yet, so the
        ' setting's colour is applied here explicitly.
        CType(mGraphYAxis.MajorDivisions, ScaleLabeledDivisions).LabelForeColor = setting.LineColor
        mGraphYAxis.OriginLineColor = setting.LineColor
        mGraphYAxis.BaseLineColor = setting.LineColor
        UpdateYRange()

        ' DefaultIncrement 1.0 gives the x step used when no increment is passed; Plot always
        ' passes the sampling interval. The plot keeps up to 10000 points.
        mGraphPlot = New WaveformPlot()
        mGraphPlot.XAxis = mGraphXAxis
        mGraphPlot.YAxis = mGraphYAxis
        mGraphPlot.LineColor = setting.LineColor
        mGraphPlot.DefaultIncrement = 1.0
        mGraphPlot.HistoryCapacity = 10000
    End Sub

    ''' <summary>
    ''' Digital constructor: builds a SignalControl instead, so mDataControl and dataSetting stay
    ''' Nothing and every analog-only path below must be skipped for this type.
    ''' </summary>
    Public Sub New(ByVal fdtInterface As FdtInterfaceImpl, ByVal index As Integer, ByVal number As Integer, _
            ByVal setting As Data.SignalSettingChannel, ByVal xAxis As NationalInstruments.UI.XAxis)
        mFdtInterface = fdtInterface
        signalSetting = setting
        mIndex = index
        mNumber = number
        mSignalControl = New SignalControl(number, setting)
        AddHandler mSignalControl.DataVisibleChanged, AddressOf SignalControl_DataVisibleChanged
        AddHandler mSignalControl.DataSelected, AddressOf SignalControl_DataSelected
        AddHandler mSignalControl.ChangeColor, AddressOf SignalControl_ChangeColor
        mChannelType = Data.ChannelTypes.Digital
        mLegend = setting.Legend

        ' Digital defaults zoom out and shift down. For limits 0..1, zoom 0.2 gives a span of 5
        ' and position -10 gives an offset of -0.5, so the axis shows -0.5..4.5 and the signal
        ' sits in the lower part of the graph.
        mYZoomDefault = 0.2
        mYPosDefault = -10.0
        mGraphXAxis = xAxis
        mYZoom = mYZoomDefault
        mYPos = mYPosDefault
        mYMin = setting.MinValue
        mYMax = setting.MaxValue
        InitYAxis()
        CType(mGraphYAxis.MajorDivisions, ScaleLabeledDivisions).LabelForeColor = setting.LineColor
        mGraphYAxis.OriginLineColor = setting.LineColor
        mGraphYAxis.BaseLineColor = setting.LineColor
        UpdateYRange()

        mGraphPlot = New WaveformPlot()
        mGraphPlot.XAxis = mGraphXAxis
        mGraphPlot.YAxis = mGraphYAxis
        mGraphPlot.LineColor = setting.LineColor
        mGraphPlot.DefaultIncrement = 1.0
        mGraphPlot.HistoryCapacity = 10000
    End Sub

    ''' <summary>
    ''' Builds a replacement channel with new Y limits min and max. It takes over the same plot, X
    ''' axis, Y axis and panel objects from the given channel and copies cursor, zoom, statistics
    ''' and display state.
    ''' </summary>
    Public Sub New(ByVal channel As Channel, ByVal min As Double, ByVal max As Double)
        mFdtInterface = channel.mFdtInterface
        mGraphPlot = channel.mGraphPlot
        mGraphXAxis = channel.mGraphXAxis
        mIndex = channel.mIndex
        mNumber = channel.mNumber
        mSignalControl = channel.mSignalControl
        mYZoom = channel.mYZoom
        mYPos = channel.mYPos
        mYMin = min
        mYMax = max
        mYZoomDefault = channel.mYZoomDefault
        mYPosDefault = channel.mYPosDefault
        mVCursorPos1 = channel.mVCursorPos1
        mVCursorPos2 = channel.mVCursorPos2
        mHCursorPos1 = channel.mHCursorPos1
        mHCursorPos2 = channel.mHCursorPos2
        mChannelType = channel.mChannelType
        mCalcYMax = channel.mCalcYMax
        mCalcYMin = channel.mCalcYMin
        mCalcYAvg = channel.mCalcYAvg
        mCalcYRms = channel.mCalcYRms
        mUnit = channel.mUnit
        mLegend = channel.mLegend
        mLineColor = channel.mLineColor
        mSamplingInterval = channel.mSamplingInterval
        mIsVCursor1 = channel.mIsVCursor1
        mIsVCursor2 = channel.mIsVCursor2

        Me.dataSetting = channel.dataSetting
        Me.signalSetting = channel.signalSetting

        mDataControl = New DataControl(mNumber, Me.dataSetting)
        ' The panel that replaces the one just built is the old channel's, so selection state and
        ' labels carry over.
        mDataControl = channel.mDataControl
        ' The old channel's handlers are removed before new ones are added so that panel events
        ' reach only this instance.
        RemoveHandler mDataControl.DataVisibleChanged, AddressOf channel.DataControl_DataVisibleChanged
        RemoveHandler mDataControl.DataSelected, AddressOf channel.DataControl_DataSelected
        RemoveHandler mDataControl.ChangeColor, AddressOf channel.DataControl_ChangeColor
        AddHandler mDataControl.DataVisibleChanged, AddressOf DataControl_DataVisibleChanged
        AddHandler mDataControl.DataSelected, AddressOf DataControl_DataSelected
        AddHandler mDataControl.ChangeColor, AddressOf DataControl_ChangeColor
        mDataControl.IsSelected = channel.DataControl.IsSelected
        InitYAxis()
        ' The existing axis replaces the one InitYAxis just created, so the shared plot keeps its
        ' axis; the range is then recomputed from the new limits and the plot is rebound to it.
        mGraphYAxis = channel.mGraphYAxis
        CType(mGraphYAxis.MajorDivisions, ScaleLabeledDivisions).LabelForeColor = channel.dataSetting.LineColor
        mGraphYAxis.OriginLineColor = channel.dataSetting.LineColor
        mGraphYAxis.BaseLineColor = channel.dataSetting.LineColor
        UpdateYRange()
        mGraphPlot.YAxis = mGraphYAxis
    End Sub

    Public ReadOnly Property GraphPlot() As NationalInstruments.UI.WaveformPlot
        Get
            Return mGraphPlot
        End Get
    End Property

    Public ReadOnly Property YAxis() As NationalInstruments.UI.YAxis
        Get
            Return mGraphYAxis
        End Get
    End Property

    Public ReadOnly Property Index() As Integer
        Get
            Return mIndex
        End Get
    End Property

    Public ReadOnly Property Number() As Integer
        Get
            Return mNumber
        End Get
    End Property

    Public ReadOnly Property DataControl() As DataControl
        Get
            Return mDataControl
        End Get
    End Property

    Public ReadOnly Property SignalControl() As SignalControl
        Get
            Return mSignalControl
        End Get
    End Property

    Public ReadOnly Property CalcYMax() As Double
        Get
            Return mCalcYMax
        End Get
    End Property

    Public ReadOnly Property CalcYMin() As Double
        Get
            Return mCalcYMin
        End Get
    End Property

    Public ReadOnly Property CalcYAvg() As Double
        Get
            Return mCalcYAvg
        End Get
    End Property

    Public ReadOnly Property CalcYRms() As Double
        Get
            Return mCalcYRms
        End Get
    End Property

    ''' <summary>
    ''' Serves as the x increment when plotting and as the divisor that turns cursor x positions
    ''' into sample indices.
    ''' </summary>
    Public Property SamplingInterval() As Double
        Set(ByVal value As Double)
            mSamplingInterval = value
        End Set
        Get
            SamplingInterval = mSamplingInterval
        End Get
    End Property

    Public Property YMax() As Double
        Set(ByVal value As Double)
            mYMax = value
        End Set
        Get
            YMax = mYMax
        End Get
    End Property

    Public Property YMin() As Double
        Set(ByVal value As Double)
            mYMin = value
        End Set
        Get
            YMin = mYMin
        End Get
    End Property

    ''' <summary>
    ''' YZoom, YPos, YMin and YMax only store values; call SetYRange to apply them to the axis.
    ''' </summary>
    Public Property YZoom() As Double
        Set(ByVal value As Double)
            mYZoom = value
        End Set
        Get
            YZoom = mYZoom
        End Get
    End Property

    Public Property YPos() As Double
        Set(ByVal value As Double)
            mYPos = value
        End Set
        Get
            YPos = mYPos
        End Get
    End Property

    ''' <summary>
    ''' Stores cursor 1's x position and, for analog channels, refreshes the Y1 readout and the
    ''' difference label.
    ''' </summary>
    Public Property VCursorPos1() As Double
        Set(ByVal value As Double)
            mVCursorPos1 = value
            If ChannelType = Data.ChannelTypes.Analog Then
                ' Default format shows two decimals followed by the unit; for parameter targets
                ' the setting's decimal count is used, e.g. 3 gives "{0:f3}{1}" and 1.5 with unit
                ' "A" shows "1.500A".
                Dim format As String = "{0:f2}{1}"
                If dataSetting.Target = Data.DataTarget.Parameter Then
                    format = "{0:f" + dataSetting.DecimalPlaces.ToString() + "}{1}"
                End If
                ' The x position becomes a sample index by dividing by the interval and rounding
                ' with CInt: 0.26 / 0.1 = 2.6 becomes index 3.
                Dim cursorIndex As Integer = CInt(value / mSamplingInterval)
                Dim yData As Double() = mGraphPlot.GetYData()
                ' The readout is blanked when the cursor is off, there is no data, or the index
                ' falls outside the plot's stored data.
                If Not mIsVCursor1 Or (yData.Length = 0) Or (cursorIndex < 0) Or (yData.Length <= cursorIndex) Then
                    mDataControl.LabelDataY1.Text = ""
                    mDataControl.LabelDataYDiff.Text = ""
                Else
                    mDataControl.LabelDataY1.Text = String.Format(format, yData(cursorIndex), mUnit)
                    ' The difference is written only while the other cursor shows a value; it is
                    ' always Y2 minus Y1.
                    If mDataControl.LabelDataY2.Text <> "" Then
                        mDataControl.LabelDataYDiff.Text = String.Format(format, _
                            yData(CInt(mVCursorPos2 / mSamplingInterval)) - yData(cursorIndex), mUnit)
                    End If
                End If
            End If
        End Set
        Get
            VCursorPos1 = mVCursorPos1
        End Get
    End Property

    ''' <summary>
    ''' Mirror of VCursorPos1 for cursor 2; the difference keeps the same sign, Y2 minus Y1.
    ''' </summary>
    Public Property VCursorPos2() As Double
        Set(ByVal value As Double)
            mVCursorPos2 = value
            If ChannelType = Data.ChannelTypes.Analog Then
                Dim format As String = "{0:f2}{1}"
                If dataSetting.Target = Data.DataTarget.Parameter Then
                    format = "{0:f" + dataSetting.DecimalPlaces.ToString() + "}{1}"
                End If
                Dim cursorIndex As Integer = CInt(value / mSamplingInterval)
                Dim yData As Double() = mGraphPlot.GetYData()
                If Not mIsVCursor2 Or (yData.Length = 0) Or (cursorIndex < 0) Or (yData.Length <= cursorIndex) Then
                    mDataControl.LabelDataY2.Text = ""
                    mDataControl.LabelDataYDiff.Text = ""
                Else
                    mDataControl.LabelDataY2.Text = String.Format(format, yData(cursorIndex), mUnit)
                    If mDataControl.LabelDataY1.Text <> "" Then
                        mDataControl.LabelDataYDiff.Text = String.Format(format, _
                            yData(cursorIndex) - yData(CInt(mVCursorPos1 / mSamplingInterval)), mUnit)
                    End If
                End If
            End If
        End Set
        Get
            VCursorPos2 = mVCursorPos2
        End Get
    End Property

    Public Property HCursorPos1() As Double
        Set(ByVal value As Double)
            mHCursorPos1 = value
        End Set
        Get
            HCursorPos1 = mHCursorPos1
        End Get
    End Property

    Public Property HCursorPos2() As Double
        Set(ByVal value As Double)
            mHCursorPos2 = value
        End Set
        Get
            HCursorPos2 = mHCursorPos2
        End Get
    End Property

    Public ReadOnly Property ChannelType() As Data.ChannelTypes
        Get
            Return mChannelType
        End Get
    End Property

    ''' <summary>
    ''' Routes selection to the panel of the channel's type, since only one of the two panels
    ''' exists.
    ''' </summary>
    Public Property IsSelected() As Boolean
        Set(ByVal value As Boolean)
            If mChannelType = Data.ChannelTypes.Analog Then
                mDataControl.IsSelected = value
            Else
                mSignalControl.IsSelected = value
            End If
        End Set
        Get
            If mChannelType = Data.ChannelTypes.Analog Then
                Return mDataControl.IsSelected
            End If
            Return mSignalControl.IsSelected
        End Get
    End Property

    Public Property YAxisGridVisible() As Boolean
        Set(ByVal value As Boolean)
            mGraphYAxis.MajorDivisions.GridVisible = value
        End Set
        Get
            Return mGraphYAxis.MajorDivisions.GridVisible
        End Get
    End Property

    ''' <summary>
    ''' Switching the cursor off, or having no data, clears its readout and the difference;
    ''' switching it on fills nothing until VCursorPos1 is set again.
    ''' </summary>
    Public Property IsVCursor1() As Boolean
        Set(ByVal value As Boolean)
            mIsVCursor1 = value
            If ChannelType = Data.ChannelTypes.Analog Then
                Dim yData As Double() = mGraphPlot.GetYData()
                If (yData.Length = 0) Or Not value Then
                    mDataControl.LabelDataY1.Text = ""
                    mDataControl.LabelDataYDiff.Text = ""
                End If
            End If
        End Set
        Get
            Return mIsVCursor1
        End Get
    End Property

    Public Property IsVCursor2() As Boolean
        Set(ByVal value As Boolean)
            mIsVCursor2 = value
            If ChannelType = Data.ChannelTypes.Analog Then
                Dim yData As Double() = mGraphPlot.GetYData()
                If (yData.Length = 0) Or Not value Then
                    mDataControl.LabelDataY2.Text = ""
                    mDataControl.LabelDataYDiff.Text = ""
                End If
            End If
        End Set
        Get
            Return mIsVCursor2
        End Get
    End Property

    Public Property Unit() As String
        Set(ByVal value As String)
            mUnit = value
        End Set
        Get
            Return mUnit
        End Get
    End Property

    ''' <summary>
    ''' Besides storing the text, puts it on the name label of whichever panel this channel has.
    ''' </summary>
    Public Property Legend() As String
        Set(ByVal value As String)
            mLegend = value
            If ChannelType = Data.ChannelTypes.Analog Then
                mDataControl.LabelName.Text = mLegend
            Else
                mSignalControl.LabelName.Text = mLegend
            End If
        End Set
        Get
            Return mLegend
        End Get
    End Property

    ''' <summary>
    ''' Applies the colour to the axis labels, origin and base lines and the plot line, and writes
    ''' it into the setting object for the channel's type.
    ''' </summary>
    Public Property LineColor() As System.Drawing.Color
        Set(ByVal value As System.Drawing.Color)
            mLineColor = value
            CType(mGraphYAxis.MajorDivisions, NationalInstruments.UI.ScaleLabeledDivisions).LabelForeColor = value
            mGraphYAxis.OriginLineColor = value
            mGraphYAxis.BaseLineColor = value
            mGraphPlot.LineColor = value
            If ChannelType = Data.ChannelTypes.Analog Then
                dataSetting.LineColor = value
            Else
                signalSetting.LineColor = value
            End If
        End Set
        Get
            Return mLineColor
        End Get
    End Property

    ''' <summary>
    ''' Appends one sample at the next x position, spaced by the sampling interval.
    ''' </summary>
    Public Sub Plot(ByVal y As Double)
        mGraphPlot.PlotYAppend(y, mSamplingInterval)
    End Sub

    ''' <summary>
    ''' Restores the zoom and position given in the constructor and reapplies the range.
    ''' </summary>
    Public Sub DefaultYAxis()
        mYZoom = mYZoomDefault
        mYPos = mYPosDefault
        UpdateYRange()
    End Sub

    ''' <summary>
    ''' Computes max, min, mean and RMS over the inclusive sample range startIndex..endIndex and
    ''' shows them. Returns False for a reversed or out-of-range span; digital channels return True
    ''' without computing anything.
    ''' </summary>
    Public Function CalcY(ByVal startIndex As Integer, ByVal endIndex As Integer) As Boolean
        If ChannelType <> Data.ChannelTypes.Analog Then
            Return True
        End If
        Dim yData As Double() = mGraphPlot.GetYData()
        Dim dataLen As Integer = endIndex - startIndex + 1
        If startIndex > endIndex Then
            Return False
        End If
        If (startIndex < 0) Or (yData.Length <= endIndex) Then
            Return False
        End If

        ' Max and min are seeded with the first sample so that any data sign works.
        mCalcYMax = yData(startIndex)
        mCalcYMin = yData(startIndex)
        mCalcYAvg = 0.0
        mCalcYRms = 0.0
        Dim i As Integer
        For i = startIndex To endIndex
            If mCalcYMax < yData(i) Then
                mCalcYMax = yData(i)
            End If
            If mCalcYMin > yData(i) Then
                mCalcYMin = yData(i)
            End If
            mCalcYAvg = mCalcYAvg + yData(i)
            mCalcYRms = mCalcYRms + yData(i) * yData(i)
        Next
        ' Example: samples 3 and 4 give mean 7/2 = 3.5 and RMS sqrt((9 + 16) / 2) ≈ 3.54.
        mCalcYAvg = mCalcYAvg / dataLen
        mCalcYRms = mCalcYRms / dataLen
        mCalcYRms = Math.Sqrt(mCalcYRms)

        UpdateCalcY(True)
        Return True
    End Function

    ''' <summary>
    ''' With bShow True, writes the last computed statistics to the panel; with False, blanks them.
    ''' </summary>
    Public Sub UpdateCalcY(ByVal bShow As Boolean)
        If ChannelType <> Data.ChannelTypes.Analog Then
            Return
        End If
        If bShow Then
            Dim format As String = "{0:f2}{1}"
            If dataSetting.Target = Data.DataTarget.Parameter Then
                format = "{0:f" + dataSetting.DecimalPlaces.ToString() + "}{1}"
            End If
            mDataControl.LabelDataMaxValue.Text = String.Format(format, mCalcYMax, mUnit)
            mDataControl.LabelDataMinValue.Text = String.Format(format, mCalcYMin, mUnit)
            mDataControl.LabelDataAverageValue.Text = String.Format(format, mCalcYAvg, mUnit)
            mDataControl.LabelDataEffectiveValue.Text = String.Format(format, mCalcYRms, mUnit)
        Else
            mDataControl.LabelDataMaxValue.Text = ""
            mDataControl.LabelDataMinValue.Text = ""
            mDataControl.LabelDataAverageValue.Text = ""
            mDataControl.LabelDataEffectiveValue.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Reformats every analog readout (statistics, range limits, cursors, difference) with the
    ''' current unit and decimal setting, for use after those change.
    ''' </summary>
    Public Sub UpdateUnitDisplay()
        If ChannelType <> Data.ChannelTypes.Analog Then
            Return
        End If

        Dim format As String = "{0:f2}{1}"
        If dataSetting.Target = Data.DataTarget.Parameter Then
            format = "{0:f" + dataSetting.DecimalPlaces.ToString() + "}{1}"
        End If

        'データが１つのときはCalcYも実行されないため考慮する必要あり
        If mGraphPlot.HistoryCount > 0 Then
            mDataControl.LabelDataMaxValue.Text = String.Format(format, mCalcYMax, mUnit)
            mDataControl.LabelDataMinValue.Text = String.Format(format, mCalcYMin, mUnit)
            mDataControl.LabelDataAverageValue.Text = String.Format(format, mCalcYAvg, mUnit)
            mDataControl.LabelDataEffectiveValue.Text = String.Format(format, mCalcYRms, mUnit)
        End If

        ' Range labels are taken from the axis itself, so they match whatever UpdateYRange last
        ' set.
        mDataControl.LabelDataMaxY.Text = String.Format(format, mGraphYAxis.Range.Maximum, mUnit)
        mDataControl.LabelDataMinY.Text = String.Format(format, mGraphYAxis.Range.Minimum, mUnit)
        Dim cursorIndex As Integer = CInt(mVCursorPos1 / mSamplingInterval)
        Dim yData As Double() = mGraphPlot.GetYData()
        If Not mIsVCursor1 Or (yData.Length = 0) Or (cursorIndex < 0) Or (yData.Length <= cursorIndex) Then
            mDataControl.LabelDataY1.Text = ""
        Else
            mDataControl.LabelDataY1.Text = String.Format(format, yData(cursorIndex), mUnit)
        End If
        cursorIndex = CInt(mVCursorPos2 / mSamplingInterval)
        If Not mIsVCursor2 Or (yData.Length = 0) Or (cursorIndex < 0) Or (yData.Length <= cursorIndex) Then
            mDataControl.LabelDataY2.Text = ""
        Else
            mDataControl.LabelDataY2.Text = String.Format(format, yData(cursorIndex), mUnit)
        End If
        ' The difference needs both readouts; at this point cursorIndex still holds cursor 2's
        ' index, giving Y2 minus Y1.
        If (mDataControl.LabelDataY1.Text = "") Or (mDataControl.LabelDataY2.Text = "") Then
            mDataControl.LabelDataYDiff.Text = ""
        Else
            mDataControl.LabelDataYDiff.Text = String.Format(format, _
                yData(cursorIndex) - yData(CInt(mVCursorPos1 / mSamplingInterval)), mUnit)
        End If
    End Sub

    ''' <summary>
    ''' Public entry that applies the stored zoom, position and limits to the axis.
    ''' </summary>
    Public Sub SetYRange()
        UpdateYRange()
    End Sub

    ''' <summary>
    ''' Reapplies the axis styling, then re-sets the colour from the plot line so that the labels,
    ''' lines and setting all match it, then reapplies the range.
    ''' </summary>
    Public Sub InitYRange()
        InitYAxis()
        LineColor = mGraphPlot.LineColor
        UpdateYRange()
    End Sub

    ''' <summary>
    ''' Converts limits, zoom and position into the axis range. Reversed limits leave the axis
    ''' unchanged.
    ''' </summary>
    Private Sub UpdateYRange()
        If mYMax < mYMin Then
            Return
        End If
        Dim zoom As Double = mYZoom
        ' Zoom divides the span; a zoom of 0 is left as 0, which gives a zero-length range at the
        ' lower limit.
        If mYZoom <> 0.0 Then
            zoom = 1.0 / mYZoom
        End If
        Dim length As Double = (mYMax - mYMin) * zoom
        ' Position is a percentage of the visible span. Example: limits 0..100, zoom 2 gives span
        ' 50; position 20 gives offset 10, so the range is 10..60.
        Dim offset As Double = length * mYPos / 100.0
        Dim min As Double = mYMin + offset
        Dim max As Double = min + length
        mGraphYAxis.Range = New NationalInstruments.UI.Range(min, max)
        If ChannelType = Data.ChannelTypes.Analog Then
            Dim format As String = "{0:f2}{1}"
            If dataSetting.Target = Data.DataTarget.Parameter Then
                format = "{0:f" + dataSetting.DecimalPlaces.ToString() + "}{1}"
            End If
            mDataControl.LabelDataMaxY.Text = String.Format(format, max, mUnit)
            mDataControl.LabelDataMinY.Text = String.Format(format, min, mUnit)
        End If
    End Sub

    ''' <summary>
    ''' Creates the Y axis only if none exists, so calling it again restyles the current axis.
    ''' </summary>
    Private Sub InitYAxis()
        If mGraphYAxis Is Nothing Then mGraphYAxis = New YAxis()
        ' The axis is hidden; it still scales this channel's plot, letting traces with different
        ' ranges share one graph area.
        mGraphYAxis.Visible = False

        mGraphYAxis.MajorDivisions.GridVisible = True
        mGraphYAxis.MajorDivisions.GridLineStyle = LineStyle.Dot
        CType(mGraphYAxis.MajorDivisions, ScaleLabeledDivisions).LabelForeColor = LineColor
        mGraphYAxis.LogBase = 10
        mGraphYAxis.AutoSpacing = False
        ' Fixed mode stops the axis from autoscaling, so only UpdateYRange moves its range.
        mGraphYAxis.Mode = AxisMode.Fixed
        mGraphYAxis.OriginLineColor = LineColor
        mGraphYAxis.OriginLineWidth = 2.0F
        mGraphYAxis.BaseLineColor = LineColor
        mGraphYAxis.BaseLineVisible = True
    End Sub

    ''' <summary>
    ''' Showing or hiding the data toggles both the trace and its grid lines.
    ''' </summary>
    Private Sub DataControl_DataVisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        mGraphPlot.Visible = mDataControl.DataVisible
        Me.YAxisGridVisible = mDataControl.DataVisible
    End Sub

    Private Sub SignalControl_DataVisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        mGraphPlot.Visible = mSignalControl.DataVisible
        Me.YAxisGridVisible = mSignalControl.DataVisible
    End Sub

    ''' <summary>
    ''' Selection in either panel is re-raised with this channel as the sender, so listeners can
    ''' tell which channel was picked.
    ''' </summary>
    Private Sub DataControl_DataSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent ChannelSelected(Me, New System.EventArgs)
    End Sub

    Private Sub SignalControl_DataSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent ChannelSelected(Me, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Takes the colour picked in the panel, applies it through LineColor and announces the type,
    ''' number and colour.
    ''' </summary>
    Private Sub DataControl_ChangeColor(ByVal sender As Object, ByVal e As System.EventArgs)
        LineColor = mDataControl.LineColor
        RaiseEvent SetChannelLineColorDelegate(Data.ChannelTypes.Analog, mNumber, LineColor)
    End Sub

    Private Sub SignalControl_ChangeColor(ByVal sender As Object, ByVal e As System.EventArgs)
        LineColor = mSignalControl.LineColor
        RaiseEvent SetChannelLineColorDelegate(Data.ChannelTypes.Digital, mNumber, LineColor)
    End Sub

    Public Event ChannelSelected(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Carries channel type and number so a listener can find the matching channel setting.
    ''' </summary>
    Public Delegate Sub SetChannelLineColorEventHandler(ByVal type As Data.ChannelTypes, ByVal number As Integer, ByVal lineColor As System.Drawing.Color)
    Public Event SetChannelLineColorDelegate As SetChannelLineColorEventHandler

#End Region

#Region "メンバー変数"
    Private mGraphPlot As WaveformPlot
    Private mGraphYAxis As YAxis
    Private mGraphXAxis As XAxis
    Private mIndex As Integer
    Private mNumber As Integer
    Private mDataControl As DataControl
    Private mSignalControl As SignalControl
    ''' <summary>
    ''' Zoom is a divisor of the limit span and position a percentage of the visible span; see
    ''' UpdateYRange.
    ''' </summary>
    Private mYZoom As Double
    Private mYPos As Double
    Private mYMin As Double
    Private mYMax As Double
    Private mYZoomDefault As Double = 1.0
    Private mYPosDefault As Double = 0.0
    Private mVCursorPos1 As Double = 0.0
    Private mVCursorPos2 As Double = 0.0
    Private mHCursorPos1 As Double = 0.0
    Private mHCursorPos2 As Double = 0.0
    Private mChannelType As Data.ChannelTypes
    Private mCalcYMax As Double
    Private mCalcYMin As Double
    Private mCalcYAvg As Double
    Private mCalcYRms As Double
    Private mUnit As String
    Private mLegend As String
    Private mLineColor As System.Drawing.Color
    ''' <summary>
    ''' Defaults to 1.0 so plotting and cursor indexing work before an interval is assigned.
    ''' </summary>
    Private mSamplingInterval As Double = 1.0
    Private mIsVCursor1 As Boolean
    Private mIsVCursor2 As Boolean
#End Region
End Class
End Namespace
