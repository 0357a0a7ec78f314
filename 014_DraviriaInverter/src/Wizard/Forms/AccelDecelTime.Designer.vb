Namespace Wizard.Forms
Partial Class AccelDecelTime
    Inherits BaseEditControl

    'Control overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer = Nothing

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AccelDecelTime))
        Me.tabAccelDecel = New System.Windows.Forms.TabControl
        Me.tabPageAccelDecel = New System.Windows.Forms.TabPage
        Me.pnlViewAccelDecel = New System.Windows.Forms.Panel
        Me.nigAccDecGraph = New NationalInstruments.UI.WindowsForms.ComplexGraph
        Me.nigAccDecPlot = New NationalInstruments.UI.ComplexPlot
        Me.nigAccDecXAxis = New NationalInstruments.UI.ComplexXAxis
        Me.nigAccDecYAxis = New NationalInstruments.UI.ComplexYAxis
        Me.lblAccdecViewDescription = New System.Windows.Forms.Label
        Me.lblAccDecGraphXCaption = New System.Windows.Forms.Label
        Me.lblAccDecGraphYCaption = New Draviria.Inverter.Wizard.Controls.RotateLabel
        Me.pnlEditAccelDecel = New System.Windows.Forms.Panel
        Me.tlpAccDec = New System.Windows.Forms.TableLayoutPanel
        Me.pnlAccdecDec3 = New System.Windows.Forms.Panel
        Me.nudAccdecA096 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblAccdecA096Name = New System.Windows.Forms.Label
        Me.pnlAccdecAcc2 = New System.Windows.Forms.Panel
        Me.nudAccdecA092 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblAccdecA092Name = New System.Windows.Forms.Label
        Me.pnlAccdecDec2 = New System.Windows.Forms.Panel
        Me.nudAccdecA093 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblAccdecA093Name = New System.Windows.Forms.Label
        Me.lblAccdecFixCol3 = New System.Windows.Forms.Label
        Me.pnlAccdecDec1 = New System.Windows.Forms.Panel
        Me.nudAccdecF003 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblAccdecF003Name = New System.Windows.Forms.Label
        Me.lblAccdecFixRow2 = New System.Windows.Forms.Label
        Me.lblAccdecFixCol2 = New System.Windows.Forms.Label
        Me.lblAccdecFixRow1 = New System.Windows.Forms.Label
        Me.lblAccdecFixCol1 = New System.Windows.Forms.Label
        Me.pnlAccdecAcc1 = New System.Windows.Forms.Panel
        Me.nudAccdecF002 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblAccdecF002Name = New System.Windows.Forms.Label
        Me.pnlAccdecAcc3 = New System.Windows.Forms.Panel
        Me.nudAccdecA095 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblAccdecA095Name = New System.Windows.Forms.Label
        Me.lblAccdecText = New System.Windows.Forms.Label
        Me.pcmdAccdecA094 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.lblAccdecA094Name = New System.Windows.Forms.Label
        Me.lblAccdecSubText = New System.Windows.Forms.Label
        Me.tabAccelDecel.SuspendLayout()
        Me.tabPageAccelDecel.SuspendLayout()
        Me.pnlViewAccelDecel.SuspendLayout()
        CType(Me.nigAccDecGraph, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlEditAccelDecel.SuspendLayout()
        Me.tlpAccDec.SuspendLayout()
        Me.pnlAccdecDec3.SuspendLayout()
        CType(Me.nudAccdecA096, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAccdecAcc2.SuspendLayout()
        CType(Me.nudAccdecA092, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAccdecDec2.SuspendLayout()
        CType(Me.nudAccdecA093, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAccdecDec1.SuspendLayout()
        CType(Me.nudAccdecF003, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAccdecAcc1.SuspendLayout()
        CType(Me.nudAccdecF002, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAccdecAcc3.SuspendLayout()
        CType(Me.nudAccdecA095, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabAccelDecel
        '
        Me.tabAccelDecel.AccessibleDescription = Nothing
        Me.tabAccelDecel.AccessibleName = Nothing
        resources.ApplyResources(Me.tabAccelDecel, "tabAccelDecel")
        Me.tabAccelDecel.BackgroundImage = Nothing
        Me.tabAccelDecel.Controls.Add(Me.tabPageAccelDecel)
        Me.tabAccelDecel.Font = Nothing
        Me.tabAccelDecel.Name = "tabAccelDecel"
        Me.tabAccelDecel.SelectedIndex = 0
        Me.tabAccelDecel.TabStop = False
        '
        'tabPageAccelDecel
        '
        Me.tabPageAccelDecel.AccessibleDescription = Nothing
        Me.tabPageAccelDecel.AccessibleName = Nothing
        resources.ApplyResources(Me.tabPageAccelDecel, "tabPageAccelDecel")
        Me.tabPageAccelDecel.BackColor = System.Drawing.Color.Transparent
        Me.tabPageAccelDecel.BackgroundImage = Nothing
        Me.tabPageAccelDecel.Controls.Add(Me.pnlViewAccelDecel)
        Me.tabPageAccelDecel.Controls.Add(Me.pnlEditAccelDecel)
        Me.tabPageAccelDecel.Font = Nothing
        Me.tabPageAccelDecel.Name = "tabPageAccelDecel"
        Me.tabPageAccelDecel.UseVisualStyleBackColor = True
        '
        'pnlViewAccelDecel
        '
        Me.pnlViewAccelDecel.AccessibleDescription = Nothing
        Me.pnlViewAccelDecel.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlViewAccelDecel, "pnlViewAccelDecel")
        Me.pnlViewAccelDecel.BackColor = System.Drawing.Color.White
        Me.pnlViewAccelDecel.BackgroundImage = Nothing
        Me.pnlViewAccelDecel.Controls.Add(Me.nigAccDecGraph)
        Me.pnlViewAccelDecel.Controls.Add(Me.lblAccdecViewDescription)
        Me.pnlViewAccelDecel.Controls.Add(Me.lblAccDecGraphXCaption)
        Me.pnlViewAccelDecel.Controls.Add(Me.lblAccDecGraphYCaption)
        Me.pnlViewAccelDecel.Font = Nothing
        Me.pnlViewAccelDecel.Name = "pnlViewAccelDecel"
        '
        'nigAccDecGraph
        '
        Me.nigAccDecGraph.AccessibleDescription = Nothing
        Me.nigAccDecGraph.AccessibleName = Nothing
        resources.ApplyResources(Me.nigAccDecGraph, "nigAccDecGraph")
        Me.nigAccDecGraph.BackgroundImage = Nothing
        Me.nigAccDecGraph.Font = Nothing
        Me.nigAccDecGraph.InteractionMode = CType(0, NationalInstruments.UI.ComplexGraphInteractionModes)
        Me.nigAccDecGraph.Name = "nigAccDecGraph"
        Me.nigAccDecGraph.Plots.AddRange(New NationalInstruments.UI.ComplexPlot() {Me.nigAccDecPlot})
        Me.nigAccDecGraph.TabStop = False
        Me.nigAccDecGraph.XAxes.AddRange(New NationalInstruments.UI.ComplexXAxis() {Me.nigAccDecXAxis})
        Me.nigAccDecGraph.YAxes.AddRange(New NationalInstruments.UI.ComplexYAxis() {Me.nigAccDecYAxis})
        Me.nigAccDecGraph.ZoomAnimation = False
        '
        'nigAccDecPlot
        '
        Me.nigAccDecPlot.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.nigAccDecPlot.LineWidth = 2.0!
        Me.nigAccDecPlot.XAxis = Me.nigAccDecXAxis
        Me.nigAccDecPlot.YAxis = Me.nigAccDecYAxis
        '
        'nigAccDecXAxis
        '
        Me.nigAccDecXAxis.AutoSpacing = False
        Me.nigAccDecXAxis.CaptionVisible = False
        Me.nigAccDecXAxis.MajorDivisions.GridColor = System.Drawing.Color.DodgerBlue
        Me.nigAccDecXAxis.MajorDivisions.GridLineStyle = NationalInstruments.UI.LineStyle.Dot
        Me.nigAccDecXAxis.MajorDivisions.GridVisible = True
        Me.nigAccDecXAxis.MajorDivisions.LineWidth = 1.5!
        Me.nigAccDecXAxis.MajorDivisions.TickLength = 4.0!
        Me.nigAccDecXAxis.Mode = CType(0, NationalInstruments.UI.AxisMode)
        Me.nigAccDecXAxis.OriginLineColor = System.Drawing.Color.DodgerBlue
        Me.nigAccDecXAxis.OriginLineVisible = False
        Me.nigAccDecXAxis.Range = New NationalInstruments.UI.Range(0, 35)
        '
        'nigAccDecYAxis
        '
        Me.nigAccDecYAxis.AutoSpacing = False
        Me.nigAccDecYAxis.CaptionFont = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte), True)
        Me.nigAccDecYAxis.CaptionVisible = False
        Me.nigAccDecYAxis.MajorDivisions.GridColor = System.Drawing.Color.DodgerBlue
        Me.nigAccDecYAxis.MajorDivisions.GridLineStyle = NationalInstruments.UI.LineStyle.Dot
        Me.nigAccDecYAxis.MajorDivisions.GridVisible = True
        Me.nigAccDecYAxis.MajorDivisions.Interval = 10
        Me.nigAccDecYAxis.MajorDivisions.TickLength = 4.0!
        Me.nigAccDecYAxis.Mode = CType(0, NationalInstruments.UI.AxisMode)
        Me.nigAccDecYAxis.OriginLineColor = System.Drawing.Color.DodgerBlue
        Me.nigAccDecYAxis.OriginLineVisible = False
        Me.nigAccDecYAxis.Range = New NationalInstruments.UI.Range(0, 50)
        '
        'lblAccdecViewDescription
        '
        Me.lblAccdecViewDescription.AccessibleDescription = Nothing
        Me.lblAccdecViewDescription.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAccdecViewDescription, "lblAccdecViewDescription")
        Me.lblAccdecViewDescription.AutoEllipsis = True
        Me.lblAccdecViewDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAccdecViewDescription.Font = Nothing
        Me.lblAccdecViewDescription.Name = "lblAccdecViewDescription"
        '
        'lblAccDecGraphXCaption
        '
        Me.lblAccDecGraphXCaption.AccessibleDescription = Nothing
        Me.lblAccDecGraphXCaption.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAccDecGraphXCaption, "lblAccDecGraphXCaption")
        Me.lblAccDecGraphXCaption.AutoEllipsis = True
        Me.lblAccDecGraphXCaption.Font = Nothing
        Me.lblAccDecGraphXCaption.Name = "lblAccDecGraphXCaption"
        '
        'lblAccDecGraphYCaption
        '
        Me.lblAccDecGraphYCaption.AccessibleDescription = Nothing
        Me.lblAccDecGraphYCaption.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAccDecGraphYCaption, "lblAccDecGraphYCaption")
        Me.lblAccDecGraphYCaption.BackgroundImage = Nothing
        Me.lblAccDecGraphYCaption.Font = Nothing
        Me.lblAccDecGraphYCaption.Name = "lblAccDecGraphYCaption"
        Me.lblAccDecGraphYCaption.TabStop = False
        Me.lblAccDecGraphYCaption.TextAngle = 270.0!
        '
        'pnlEditAccelDecel
        '
        Me.pnlEditAccelDecel.AccessibleDescription = Nothing
        Me.pnlEditAccelDecel.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEditAccelDecel, "pnlEditAccelDecel")
        Me.pnlEditAccelDecel.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEditAccelDecel.BackgroundImage = Nothing
        Me.pnlEditAccelDecel.Controls.Add(Me.tlpAccDec)
        Me.pnlEditAccelDecel.Controls.Add(Me.lblAccdecText)
        Me.pnlEditAccelDecel.Controls.Add(Me.pcmdAccdecA094)
        Me.pnlEditAccelDecel.Controls.Add(Me.lblAccdecA094Name)
        Me.pnlEditAccelDecel.Controls.Add(Me.lblAccdecSubText)
        Me.pnlEditAccelDecel.Font = Nothing
        Me.pnlEditAccelDecel.Name = "pnlEditAccelDecel"
        '
        'tlpAccDec
        '
        Me.tlpAccDec.AccessibleDescription = Nothing
        Me.tlpAccDec.AccessibleName = Nothing
        resources.ApplyResources(Me.tlpAccDec, "tlpAccDec")
        Me.tlpAccDec.BackgroundImage = Nothing
        Me.tlpAccDec.Controls.Add(Me.pnlAccdecDec3, 3, 2)
        Me.tlpAccDec.Controls.Add(Me.pnlAccdecAcc2, 2, 1)
        Me.tlpAccDec.Controls.Add(Me.pnlAccdecDec2, 2, 2)
        Me.tlpAccDec.Controls.Add(Me.lblAccdecFixCol3, 3, 0)
        Me.tlpAccDec.Controls.Add(Me.pnlAccdecDec1, 1, 2)
        Me.tlpAccDec.Controls.Add(Me.lblAccdecFixRow2, 0, 2)
        Me.tlpAccDec.Controls.Add(Me.lblAccdecFixCol2, 2, 0)
        Me.tlpAccDec.Controls.Add(Me.lblAccdecFixRow1, 0, 1)
        Me.tlpAccDec.Controls.Add(Me.lblAccdecFixCol1, 1, 0)
        Me.tlpAccDec.Controls.Add(Me.pnlAccdecAcc1, 1, 1)
        Me.tlpAccDec.Controls.Add(Me.pnlAccdecAcc3, 3, 1)
        Me.tlpAccDec.Font = Nothing
        Me.tlpAccDec.Name = "tlpAccDec"
        '
        'pnlAccdecDec3
        '
        Me.pnlAccdecDec3.AccessibleDescription = Nothing
        Me.pnlAccdecDec3.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlAccdecDec3, "pnlAccdecDec3")
        Me.pnlAccdecDec3.BackgroundImage = Nothing
        Me.pnlAccdecDec3.Controls.Add(Me.nudAccdecA096)
        Me.pnlAccdecDec3.Controls.Add(Me.lblAccdecA096Name)
        Me.pnlAccdecDec3.Font = Nothing
        Me.pnlAccdecDec3.Name = "pnlAccdecDec3"
        '
        'nudAccdecA096
        '
        Me.nudAccdecA096.AccessibleDescription = Nothing
        Me.nudAccdecA096.AccessibleName = Nothing
        resources.ApplyResources(Me.nudAccdecA096, "nudAccdecA096")
        Me.nudAccdecA096.DecimalPlaces = 1
        Me.nudAccdecA096.ErrorColor = System.Drawing.Color.Empty
        Me.nudAccdecA096.Font = Nothing
        Me.nudAccdecA096.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudAccdecA096.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudAccdecA096.Name = "nudAccdecA096"
        Me.nudAccdecA096.PermissionValues = Nothing
        Me.nudAccdecA096.ValueText = "0.0"
        '
        'lblAccdecA096Name
        '
        Me.lblAccdecA096Name.AccessibleDescription = Nothing
        Me.lblAccdecA096Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAccdecA096Name, "lblAccdecA096Name")
        Me.lblAccdecA096Name.Font = Nothing
        Me.lblAccdecA096Name.Name = "lblAccdecA096Name"
        '
        'pnlAccdecAcc2
        '
        Me.pnlAccdecAcc2.AccessibleDescription = Nothing
        Me.pnlAccdecAcc2.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlAccdecAcc2, "pnlAccdecAcc2")
        Me.pnlAccdecAcc2.BackgroundImage = Nothing
        Me.pnlAccdecAcc2.Controls.Add(Me.nudAccdecA092)
        Me.pnlAccdecAcc2.Controls.Add(Me.lblAccdecA092Name)
        Me.pnlAccdecAcc2.Font = Nothing
        Me.pnlAccdecAcc2.Name = "pnlAccdecAcc2"
        '
        'nudAccdecA092
        '
        Me.nudAccdecA092.AccessibleDescription = Nothing
        Me.nudAccdecA092.AccessibleName = Nothing
        resources.ApplyResources(Me.nudAccdecA092, "nudAccdecA092")
        Me.nudAccdecA092.DecimalPlaces = 1
        Me.nudAccdecA092.ErrorColor = System.Drawing.Color.Empty
        Me.nudAccdecA092.Font = Nothing
        Me.nudAccdecA092.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudAccdecA092.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudAccdecA092.Name = "nudAccdecA092"
        Me.nudAccdecA092.PermissionValues = Nothing
        Me.nudAccdecA092.ValueText = "0.0"
        '
        'lblAccdecA092Name
        '
        Me.lblAccdecA092Name.AccessibleDescription = Nothing
        Me.lblAccdecA092Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAccdecA092Name, "lblAccdecA092Name")
        Me.lblAccdecA092Name.Font = Nothing
        Me.lblAccdecA092Name.Name = "lblAccdecA092Name"
        '
        'pnlAccdecDec2
        '
        Me.pnlAccdecDec2.AccessibleDescription = Nothing
        Me.pnlAccdecDec2.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlAccdecDec2, "pnlAccdecDec2")
        Me.pnlAccdecDec2.BackgroundImage = Nothing
        Me.pnlAccdecDec2.Controls.Add(Me.nudAccdecA093)
        Me.pnlAccdecDec2.Controls.Add(Me.lblAccdecA093Name)
        Me.pnlAccdecDec2.Font = Nothing
        Me.pnlAccdecDec2.Name = "pnlAccdecDec2"
        '
        'nudAccdecA093
        '
        Me.nudAccdecA093.AccessibleDescription = Nothing
        Me.nudAccdecA093.AccessibleName = Nothing
        resources.ApplyResources(Me.nudAccdecA093, "nudAccdecA093")
        Me.nudAccdecA093.DecimalPlaces = 1
        Me.nudAccdecA093.ErrorColor = System.Drawing.Color.Empty
        Me.nudAccdecA093.Font = Nothing
        Me.nudAccdecA093.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudAccdecA093.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudAccdecA093.Name = "nudAccdecA093"
        Me.nudAccdecA093.PermissionValues = Nothing
        Me.nudAccdecA093.ValueText = "0.0"
        '
        'lblAccdecA093Name
        '
        Me.lblAccdecA093Name.AccessibleDescription = Nothing
        Me.lblAccdecA093Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAccdecA093Name, "lblAccdecA093Name")
        Me.lblAccdecA093Name.Font = Nothing
        Me.lblAccdecA093Name.Name = "lblAccdecA093Name"
        '
        'lblAccdecFixCol3
        '
        Me.lblAccdecFixCol3.AccessibleDescription = Nothing
        Me.lblAccdecFixCol3.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAccdecFixCol3, "lblAccdecFixCol3")
        Me.lblAccdecFixCol3.AutoEllipsis = True
        Me.lblAccdecFixCol3.Font = Nothing
        Me.lblAccdecFixCol3.Name = "lblAccdecFixCol3"
        '
        'pnlAccdecDec1
        '
        Me.pnlAccdecDec1.AccessibleDescription = Nothing
        Me.pnlAccdecDec1.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlAccdecDec1, "pnlAccdecDec1")
        Me.pnlAccdecDec1.BackgroundImage = Nothing
        Me.pnlAccdecDec1.Controls.Add(Me.nudAccdecF003)
        Me.pnlAccdecDec1.Controls.Add(Me.lblAccdecF003Name)
        Me.pnlAccdecDec1.Font = Nothing
        Me.pnlAccdecDec1.Name = "pnlAccdecDec1"
        '
        'nudAccdecF003
        '
        Me.nudAccdecF003.AccessibleDescription = Nothing
        Me.nudAccdecF003.AccessibleName = Nothing
        resources.ApplyResources(Me.nudAccdecF003, "nudAccdecF003")
        Me.nudAccdecF003.DecimalPlaces = 1
        Me.nudAccdecF003.ErrorColor = System.Drawing.Color.Empty
        Me.nudAccdecF003.Font = Nothing
        Me.nudAccdecF003.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudAccdecF003.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudAccdecF003.Name = "nudAccdecF003"
        Me.nudAccdecF003.PermissionValues = Nothing
        Me.nudAccdecF003.ValueText = "0.0"
        '
        'lblAccdecF003Name
        '
        Me.lblAccdecF003Name.AccessibleDescription = Nothing
        Me.lblAccdecF003Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAccdecF003Name, "lblAccdecF003Name")
        Me.lblAccdecF003Name.Font = Nothing
        Me.lblAccdecF003Name.Name = "lblAccdecF003Name"
        '
        'lblAccdecFixRow2
        '
        Me.lblAccdecFixRow2.AccessibleDescription = Nothing
        Me.lblAccdecFixRow2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAccdecFixRow2, "lblAccdecFixRow2")
        Me.lblAccdecFixRow2.AutoEllipsis = True
        Me.lblAccdecFixRow2.Font = Nothing
        Me.lblAccdecFixRow2.Name = "lblAccdecFixRow2"
        '
        'lblAccdecFixCol2
        '
        Me.lblAccdecFixCol2.AccessibleDescription = Nothing
        Me.lblAccdecFixCol2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAccdecFixCol2, "lblAccdecFixCol2")
        Me.lblAccdecFixCol2.AutoEllipsis = True
        Me.lblAccdecFixCol2.Font = Nothing
        Me.lblAccdecFixCol2.Name = "lblAccdecFixCol2"
        '
        'lblAccdecFixRow1
        '
        Me.lblAccdecFixRow1.AccessibleDescription = Nothing
        Me.lblAccdecFixRow1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAccdecFixRow1, "lblAccdecFixRow1")
        Me.lblAccdecFixRow1.AutoEllipsis = True
        Me.lblAccdecFixRow1.Font = Nothing
        Me.lblAccdecFixRow1.Name = "lblAccdecFixRow1"
        '
        'lblAccdecFixCol1
        '
        Me.lblAccdecFixCol1.AccessibleDescription = Nothing
        Me.lblAccdecFixCol1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAccdecFixCol1, "lblAccdecFixCol1")
        Me.lblAccdecFixCol1.AutoEllipsis = True
        Me.lblAccdecFixCol1.Font = Nothing
        Me.lblAccdecFixCol1.Name = "lblAccdecFixCol1"
        '
        'pnlAccdecAcc1
        '
        Me.pnlAccdecAcc1.AccessibleDescription = Nothing
        Me.pnlAccdecAcc1.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlAccdecAcc1, "pnlAccdecAcc1")
        Me.pnlAccdecAcc1.BackgroundImage = Nothing
        Me.pnlAccdecAcc1.Controls.Add(Me.nudAccdecF002)
        Me.pnlAccdecAcc1.Controls.Add(Me.lblAccdecF002Name)
        Me.pnlAccdecAcc1.Font = Nothing
        Me.pnlAccdecAcc1.Name = "pnlAccdecAcc1"
        '
        'nudAccdecF002
        '
        Me.nudAccdecF002.AccessibleDescription = Nothing
        Me.nudAccdecF002.AccessibleName = Nothing
        resources.ApplyResources(Me.nudAccdecF002, "nudAccdecF002")
        Me.nudAccdecF002.DecimalPlaces = 1
        Me.nudAccdecF002.ErrorColor = System.Drawing.Color.Empty
        Me.nudAccdecF002.Font = Nothing
        Me.nudAccdecF002.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudAccdecF002.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudAccdecF002.Name = "nudAccdecF002"
        Me.nudAccdecF002.PermissionValues = Nothing
        Me.nudAccdecF002.ValueText = "0.0"
        '
        'lblAccdecF002Name
        '
        Me.lblAccdecF002Name.AccessibleDescription = Nothing
        Me.lblAccdecF002Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAccdecF002Name, "lblAccdecF002Name")
        Me.lblAccdecF002Name.Font = Nothing
        Me.lblAccdecF002Name.Name = "lblAccdecF002Name"
        '
        'pnlAccdecAcc3
        '
        Me.pnlAccdecAcc3.AccessibleDescription = Nothing
        Me.pnlAccdecAcc3.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlAccdecAcc3, "pnlAccdecAcc3")
        Me.pnlAccdecAcc3.BackgroundImage = Nothing
        Me.pnlAccdecAcc3.Controls.Add(Me.nudAccdecA095)
        Me.pnlAccdecAcc3.Controls.Add(Me.lblAccdecA095Name)
        Me.pnlAccdecAcc3.Font = Nothing
        Me.pnlAccdecAcc3.Name = "pnlAccdecAcc3"
        '
        'nudAccdecA095
        '
        Me.nudAccdecA095.AccessibleDescription = Nothing
        Me.nudAccdecA095.AccessibleName = Nothing
        resources.ApplyResources(Me.nudAccdecA095, "nudAccdecA095")
        Me.nudAccdecA095.DecimalPlaces = 1
        Me.nudAccdecA095.ErrorColor = System.Drawing.Color.Empty
        Me.nudAccdecA095.Font = Nothing
        Me.nudAccdecA095.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudAccdecA095.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudAccdecA095.Name = "nudAccdecA095"
        Me.nudAccdecA095.PermissionValues = Nothing
        Me.nudAccdecA095.ValueText = "0.0"
        '
        'lblAccdecA095Name
        '
        Me.lblAccdecA095Name.AccessibleDescription = Nothing
        Me.lblAccdecA095Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAccdecA095Name, "lblAccdecA095Name")
        Me.lblAccdecA095Name.Font = Nothing
        Me.lblAccdecA095Name.Name = "lblAccdecA095Name"
        '
        'lblAccdecText
        '
        Me.lblAccdecText.AccessibleDescription = Nothing
        Me.lblAccdecText.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAccdecText, "lblAccdecText")
        Me.lblAccdecText.AutoEllipsis = True
        Me.lblAccdecText.Font = Nothing
        Me.lblAccdecText.Name = "lblAccdecText"
        '
        'pcmdAccdecA094
        '
        Me.pcmdAccdecA094.AccessibleDescription = Nothing
        Me.pcmdAccdecA094.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmdAccdecA094, "pcmdAccdecA094")
        Me.pcmdAccdecA094.BackColor = System.Drawing.Color.Gold
        Me.pcmdAccdecA094.BackgroundImage = Nothing
        Me.pcmdAccdecA094.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmdAccdecA094.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmdAccdecA094.ErrorColor = System.Drawing.Color.Gold
        Me.pcmdAccdecA094.Font = Nothing
        Me.pcmdAccdecA094.FormattingEnabled = True
        Me.pcmdAccdecA094.Name = "pcmdAccdecA094"
        Me.pcmdAccdecA094.SelectedValue = -1
        '
        'lblAccdecA094Name
        '
        Me.lblAccdecA094Name.AccessibleDescription = Nothing
        Me.lblAccdecA094Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAccdecA094Name, "lblAccdecA094Name")
        Me.lblAccdecA094Name.AutoEllipsis = True
        Me.lblAccdecA094Name.Font = Nothing
        Me.lblAccdecA094Name.Name = "lblAccdecA094Name"
        '
        'lblAccdecSubText
        '
        Me.lblAccdecSubText.AccessibleDescription = Nothing
        Me.lblAccdecSubText.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAccdecSubText, "lblAccdecSubText")
        Me.lblAccdecSubText.AutoEllipsis = True
        Me.lblAccdecSubText.Font = Nothing
        Me.lblAccdecSubText.Name = "lblAccdecSubText"
        '
        'AccelDecelTime
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.tabAccelDecel)
        Me.Font = Nothing
        Me.Name = "AccelDecelTime"
        Me.tabAccelDecel.ResumeLayout(False)
        Me.tabPageAccelDecel.ResumeLayout(False)
        Me.pnlViewAccelDecel.ResumeLayout(False)
        Me.pnlViewAccelDecel.PerformLayout()
        CType(Me.nigAccDecGraph, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEditAccelDecel.ResumeLayout(False)
        Me.pnlEditAccelDecel.PerformLayout()
        Me.tlpAccDec.ResumeLayout(False)
        Me.tlpAccDec.PerformLayout()
        Me.pnlAccdecDec3.ResumeLayout(False)
        Me.pnlAccdecDec3.PerformLayout()
        CType(Me.nudAccdecA096, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAccdecAcc2.ResumeLayout(False)
        Me.pnlAccdecAcc2.PerformLayout()
        CType(Me.nudAccdecA092, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAccdecDec2.ResumeLayout(False)
        Me.pnlAccdecDec2.PerformLayout()
        CType(Me.nudAccdecA093, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAccdecDec1.ResumeLayout(False)
        Me.pnlAccdecDec1.PerformLayout()
        CType(Me.nudAccdecF003, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAccdecAcc1.ResumeLayout(False)
        Me.pnlAccdecAcc1.PerformLayout()
        CType(Me.nudAccdecF002, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAccdecAcc3.ResumeLayout(False)
        Me.pnlAccdecAcc3.PerformLayout()
        CType(Me.nudAccdecA095, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabAccelDecel As System.Windows.Forms.TabControl
    Friend WithEvents tabPageAccelDecel As System.Windows.Forms.TabPage
    Friend WithEvents pnlViewAccelDecel As System.Windows.Forms.Panel
    Friend WithEvents pnlEditAccelDecel As System.Windows.Forms.Panel
    Friend WithEvents tlpAccDec As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblAccdecSubText As System.Windows.Forms.Label
    Friend WithEvents lblAccdecText As System.Windows.Forms.Label
    Friend WithEvents lblAccdecA094Name As System.Windows.Forms.Label
    Friend WithEvents pcmdAccdecA094 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents lblAccdecFixRow1 As System.Windows.Forms.Label
    Friend WithEvents lblAccdecFixRow2 As System.Windows.Forms.Label
    Friend WithEvents lblAccdecFixCol1 As System.Windows.Forms.Label
    Friend WithEvents lblAccdecFixCol2 As System.Windows.Forms.Label
    Friend WithEvents lblAccdecFixCol3 As System.Windows.Forms.Label
    Friend WithEvents pnlAccdecAcc1 As System.Windows.Forms.Panel
    Friend WithEvents pnlAccdecAcc2 As System.Windows.Forms.Panel
    Friend WithEvents pnlAccdecAcc3 As System.Windows.Forms.Panel
    Friend WithEvents pnlAccdecDec1 As System.Windows.Forms.Panel
    Friend WithEvents pnlAccdecDec2 As System.Windows.Forms.Panel
    Friend WithEvents pnlAccdecDec3 As System.Windows.Forms.Panel
    Friend WithEvents lblAccdecF002Name As System.Windows.Forms.Label
    Friend WithEvents lblAccdecA092Name As System.Windows.Forms.Label
    Friend WithEvents lblAccdecA095Name As System.Windows.Forms.Label
    Friend WithEvents nudAccdecF002 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents nudAccdecA092 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents nudAccdecA096 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents lblAccdecF003Name As System.Windows.Forms.Label
    Friend WithEvents lblAccdecA093Name As System.Windows.Forms.Label
    Friend WithEvents lblAccdecA096Name As System.Windows.Forms.Label
    Friend WithEvents nudAccdecF003 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents nudAccdecA093 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents nudAccdecA095 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents lblAccdecViewDescription As System.Windows.Forms.Label
    Friend WithEvents nigAccDecGraph As NationalInstruments.UI.WindowsForms.ComplexGraph
    Friend WithEvents nigAccDecPlot As NationalInstruments.UI.ComplexPlot
    Friend WithEvents nigAccDecXAxis As NationalInstruments.UI.ComplexXAxis
    Friend WithEvents nigAccDecYAxis As NationalInstruments.UI.ComplexYAxis
    Friend WithEvents lblAccDecGraphXCaption As System.Windows.Forms.Label
    Friend WithEvents lblAccDecGraphYCaption As Draviria.Inverter.Wizard.Controls.RotateLabel
End Class
End Namespace
