Namespace Trace.Forms
Partial Public Class MainForm
    Inherits System.Windows.Forms.UserControl

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.XAxis1 = New NationalInstruments.UI.XAxis
        Me.TextBoxTitle = New System.Windows.Forms.TextBox
        Me.WaveformPlot1 = New NationalInstruments.UI.WaveformPlot
        Me.YAxis1 = New NationalInstruments.UI.YAxis
        Me.HScrollBarGraph = New System.Windows.Forms.HScrollBar
        Me.Graph = New NationalInstruments.UI.WindowsForms.WaveformGraph
        Me.HCursor1 = New NationalInstruments.UI.XYCursor
        Me.HCursor2 = New NationalInstruments.UI.XYCursor
        Me.VCursor1 = New NationalInstruments.UI.XYCursor
        Me.VCursor2 = New NationalInstruments.UI.XYCursor
        Me.TriggerPointCursor = New NationalInstruments.UI.XYCursor
        Me.ComboBoxZoomAxisY = New System.Windows.Forms.ComboBox
        Me.ComboBoxZoomAxisX = New System.Windows.Forms.ComboBox
        Me.LabelPercent = New System.Windows.Forms.Label
        Me.LabelMode = New System.Windows.Forms.Label
        Me.LabelStatus = New System.Windows.Forms.Label
        Me.LabelShowPos = New System.Windows.Forms.Label
        Me.LabelMaxY = New System.Windows.Forms.Label
        Me.LabelTimeRight = New System.Windows.Forms.Label
        Me.LabelTimeLeft = New System.Windows.Forms.Label
        Me.LabelMinY = New System.Windows.Forms.Label
        Me.LabelAxisY = New System.Windows.Forms.Label
        Me.LabelAxisX = New System.Windows.Forms.Label
        Me.LabelTrigger = New System.Windows.Forms.Label
        Me.LabelVCur2 = New System.Windows.Forms.Label
        Me.LabelVCur1 = New System.Windows.Forms.Label
        Me.LabelHCur2 = New System.Windows.Forms.Label
        Me.LabelHCur1 = New System.Windows.Forms.Label
        Me.CheckBoxTrigger = New System.Windows.Forms.CheckBox
        Me.CheckBoxVCur2 = New System.Windows.Forms.CheckBox
        Me.CheckBoxVCur1 = New System.Windows.Forms.CheckBox
        Me.CheckBoxHCur2 = New System.Windows.Forms.CheckBox
        Me.CheckBoxHCur1 = New System.Windows.Forms.CheckBox
        Me.ButtonReadData = New System.Windows.Forms.Button
        Me.ButtonReadSetting = New System.Windows.Forms.Button
        Me.ButtonSetting = New System.Windows.Forms.Button
        Me.ButtonShowDefault = New System.Windows.Forms.Button
        Me.ButtonPrint = New System.Windows.Forms.Button
        Me.ButtonSaveFile = New System.Windows.Forms.Button
        Me.ButtonLoadFile = New System.Windows.Forms.Button
        Me.ButtonStart = New System.Windows.Forms.Button
        Me.FlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel
        Me.PrintDocument = New System.Drawing.Printing.PrintDocument
        Me.UpDownPosAxisY = New System.Windows.Forms.NumericUpDown
        Me.TimerGetData = New System.Windows.Forms.Timer(Me.components)
        Me.LabelHCur1Pos = New System.Windows.Forms.Label
        Me.LabelHCur2Pos = New System.Windows.Forms.Label
        Me.LabelVCur1Pos = New System.Windows.Forms.Label
        Me.LabelVCur2Pos = New System.Windows.Forms.Label
        Me.TimerOnlineStatus = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBoxGraph = New System.Windows.Forms.GroupBox
        Me.ButtonStart2nd = New System.Windows.Forms.Button
        Me.FlowLayoutChSignalPanel = New System.Windows.Forms.FlowLayoutPanel
        Me.LabelSamplingCycleValue = New System.Windows.Forms.Label
        Me.LabelSamplingCycle = New System.Windows.Forms.Label
        Me.GroupBoxSettingY = New System.Windows.Forms.GroupBox
        Me.ComboBoxSelectedY = New System.Windows.Forms.ComboBox
        Me.LabelModeValue = New System.Windows.Forms.Label
        Me.GroupBoxSettingX = New System.Windows.Forms.GroupBox
        Me.LabelDummyForScrollBar = New System.Windows.Forms.Label
        Me.TimerUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.TimerCheckTraceState = New System.Windows.Forms.Timer(Me.components)
        CType(Me.Graph, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HCursor1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HCursor2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VCursor1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VCursor2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TriggerPointCursor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UpDownPosAxisY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxGraph.SuspendLayout()
        Me.GroupBoxSettingY.SuspendLayout()
        Me.GroupBoxSettingX.SuspendLayout()
        Me.SuspendLayout()
        '
        'XAxis1
        '
        Me.XAxis1.MajorDivisions.GridVisible = True
        Me.XAxis1.Range = New NationalInstruments.UI.Range(0.0R, 20.0R)
        '
        'TextBoxTitle
        '
        resources.ApplyResources(Me.TextBoxTitle, "TextBoxTitle")
        Me.TextBoxTitle.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxTitle.Name = "TextBoxTitle"
        '
        'WaveformPlot1
        '
        Me.WaveformPlot1.XAxis = Me.XAxis1
        Me.WaveformPlot1.YAxis = Me.YAxis1
        '
        'YAxis1
        '
        '
        'HScrollBarGraph
        '
        resources.ApplyResources(Me.HScrollBarGraph, "HScrollBarGraph")
        Me.HScrollBarGraph.MinimumSize = New System.Drawing.Size(0, 16)
        Me.HScrollBarGraph.Name = "HScrollBarGraph"
        '
        'Graph
        '
        resources.ApplyResources(Me.Graph, "Graph")
        Me.Graph.Border = NationalInstruments.UI.Border.None
        Me.Graph.Cursors.AddRange(New NationalInstruments.UI.XYCursor() {Me.HCursor1, Me.HCursor2, Me.VCursor1, Me.VCursor2, Me.TriggerPointCursor})
        Me.Graph.Name = "Graph"
        Me.Graph.Plots.AddRange(New NationalInstruments.UI.WaveformPlot() {Me.WaveformPlot1})
        Me.Graph.XAxes.AddRange(New NationalInstruments.UI.XAxis() {Me.XAxis1})
        Me.Graph.YAxes.AddRange(New NationalInstruments.UI.YAxis() {Me.YAxis1})
        '
        'HCursor1
        '
        Me.HCursor1.LabelDisplay = NationalInstruments.UI.XYCursorLabelDisplay.None
        Me.HCursor1.Plot = Me.WaveformPlot1
        Me.HCursor1.PointSize = New System.Drawing.Size(0, 0)
        Me.HCursor1.PointStyle = NationalInstruments.UI.PointStyle.None
        Me.HCursor1.VerticalCrosshairMode = NationalInstruments.UI.CursorCrosshairMode.None
        '
        'HCursor2
        '
        Me.HCursor2.Plot = Me.WaveformPlot1
        Me.HCursor2.PointSize = New System.Drawing.Size(0, 0)
        Me.HCursor2.PointStyle = NationalInstruments.UI.PointStyle.None
        Me.HCursor2.VerticalCrosshairMode = NationalInstruments.UI.CursorCrosshairMode.None
        '
        'VCursor1
        '
        Me.VCursor1.Color = System.Drawing.Color.Red
        Me.VCursor1.HorizontalCrosshairMode = NationalInstruments.UI.CursorCrosshairMode.None
        Me.VCursor1.Plot = Me.WaveformPlot1
        Me.VCursor1.PointSize = New System.Drawing.Size(0, 0)
        Me.VCursor1.PointStyle = NationalInstruments.UI.PointStyle.None
        Me.VCursor1.XPosition = 0.0R
        Me.VCursor1.YPosition = 0.0R
        '
        'VCursor2
        '
        Me.VCursor2.HorizontalCrosshairMode = NationalInstruments.UI.CursorCrosshairMode.None
        Me.VCursor2.Plot = Me.WaveformPlot1
        Me.VCursor2.PointSize = New System.Drawing.Size(0, 0)
        Me.VCursor2.PointStyle = NationalInstruments.UI.PointStyle.None
        '
        'TriggerPointCursor
        '
        Me.TriggerPointCursor.HorizontalCrosshairMode = NationalInstruments.UI.CursorCrosshairMode.None
        Me.TriggerPointCursor.Plot = Me.WaveformPlot1
        Me.TriggerPointCursor.PointSize = New System.Drawing.Size(0, 0)
        Me.TriggerPointCursor.PointStyle = NationalInstruments.UI.PointStyle.None
        Me.TriggerPointCursor.SnapMode = NationalInstruments.UI.CursorSnapMode.Floating
        Me.TriggerPointCursor.Visible = False
        '
        'ComboBoxZoomAxisY
        '
        Me.ComboBoxZoomAxisY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxZoomAxisY.FormattingEnabled = True
        Me.ComboBoxZoomAxisY.Items.AddRange(New Object() {resources.GetString("ComboBoxZoomAxisY.Items"), resources.GetString("ComboBoxZoomAxisY.Items1"), resources.GetString("ComboBoxZoomAxisY.Items2"), resources.GetString("ComboBoxZoomAxisY.Items3"), resources.GetString("ComboBoxZoomAxisY.Items4"), resources.GetString("ComboBoxZoomAxisY.Items5"), resources.GetString("ComboBoxZoomAxisY.Items6"), resources.GetString("ComboBoxZoomAxisY.Items7"), resources.GetString("ComboBoxZoomAxisY.Items8"), resources.GetString("ComboBoxZoomAxisY.Items9"), resources.GetString("ComboBoxZoomAxisY.Items10"), resources.GetString("ComboBoxZoomAxisY.Items11"), resources.GetString("ComboBoxZoomAxisY.Items12"), resources.GetString("ComboBoxZoomAxisY.Items13")})
        resources.ApplyResources(Me.ComboBoxZoomAxisY, "ComboBoxZoomAxisY")
        Me.ComboBoxZoomAxisY.Name = "ComboBoxZoomAxisY"
        '
        'ComboBoxZoomAxisX
        '
        Me.ComboBoxZoomAxisX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxZoomAxisX.FormattingEnabled = True
        Me.ComboBoxZoomAxisX.Items.AddRange(New Object() {resources.GetString("ComboBoxZoomAxisX.Items"), resources.GetString("ComboBoxZoomAxisX.Items1"), resources.GetString("ComboBoxZoomAxisX.Items2"), resources.GetString("ComboBoxZoomAxisX.Items3"), resources.GetString("ComboBoxZoomAxisX.Items4"), resources.GetString("ComboBoxZoomAxisX.Items5"), resources.GetString("ComboBoxZoomAxisX.Items6")})
        resources.ApplyResources(Me.ComboBoxZoomAxisX, "ComboBoxZoomAxisX")
        Me.ComboBoxZoomAxisX.Name = "ComboBoxZoomAxisX"
        '
        'LabelPercent
        '
        resources.ApplyResources(Me.LabelPercent, "LabelPercent")
        Me.LabelPercent.Name = "LabelPercent"
        '
        'LabelMode
        '
        Me.LabelMode.AutoEllipsis = True
        resources.ApplyResources(Me.LabelMode, "LabelMode")
        Me.LabelMode.Name = "LabelMode"
        '
        'LabelStatus
        '
        resources.ApplyResources(Me.LabelStatus, "LabelStatus")
        Me.LabelStatus.AutoEllipsis = True
        Me.LabelStatus.Name = "LabelStatus"
        '
        'LabelShowPos
        '
        Me.LabelShowPos.AutoEllipsis = True
        resources.ApplyResources(Me.LabelShowPos, "LabelShowPos")
        Me.LabelShowPos.Name = "LabelShowPos"
        '
        'LabelMaxY
        '
        resources.ApplyResources(Me.LabelMaxY, "LabelMaxY")
        Me.LabelMaxY.Name = "LabelMaxY"
        '
        'LabelTimeRight
        '
        resources.ApplyResources(Me.LabelTimeRight, "LabelTimeRight")
        Me.LabelTimeRight.Name = "LabelTimeRight"
        '
        'LabelTimeLeft
        '
        resources.ApplyResources(Me.LabelTimeLeft, "LabelTimeLeft")
        Me.LabelTimeLeft.Name = "LabelTimeLeft"
        '
        'LabelMinY
        '
        resources.ApplyResources(Me.LabelMinY, "LabelMinY")
        Me.LabelMinY.Name = "LabelMinY"
        '
        'LabelAxisY
        '
        Me.LabelAxisY.AutoEllipsis = True
        resources.ApplyResources(Me.LabelAxisY, "LabelAxisY")
        Me.LabelAxisY.Name = "LabelAxisY"
        '
        'LabelAxisX
        '
        Me.LabelAxisX.AutoEllipsis = True
        resources.ApplyResources(Me.LabelAxisX, "LabelAxisX")
        Me.LabelAxisX.Name = "LabelAxisX"
        '
        'LabelTrigger
        '
        Me.LabelTrigger.AutoEllipsis = True
        resources.ApplyResources(Me.LabelTrigger, "LabelTrigger")
        Me.LabelTrigger.Name = "LabelTrigger"
        '
        'LabelVCur2
        '
        Me.LabelVCur2.AutoEllipsis = True
        resources.ApplyResources(Me.LabelVCur2, "LabelVCur2")
        Me.LabelVCur2.Name = "LabelVCur2"
        '
        'LabelVCur1
        '
        Me.LabelVCur1.AutoEllipsis = True
        resources.ApplyResources(Me.LabelVCur1, "LabelVCur1")
        Me.LabelVCur1.Name = "LabelVCur1"
        '
        'LabelHCur2
        '
        Me.LabelHCur2.AutoEllipsis = True
        resources.ApplyResources(Me.LabelHCur2, "LabelHCur2")
        Me.LabelHCur2.Name = "LabelHCur2"
        '
        'LabelHCur1
        '
        Me.LabelHCur1.AutoEllipsis = True
        resources.ApplyResources(Me.LabelHCur1, "LabelHCur1")
        Me.LabelHCur1.Name = "LabelHCur1"
        '
        'CheckBoxTrigger
        '
        Me.CheckBoxTrigger.AutoEllipsis = True
        Me.CheckBoxTrigger.Checked = True
        Me.CheckBoxTrigger.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.CheckBoxTrigger, "CheckBoxTrigger")
        Me.CheckBoxTrigger.Name = "CheckBoxTrigger"
        Me.CheckBoxTrigger.UseVisualStyleBackColor = True
        '
        'CheckBoxVCur2
        '
        Me.CheckBoxVCur2.AutoEllipsis = True
        Me.CheckBoxVCur2.Checked = True
        Me.CheckBoxVCur2.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.CheckBoxVCur2, "CheckBoxVCur2")
        Me.CheckBoxVCur2.Name = "CheckBoxVCur2"
        Me.CheckBoxVCur2.UseVisualStyleBackColor = True
        '
        'CheckBoxVCur1
        '
        Me.CheckBoxVCur1.AutoEllipsis = True
        Me.CheckBoxVCur1.Checked = True
        Me.CheckBoxVCur1.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.CheckBoxVCur1, "CheckBoxVCur1")
        Me.CheckBoxVCur1.Name = "CheckBoxVCur1"
        Me.CheckBoxVCur1.UseVisualStyleBackColor = True
        '
        'CheckBoxHCur2
        '
        Me.CheckBoxHCur2.AutoEllipsis = True
        Me.CheckBoxHCur2.Checked = True
        Me.CheckBoxHCur2.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.CheckBoxHCur2, "CheckBoxHCur2")
        Me.CheckBoxHCur2.Name = "CheckBoxHCur2"
        Me.CheckBoxHCur2.UseVisualStyleBackColor = True
        '
        'CheckBoxHCur1
        '
        Me.CheckBoxHCur1.AutoEllipsis = True
        Me.CheckBoxHCur1.Checked = True
        Me.CheckBoxHCur1.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.CheckBoxHCur1, "CheckBoxHCur1")
        Me.CheckBoxHCur1.Name = "CheckBoxHCur1"
        Me.CheckBoxHCur1.UseVisualStyleBackColor = True
        '
        'ButtonReadData
        '
        Me.ButtonReadData.AutoEllipsis = True
        resources.ApplyResources(Me.ButtonReadData, "ButtonReadData")
        Me.ButtonReadData.Name = "ButtonReadData"
        Me.ButtonReadData.UseVisualStyleBackColor = True
        '
        'ButtonReadSetting
        '
        Me.ButtonReadSetting.AutoEllipsis = True
        resources.ApplyResources(Me.ButtonReadSetting, "ButtonReadSetting")
        Me.ButtonReadSetting.Name = "ButtonReadSetting"
        Me.ButtonReadSetting.UseVisualStyleBackColor = True
        '
        'ButtonSetting
        '
        Me.ButtonSetting.AutoEllipsis = True
        resources.ApplyResources(Me.ButtonSetting, "ButtonSetting")
        Me.ButtonSetting.Name = "ButtonSetting"
        Me.ButtonSetting.UseVisualStyleBackColor = True
        '
        'ButtonShowDefault
        '
        Me.ButtonShowDefault.AutoEllipsis = True
        resources.ApplyResources(Me.ButtonShowDefault, "ButtonShowDefault")
        Me.ButtonShowDefault.Name = "ButtonShowDefault"
        Me.ButtonShowDefault.UseVisualStyleBackColor = True
        '
        'ButtonPrint
        '
        Me.ButtonPrint.AutoEllipsis = True
        resources.ApplyResources(Me.ButtonPrint, "ButtonPrint")
        Me.ButtonPrint.Name = "ButtonPrint"
        Me.ButtonPrint.UseVisualStyleBackColor = True
        '
        'ButtonSaveFile
        '
        Me.ButtonSaveFile.AutoEllipsis = True
        resources.ApplyResources(Me.ButtonSaveFile, "ButtonSaveFile")
        Me.ButtonSaveFile.Name = "ButtonSaveFile"
        Me.ButtonSaveFile.UseVisualStyleBackColor = True
        '
        'ButtonLoadFile
        '
        Me.ButtonLoadFile.AutoEllipsis = True
        resources.ApplyResources(Me.ButtonLoadFile, "ButtonLoadFile")
        Me.ButtonLoadFile.Name = "ButtonLoadFile"
        Me.ButtonLoadFile.UseVisualStyleBackColor = True
        '
        'ButtonStart
        '
        Me.ButtonStart.AutoEllipsis = True
        Me.ButtonStart.BackColor = System.Drawing.Color.RoyalBlue
        Me.ButtonStart.ForeColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ButtonStart, "ButtonStart")
        Me.ButtonStart.Name = "ButtonStart"
        Me.ButtonStart.UseVisualStyleBackColor = False
        '
        'FlowLayoutPanel
        '
        resources.ApplyResources(Me.FlowLayoutPanel, "FlowLayoutPanel")
        Me.FlowLayoutPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FlowLayoutPanel.Name = "FlowLayoutPanel"
        '
        'UpDownPosAxisY
        '
        Me.UpDownPosAxisY.DecimalPlaces = 2
        resources.ApplyResources(Me.UpDownPosAxisY, "UpDownPosAxisY")
        Me.UpDownPosAxisY.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.UpDownPosAxisY.Minimum = New Decimal(New Integer() {10000, 0, 0, -2147483648})
        Me.UpDownPosAxisY.Name = "UpDownPosAxisY"
        '
        'TimerGetData
        '
        '
        'LabelHCur1Pos
        '
        Me.LabelHCur1Pos.AutoEllipsis = True
        resources.ApplyResources(Me.LabelHCur1Pos, "LabelHCur1Pos")
        Me.LabelHCur1Pos.Name = "LabelHCur1Pos"
        '
        'LabelHCur2Pos
        '
        Me.LabelHCur2Pos.AutoEllipsis = True
        resources.ApplyResources(Me.LabelHCur2Pos, "LabelHCur2Pos")
        Me.LabelHCur2Pos.Name = "LabelHCur2Pos"
        '
        'LabelVCur1Pos
        '
        Me.LabelVCur1Pos.AutoEllipsis = True
        resources.ApplyResources(Me.LabelVCur1Pos, "LabelVCur1Pos")
        Me.LabelVCur1Pos.Name = "LabelVCur1Pos"
        '
        'LabelVCur2Pos
        '
        Me.LabelVCur2Pos.AutoEllipsis = True
        resources.ApplyResources(Me.LabelVCur2Pos, "LabelVCur2Pos")
        Me.LabelVCur2Pos.Name = "LabelVCur2Pos"
        '
        'GroupBoxGraph
        '
        resources.ApplyResources(Me.GroupBoxGraph, "GroupBoxGraph")
        Me.GroupBoxGraph.Controls.Add(Me.ButtonStart2nd)
        Me.GroupBoxGraph.Controls.Add(Me.ButtonLoadFile)
        Me.GroupBoxGraph.Controls.Add(Me.FlowLayoutChSignalPanel)
        Me.GroupBoxGraph.Controls.Add(Me.ButtonSaveFile)
        Me.GroupBoxGraph.Controls.Add(Me.FlowLayoutPanel)
        Me.GroupBoxGraph.Controls.Add(Me.ButtonPrint)
        Me.GroupBoxGraph.Controls.Add(Me.LabelSamplingCycleValue)
        Me.GroupBoxGraph.Controls.Add(Me.LabelSamplingCycle)
        Me.GroupBoxGraph.Controls.Add(Me.LabelTrigger)
        Me.GroupBoxGraph.Controls.Add(Me.LabelMaxY)
        Me.GroupBoxGraph.Controls.Add(Me.CheckBoxTrigger)
        Me.GroupBoxGraph.Controls.Add(Me.GroupBoxSettingY)
        Me.GroupBoxGraph.Controls.Add(Me.LabelModeValue)
        Me.GroupBoxGraph.Controls.Add(Me.LabelMode)
        Me.GroupBoxGraph.Controls.Add(Me.LabelTimeLeft)
        Me.GroupBoxGraph.Controls.Add(Me.GroupBoxSettingX)
        Me.GroupBoxGraph.Controls.Add(Me.LabelMinY)
        Me.GroupBoxGraph.Controls.Add(Me.TextBoxTitle)
        Me.GroupBoxGraph.Controls.Add(Me.LabelTimeRight)
        Me.GroupBoxGraph.Controls.Add(Me.HScrollBarGraph)
        Me.GroupBoxGraph.Controls.Add(Me.Graph)
        Me.GroupBoxGraph.Controls.Add(Me.ButtonReadData)
        Me.GroupBoxGraph.Controls.Add(Me.LabelStatus)
        Me.GroupBoxGraph.Controls.Add(Me.ButtonReadSetting)
        Me.GroupBoxGraph.Controls.Add(Me.ButtonStart)
        Me.GroupBoxGraph.Controls.Add(Me.ButtonSetting)
        Me.GroupBoxGraph.MinimumSize = New System.Drawing.Size(DEFAULT_SAMPLING_COUNT, 700)
        Me.GroupBoxGraph.Name = "GroupBoxGraph"
        Me.GroupBoxGraph.TabStop = False
        '
        'ButtonStart2nd
        '
        Me.ButtonStart2nd.AutoEllipsis = True
        Me.ButtonStart2nd.BackColor = System.Drawing.Color.SteelBlue
        Me.ButtonStart2nd.ForeColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ButtonStart2nd, "ButtonStart2nd")
        Me.ButtonStart2nd.Name = "ButtonStart2nd"
        Me.ButtonStart2nd.UseVisualStyleBackColor = False
        '
        'FlowLayoutChSignalPanel
        '
        resources.ApplyResources(Me.FlowLayoutChSignalPanel, "FlowLayoutChSignalPanel")
        Me.FlowLayoutChSignalPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FlowLayoutChSignalPanel.Name = "FlowLayoutChSignalPanel"
        '
        'LabelSamplingCycleValue
        '
        Me.LabelSamplingCycleValue.AutoEllipsis = True
        resources.ApplyResources(Me.LabelSamplingCycleValue, "LabelSamplingCycleValue")
        Me.LabelSamplingCycleValue.Name = "LabelSamplingCycleValue"
        '
        'LabelSamplingCycle
        '
        Me.LabelSamplingCycle.AutoEllipsis = True
        resources.ApplyResources(Me.LabelSamplingCycle, "LabelSamplingCycle")
        Me.LabelSamplingCycle.Name = "LabelSamplingCycle"
        '
        'GroupBoxSettingY
        '
        Me.GroupBoxSettingY.Controls.Add(Me.ComboBoxSelectedY)
        Me.GroupBoxSettingY.Controls.Add(Me.CheckBoxHCur1)
        Me.GroupBoxSettingY.Controls.Add(Me.CheckBoxHCur2)
        Me.GroupBoxSettingY.Controls.Add(Me.UpDownPosAxisY)
        Me.GroupBoxSettingY.Controls.Add(Me.ComboBoxZoomAxisY)
        Me.GroupBoxSettingY.Controls.Add(Me.LabelHCur2Pos)
        Me.GroupBoxSettingY.Controls.Add(Me.LabelHCur1)
        Me.GroupBoxSettingY.Controls.Add(Me.LabelHCur1Pos)
        Me.GroupBoxSettingY.Controls.Add(Me.LabelAxisY)
        Me.GroupBoxSettingY.Controls.Add(Me.LabelPercent)
        Me.GroupBoxSettingY.Controls.Add(Me.LabelHCur2)
        Me.GroupBoxSettingY.Controls.Add(Me.ButtonShowDefault)
        Me.GroupBoxSettingY.Controls.Add(Me.LabelShowPos)
        resources.ApplyResources(Me.GroupBoxSettingY, "GroupBoxSettingY")
        Me.GroupBoxSettingY.Name = "GroupBoxSettingY"
        Me.GroupBoxSettingY.TabStop = False
        '
        'ComboBoxSelectedY
        '
        Me.ComboBoxSelectedY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSelectedY.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxSelectedY, "ComboBoxSelectedY")
        Me.ComboBoxSelectedY.Name = "ComboBoxSelectedY"
        '
        'LabelModeValue
        '
        Me.LabelModeValue.AutoEllipsis = True
        resources.ApplyResources(Me.LabelModeValue, "LabelModeValue")
        Me.LabelModeValue.Name = "LabelModeValue"
        '
        'GroupBoxSettingX
        '
        Me.GroupBoxSettingX.Controls.Add(Me.LabelAxisX)
        Me.GroupBoxSettingX.Controls.Add(Me.ComboBoxZoomAxisX)
        Me.GroupBoxSettingX.Controls.Add(Me.LabelVCur2Pos)
        Me.GroupBoxSettingX.Controls.Add(Me.CheckBoxVCur1)
        Me.GroupBoxSettingX.Controls.Add(Me.LabelVCur1Pos)
        Me.GroupBoxSettingX.Controls.Add(Me.CheckBoxVCur2)
        Me.GroupBoxSettingX.Controls.Add(Me.LabelVCur1)
        Me.GroupBoxSettingX.Controls.Add(Me.LabelVCur2)
        resources.ApplyResources(Me.GroupBoxSettingX, "GroupBoxSettingX")
        Me.GroupBoxSettingX.Name = "GroupBoxSettingX"
        Me.GroupBoxSettingX.TabStop = False
        '
        'LabelDummyForScrollBar
        '
        Me.LabelDummyForScrollBar.BackColor = System.Drawing.SystemColors.Highlight
        resources.ApplyResources(Me.LabelDummyForScrollBar, "LabelDummyForScrollBar")
        Me.LabelDummyForScrollBar.Name = "LabelDummyForScrollBar"
        '
        'TimerUpdate
        '
        Me.TimerUpdate.Interval = 500
        '
        'MainForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBoxGraph)
        Me.Controls.Add(Me.LabelDummyForScrollBar)
        Me.Name = "MainForm"
        CType(Me.Graph, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HCursor1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HCursor2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VCursor1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VCursor2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TriggerPointCursor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UpDownPosAxisY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxGraph.ResumeLayout(False)
        Me.GroupBoxGraph.PerformLayout()
        Me.GroupBoxSettingY.ResumeLayout(False)
        Me.GroupBoxSettingY.PerformLayout()
        Me.GroupBoxSettingX.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents XAxis1 As NationalInstruments.UI.XAxis
End Class
End Namespace
