Namespace Wizard.Forms
Partial Class LimitFrequency
    Inherits BaseEditControl

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer = Nothing

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LimitFrequency))
        Me.tabLimitFrequency = New System.Windows.Forms.TabControl
        Me.tabPageMotor = New System.Windows.Forms.TabPage
        Me.pnlViewMotor = New System.Windows.Forms.Panel
        Me.nigMotorGraph = New NationalInstruments.UI.WindowsForms.ComplexGraph
        Me.nigMotorPlot = New NationalInstruments.UI.ComplexPlot
        Me.nigMotorXAxis = New NationalInstruments.UI.ComplexXAxis
        Me.nigMotorYAxis = New NationalInstruments.UI.ComplexYAxis
        Me.lblMotorGraphXCaption = New System.Windows.Forms.Label
        Me.lblAccDccGraphYCaption = New Draviria.Inverter.Wizard.Controls.RotateLabel
        Me.lblMotorViewDescription = New System.Windows.Forms.Label
        Me.pnlEditMotor = New System.Windows.Forms.Panel
        Me.nudMotorA004 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.nudMotorA003 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblMotorTitle1 = New System.Windows.Forms.Label
        Me.lblMotorText2 = New System.Windows.Forms.Label
        Me.lblMotorTitle2 = New System.Windows.Forms.Label
        Me.lblMotorText1 = New System.Windows.Forms.Label
        Me.lblMotorA003Name = New System.Windows.Forms.Label
        Me.lblMotorA004Name = New System.Windows.Forms.Label
        Me.lblMotorA003Unit = New System.Windows.Forms.Label
        Me.lblMotorA004Unit = New System.Windows.Forms.Label
        Me.tabPageDrive = New System.Windows.Forms.TabPage
        Me.pnlViewDrive = New System.Windows.Forms.Panel
        Me.nigDriveGraph = New NationalInstruments.UI.WindowsForms.ComplexGraph
        Me.nigDrivePlot = New NationalInstruments.UI.ComplexPlot
        Me.nigDriveXAxis = New NationalInstruments.UI.ComplexXAxis
        Me.nigDriveYAxis = New NationalInstruments.UI.ComplexYAxis
        Me.nigDrivePlotA020 = New NationalInstruments.UI.ComplexPlot
        Me.lblDriveGraphXCaption = New System.Windows.Forms.Label
        Me.lblDriveGraphYCaption = New Draviria.Inverter.Wizard.Controls.RotateLabel
        Me.lblDriveViewDescription = New System.Windows.Forms.Label
        Me.pnlEditDrive = New System.Windows.Forms.Panel
        Me.nudDriveA062 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.nudDriveA061 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.nudDriveA020 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblDriveTitle1 = New System.Windows.Forms.Label
        Me.lblDriveTitle2 = New System.Windows.Forms.Label
        Me.lblDriveText1 = New System.Windows.Forms.Label
        Me.lblDriveA062Name = New System.Windows.Forms.Label
        Me.lblDriveA020Unit = New System.Windows.Forms.Label
        Me.lblDriveA061Name = New System.Windows.Forms.Label
        Me.lblDriveA061Unit = New System.Windows.Forms.Label
        Me.lblDriveA020Name = New System.Windows.Forms.Label
        Me.lblDriveA062Unit = New System.Windows.Forms.Label
        Me.tabLimitFrequency.SuspendLayout()
        Me.tabPageMotor.SuspendLayout()
        Me.pnlViewMotor.SuspendLayout()
        CType(Me.nigMotorGraph, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlEditMotor.SuspendLayout()
        CType(Me.nudMotorA004, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMotorA003, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPageDrive.SuspendLayout()
        Me.pnlViewDrive.SuspendLayout()
        CType(Me.nigDriveGraph, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlEditDrive.SuspendLayout()
        CType(Me.nudDriveA062, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDriveA061, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDriveA020, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabLimitFrequency
        '
        Me.tabLimitFrequency.AccessibleDescription = Nothing
        Me.tabLimitFrequency.AccessibleName = Nothing
        resources.ApplyResources(Me.tabLimitFrequency, "tabLimitFrequency")
        Me.tabLimitFrequency.BackgroundImage = Nothing
        Me.tabLimitFrequency.Controls.Add(Me.tabPageMotor)
        Me.tabLimitFrequency.Controls.Add(Me.tabPageDrive)
        Me.tabLimitFrequency.Font = Nothing
        Me.tabLimitFrequency.Name = "tabLimitFrequency"
        Me.tabLimitFrequency.SelectedIndex = 0
        Me.tabLimitFrequency.TabStop = False
        '
        'tabPageMotor
        '
        Me.tabPageMotor.AccessibleDescription = Nothing
        Me.tabPageMotor.AccessibleName = Nothing
        resources.ApplyResources(Me.tabPageMotor, "tabPageMotor")
        Me.tabPageMotor.BackColor = System.Drawing.Color.Transparent
        Me.tabPageMotor.BackgroundImage = Nothing
        Me.tabPageMotor.Controls.Add(Me.pnlViewMotor)
        Me.tabPageMotor.Controls.Add(Me.pnlEditMotor)
        Me.tabPageMotor.Font = Nothing
        Me.tabPageMotor.Name = "tabPageMotor"
        Me.tabPageMotor.UseVisualStyleBackColor = True
        '
        'pnlViewMotor
        '
        Me.pnlViewMotor.AccessibleDescription = Nothing
        Me.pnlViewMotor.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlViewMotor, "pnlViewMotor")
        Me.pnlViewMotor.BackColor = System.Drawing.Color.White
        Me.pnlViewMotor.BackgroundImage = Nothing
        Me.pnlViewMotor.Controls.Add(Me.nigMotorGraph)
        Me.pnlViewMotor.Controls.Add(Me.lblMotorGraphXCaption)
        Me.pnlViewMotor.Controls.Add(Me.lblAccDccGraphYCaption)
        Me.pnlViewMotor.Controls.Add(Me.lblMotorViewDescription)
        Me.pnlViewMotor.Font = Nothing
        Me.pnlViewMotor.Name = "pnlViewMotor"
        '
        'nigMotorGraph
        '
        Me.nigMotorGraph.AccessibleDescription = Nothing
        Me.nigMotorGraph.AccessibleName = Nothing
        resources.ApplyResources(Me.nigMotorGraph, "nigMotorGraph")
        Me.nigMotorGraph.BackgroundImage = Nothing
        Me.nigMotorGraph.Font = Nothing
        Me.nigMotorGraph.InteractionMode = NationalInstruments.UI.ComplexGraphInteractionModes.None
        Me.nigMotorGraph.Name = "nigMotorGraph"
        Me.nigMotorGraph.Plots.AddRange(New NationalInstruments.UI.ComplexPlot() {Me.nigMotorPlot})
        Me.nigMotorGraph.TabStop = False
        Me.nigMotorGraph.XAxes.AddRange(New NationalInstruments.UI.ComplexXAxis() {Me.nigMotorXAxis})
        Me.nigMotorGraph.YAxes.AddRange(New NationalInstruments.UI.ComplexYAxis() {Me.nigMotorYAxis})
        Me.nigMotorGraph.ZoomAnimation = False
        '
        'nigMotorPlot
        '
        Me.nigMotorPlot.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.nigMotorPlot.LineWidth = 2.0!
        Me.nigMotorPlot.XAxis = Me.nigMotorXAxis
        Me.nigMotorPlot.YAxis = Me.nigMotorYAxis
        '
        'nigMotorXAxis
        '
        Me.nigMotorXAxis.AutoSpacing = False
        Me.nigMotorXAxis.CaptionVisible = False
        Me.nigMotorXAxis.MajorDivisions.GridColor = System.Drawing.Color.DodgerBlue
        Me.nigMotorXAxis.MajorDivisions.GridLineStyle = NationalInstruments.UI.LineStyle.Dot
        Me.nigMotorXAxis.MajorDivisions.GridVisible = True
        Me.nigMotorXAxis.MajorDivisions.Interval = 20
        Me.nigMotorXAxis.MajorDivisions.LineWidth = 1.5!
        Me.nigMotorXAxis.MajorDivisions.TickLength = 4.0!
        Me.nigMotorXAxis.Mode = NationalInstruments.UI.AxisMode.Fixed
        Me.nigMotorXAxis.OriginLineColor = System.Drawing.Color.DodgerBlue
        Me.nigMotorXAxis.OriginLineVisible = False
        Me.nigMotorXAxis.Range = New NationalInstruments.UI.Range(0, 100)
        '
        'nigMotorYAxis
        '
        Me.nigMotorYAxis.AutoSpacing = False
        Me.nigMotorYAxis.CaptionFont = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte), True)
        Me.nigMotorYAxis.CaptionVisible = False
        Me.nigMotorYAxis.MajorDivisions.GridColor = System.Drawing.Color.DodgerBlue
        Me.nigMotorYAxis.MajorDivisions.GridLineStyle = NationalInstruments.UI.LineStyle.Dot
        Me.nigMotorYAxis.MajorDivisions.GridVisible = True
        Me.nigMotorYAxis.MajorDivisions.Interval = 100
        Me.nigMotorYAxis.MajorDivisions.TickLength = 4.0!
        Me.nigMotorYAxis.Mode = NationalInstruments.UI.AxisMode.Fixed
        Me.nigMotorYAxis.OriginLineColor = System.Drawing.Color.DodgerBlue
        Me.nigMotorYAxis.OriginLineVisible = False
        Me.nigMotorYAxis.Range = New NationalInstruments.UI.Range(0, 480)
        '
        'lblMotorGraphXCaption
        '
        Me.lblMotorGraphXCaption.AccessibleDescription = Nothing
        Me.lblMotorGraphXCaption.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMotorGraphXCaption, "lblMotorGraphXCaption")
        Me.lblMotorGraphXCaption.AutoEllipsis = True
        Me.lblMotorGraphXCaption.Font = Nothing
        Me.lblMotorGraphXCaption.Name = "lblMotorGraphXCaption"
        '
        'lblAccDccGraphYCaption
        '
        Me.lblAccDccGraphYCaption.AccessibleDescription = Nothing
        Me.lblAccDccGraphYCaption.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAccDccGraphYCaption, "lblAccDccGraphYCaption")
        Me.lblAccDccGraphYCaption.BackgroundImage = Nothing
        Me.lblAccDccGraphYCaption.Font = Nothing
        Me.lblAccDccGraphYCaption.Name = "lblAccDccGraphYCaption"
        Me.lblAccDccGraphYCaption.TabStop = False
        Me.lblAccDccGraphYCaption.TextAngle = 270.0!
        '
        'lblMotorViewDescription
        '
        Me.lblMotorViewDescription.AccessibleDescription = Nothing
        Me.lblMotorViewDescription.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMotorViewDescription, "lblMotorViewDescription")
        Me.lblMotorViewDescription.AutoEllipsis = True
        Me.lblMotorViewDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMotorViewDescription.Font = Nothing
        Me.lblMotorViewDescription.Name = "lblMotorViewDescription"
        '
        'pnlEditMotor
        '
        Me.pnlEditMotor.AccessibleDescription = Nothing
        Me.pnlEditMotor.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEditMotor, "pnlEditMotor")
        Me.pnlEditMotor.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEditMotor.BackgroundImage = Nothing
        Me.pnlEditMotor.Controls.Add(Me.nudMotorA004)
        Me.pnlEditMotor.Controls.Add(Me.nudMotorA003)
        Me.pnlEditMotor.Controls.Add(Me.lblMotorTitle1)
        Me.pnlEditMotor.Controls.Add(Me.lblMotorText2)
        Me.pnlEditMotor.Controls.Add(Me.lblMotorTitle2)
        Me.pnlEditMotor.Controls.Add(Me.lblMotorText1)
        Me.pnlEditMotor.Controls.Add(Me.lblMotorA003Name)
        Me.pnlEditMotor.Controls.Add(Me.lblMotorA004Name)
        Me.pnlEditMotor.Controls.Add(Me.lblMotorA003Unit)
        Me.pnlEditMotor.Controls.Add(Me.lblMotorA004Unit)
        Me.pnlEditMotor.Font = Nothing
        Me.pnlEditMotor.Name = "pnlEditMotor"
        '
        'nudMotorA004
        '
        Me.nudMotorA004.AccessibleDescription = Nothing
        Me.nudMotorA004.AccessibleName = Nothing
        resources.ApplyResources(Me.nudMotorA004, "nudMotorA004")
        Me.nudMotorA004.DecimalPlaces = 1
        Me.nudMotorA004.ErrorColor = System.Drawing.Color.Gold
        Me.nudMotorA004.Font = Nothing
        Me.nudMotorA004.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudMotorA004.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudMotorA004.Name = "nudMotorA004"
        Me.nudMotorA004.PermissionValues = Nothing
        Me.nudMotorA004.ValueText = "0.0"
        '
        'nudMotorA003
        '
        Me.nudMotorA003.AccessibleDescription = Nothing
        Me.nudMotorA003.AccessibleName = Nothing
        resources.ApplyResources(Me.nudMotorA003, "nudMotorA003")
        Me.nudMotorA003.DecimalPlaces = 1
        Me.nudMotorA003.ErrorColor = System.Drawing.Color.Gold
        Me.nudMotorA003.Font = Nothing
        Me.nudMotorA003.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudMotorA003.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudMotorA003.Name = "nudMotorA003"
        Me.nudMotorA003.PermissionValues = Nothing
        Me.nudMotorA003.ValueText = "0.0"
        '
        'lblMotorTitle1
        '
        Me.lblMotorTitle1.AccessibleDescription = Nothing
        Me.lblMotorTitle1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMotorTitle1, "lblMotorTitle1")
        Me.lblMotorTitle1.AutoEllipsis = True
        Me.lblMotorTitle1.Font = Nothing
        Me.lblMotorTitle1.Name = "lblMotorTitle1"
        '
        'lblMotorText2
        '
        Me.lblMotorText2.AccessibleDescription = Nothing
        Me.lblMotorText2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMotorText2, "lblMotorText2")
        Me.lblMotorText2.AutoEllipsis = True
        Me.lblMotorText2.Font = Nothing
        Me.lblMotorText2.Name = "lblMotorText2"
        '
        'lblMotorTitle2
        '
        Me.lblMotorTitle2.AccessibleDescription = Nothing
        Me.lblMotorTitle2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMotorTitle2, "lblMotorTitle2")
        Me.lblMotorTitle2.AutoEllipsis = True
        Me.lblMotorTitle2.Font = Nothing
        Me.lblMotorTitle2.Name = "lblMotorTitle2"
        '
        'lblMotorText1
        '
        Me.lblMotorText1.AccessibleDescription = Nothing
        Me.lblMotorText1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMotorText1, "lblMotorText1")
        Me.lblMotorText1.AutoEllipsis = True
        Me.lblMotorText1.Font = Nothing
        Me.lblMotorText1.Name = "lblMotorText1"
        '
        'lblMotorA003Name
        '
        Me.lblMotorA003Name.AccessibleDescription = Nothing
        Me.lblMotorA003Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMotorA003Name, "lblMotorA003Name")
        Me.lblMotorA003Name.AutoEllipsis = True
        Me.lblMotorA003Name.Font = Nothing
        Me.lblMotorA003Name.Name = "lblMotorA003Name"
        '
        'lblMotorA004Name
        '
        Me.lblMotorA004Name.AccessibleDescription = Nothing
        Me.lblMotorA004Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMotorA004Name, "lblMotorA004Name")
        Me.lblMotorA004Name.AutoEllipsis = True
        Me.lblMotorA004Name.Font = Nothing
        Me.lblMotorA004Name.Name = "lblMotorA004Name"
        '
        'lblMotorA003Unit
        '
        Me.lblMotorA003Unit.AccessibleDescription = Nothing
        Me.lblMotorA003Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMotorA003Unit, "lblMotorA003Unit")
        Me.lblMotorA003Unit.AutoEllipsis = True
        Me.lblMotorA003Unit.Font = Nothing
        Me.lblMotorA003Unit.Name = "lblMotorA003Unit"
        '
        'lblMotorA004Unit
        '
        Me.lblMotorA004Unit.AccessibleDescription = Nothing
        Me.lblMotorA004Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMotorA004Unit, "lblMotorA004Unit")
        Me.lblMotorA004Unit.AutoEllipsis = True
        Me.lblMotorA004Unit.Font = Nothing
        Me.lblMotorA004Unit.Name = "lblMotorA004Unit"
        '
        'tabPageDrive
        '
        Me.tabPageDrive.AccessibleDescription = Nothing
        Me.tabPageDrive.AccessibleName = Nothing
        resources.ApplyResources(Me.tabPageDrive, "tabPageDrive")
        Me.tabPageDrive.BackColor = System.Drawing.Color.Transparent
        Me.tabPageDrive.BackgroundImage = Nothing
        Me.tabPageDrive.Controls.Add(Me.pnlViewDrive)
        Me.tabPageDrive.Controls.Add(Me.pnlEditDrive)
        Me.tabPageDrive.Font = Nothing
        Me.tabPageDrive.Name = "tabPageDrive"
        Me.tabPageDrive.UseVisualStyleBackColor = True
        '
        'pnlViewDrive
        '
        Me.pnlViewDrive.AccessibleDescription = Nothing
        Me.pnlViewDrive.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlViewDrive, "pnlViewDrive")
        Me.pnlViewDrive.BackColor = System.Drawing.Color.White
        Me.pnlViewDrive.BackgroundImage = Nothing
        Me.pnlViewDrive.Controls.Add(Me.nigDriveGraph)
        Me.pnlViewDrive.Controls.Add(Me.lblDriveGraphXCaption)
        Me.pnlViewDrive.Controls.Add(Me.lblDriveGraphYCaption)
        Me.pnlViewDrive.Controls.Add(Me.lblDriveViewDescription)
        Me.pnlViewDrive.Font = Nothing
        Me.pnlViewDrive.Name = "pnlViewDrive"
        '
        'nigDriveGraph
        '
        Me.nigDriveGraph.AccessibleDescription = Nothing
        Me.nigDriveGraph.AccessibleName = Nothing
        resources.ApplyResources(Me.nigDriveGraph, "nigDriveGraph")
        Me.nigDriveGraph.BackgroundImage = Nothing
        Me.nigDriveGraph.Font = Nothing
        Me.nigDriveGraph.InteractionMode = NationalInstruments.UI.ComplexGraphInteractionModes.None
        Me.nigDriveGraph.Name = "nigDriveGraph"
        Me.nigDriveGraph.Plots.AddRange(New NationalInstruments.UI.ComplexPlot() {Me.nigDrivePlot, Me.nigDrivePlotA020})
        Me.nigDriveGraph.TabStop = False
        Me.nigDriveGraph.XAxes.AddRange(New NationalInstruments.UI.ComplexXAxis() {Me.nigDriveXAxis})
        Me.nigDriveGraph.YAxes.AddRange(New NationalInstruments.UI.ComplexYAxis() {Me.nigDriveYAxis})
        Me.nigDriveGraph.ZoomAnimation = False
        '
        'nigDrivePlot
        '
        Me.nigDrivePlot.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.nigDrivePlot.LineWidth = 2.0!
        Me.nigDrivePlot.XAxis = Me.nigDriveXAxis
        Me.nigDrivePlot.YAxis = Me.nigDriveYAxis
        '
        'nigDriveXAxis
        '
        Me.nigDriveXAxis.AutoSpacing = False
        Me.nigDriveXAxis.CaptionVisible = False
        Me.nigDriveXAxis.MajorDivisions.GridColor = System.Drawing.Color.DodgerBlue
        Me.nigDriveXAxis.MajorDivisions.GridLineStyle = NationalInstruments.UI.LineStyle.Dot
        Me.nigDriveXAxis.MajorDivisions.GridVisible = True
        Me.nigDriveXAxis.MajorDivisions.Interval = 20
        Me.nigDriveXAxis.MajorDivisions.LineWidth = 1.5!
        Me.nigDriveXAxis.MajorDivisions.TickLength = 4.0!
        Me.nigDriveXAxis.Mode = NationalInstruments.UI.AxisMode.Fixed
        Me.nigDriveXAxis.OriginLineColor = System.Drawing.Color.DodgerBlue
        Me.nigDriveXAxis.OriginLineVisible = False
        Me.nigDriveXAxis.Range = New NationalInstruments.UI.Range(0, 100)
        '
        'nigDriveYAxis
        '
        Me.nigDriveYAxis.AutoSpacing = False
        Me.nigDriveYAxis.CaptionFont = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte), True)
        Me.nigDriveYAxis.CaptionVisible = False
        Me.nigDriveYAxis.MajorDivisions.GridColor = System.Drawing.Color.DodgerBlue
        Me.nigDriveYAxis.MajorDivisions.GridLineStyle = NationalInstruments.UI.LineStyle.Dot
        Me.nigDriveYAxis.MajorDivisions.GridVisible = True
        Me.nigDriveYAxis.MajorDivisions.Interval = 20
        Me.nigDriveYAxis.MajorDivisions.TickLength = 4.0!
        Me.nigDriveYAxis.Mode = NationalInstruments.UI.AxisMode.Fixed
        Me.nigDriveYAxis.OriginLineColor = System.Drawing.Color.DodgerBlue
        Me.nigDriveYAxis.OriginLineVisible = False
        Me.nigDriveYAxis.Range = New NationalInstruments.UI.Range(0, 100)
        '
        'nigDrivePlotA020
        '
        Me.nigDrivePlotA020.LineWidth = 2.0!
        Me.nigDrivePlotA020.XAxis = Me.nigDriveXAxis
        Me.nigDrivePlotA020.YAxis = Me.nigDriveYAxis
        '
        'lblDriveGraphXCaption
        '
        Me.lblDriveGraphXCaption.AccessibleDescription = Nothing
        Me.lblDriveGraphXCaption.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDriveGraphXCaption, "lblDriveGraphXCaption")
        Me.lblDriveGraphXCaption.AutoEllipsis = True
        Me.lblDriveGraphXCaption.Font = Nothing
        Me.lblDriveGraphXCaption.Name = "lblDriveGraphXCaption"
        '
        'lblDriveGraphYCaption
        '
        Me.lblDriveGraphYCaption.AccessibleDescription = Nothing
        Me.lblDriveGraphYCaption.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDriveGraphYCaption, "lblDriveGraphYCaption")
        Me.lblDriveGraphYCaption.BackgroundImage = Nothing
        Me.lblDriveGraphYCaption.Font = Nothing
        Me.lblDriveGraphYCaption.Name = "lblDriveGraphYCaption"
        Me.lblDriveGraphYCaption.TabStop = False
        Me.lblDriveGraphYCaption.TextAngle = 270.0!
        '
        'lblDriveViewDescription
        '
        Me.lblDriveViewDescription.AccessibleDescription = Nothing
        Me.lblDriveViewDescription.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDriveViewDescription, "lblDriveViewDescription")
        Me.lblDriveViewDescription.AutoEllipsis = True
        Me.lblDriveViewDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDriveViewDescription.Font = Nothing
        Me.lblDriveViewDescription.Name = "lblDriveViewDescription"
        '
        'pnlEditDrive
        '
        Me.pnlEditDrive.AccessibleDescription = Nothing
        Me.pnlEditDrive.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEditDrive, "pnlEditDrive")
        Me.pnlEditDrive.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEditDrive.BackgroundImage = Nothing
        Me.pnlEditDrive.Controls.Add(Me.nudDriveA062)
        Me.pnlEditDrive.Controls.Add(Me.nudDriveA061)
        Me.pnlEditDrive.Controls.Add(Me.nudDriveA020)
        Me.pnlEditDrive.Controls.Add(Me.lblDriveTitle1)
        Me.pnlEditDrive.Controls.Add(Me.lblDriveTitle2)
        Me.pnlEditDrive.Controls.Add(Me.lblDriveText1)
        Me.pnlEditDrive.Controls.Add(Me.lblDriveA062Name)
        Me.pnlEditDrive.Controls.Add(Me.lblDriveA020Unit)
        Me.pnlEditDrive.Controls.Add(Me.lblDriveA061Name)
        Me.pnlEditDrive.Controls.Add(Me.lblDriveA061Unit)
        Me.pnlEditDrive.Controls.Add(Me.lblDriveA020Name)
        Me.pnlEditDrive.Controls.Add(Me.lblDriveA062Unit)
        Me.pnlEditDrive.Font = Nothing
        Me.pnlEditDrive.Name = "pnlEditDrive"
        '
        'nudDriveA062
        '
        Me.nudDriveA062.AccessibleDescription = Nothing
        Me.nudDriveA062.AccessibleName = Nothing
        resources.ApplyResources(Me.nudDriveA062, "nudDriveA062")
        Me.nudDriveA062.DecimalPlaces = 1
        Me.nudDriveA062.ErrorColor = System.Drawing.Color.Empty
        Me.nudDriveA062.Font = Nothing
        Me.nudDriveA062.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudDriveA062.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudDriveA062.Name = "nudDriveA062"
        Me.nudDriveA062.PermissionValues = Nothing
        Me.nudDriveA062.ValueText = "0.0"
        '
        'nudDriveA061
        '
        Me.nudDriveA061.AccessibleDescription = Nothing
        Me.nudDriveA061.AccessibleName = Nothing
        resources.ApplyResources(Me.nudDriveA061, "nudDriveA061")
        Me.nudDriveA061.DecimalPlaces = 1
        Me.nudDriveA061.ErrorColor = System.Drawing.Color.Empty
        Me.nudDriveA061.Font = Nothing
        Me.nudDriveA061.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudDriveA061.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudDriveA061.Name = "nudDriveA061"
        Me.nudDriveA061.PermissionValues = Nothing
        Me.nudDriveA061.ValueText = "0.0"
        '
        'nudDriveA020
        '
        Me.nudDriveA020.AccessibleDescription = Nothing
        Me.nudDriveA020.AccessibleName = Nothing
        resources.ApplyResources(Me.nudDriveA020, "nudDriveA020")
        Me.nudDriveA020.DecimalPlaces = 1
        Me.nudDriveA020.ErrorColor = System.Drawing.Color.Empty
        Me.nudDriveA020.Font = Nothing
        Me.nudDriveA020.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudDriveA020.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudDriveA020.Name = "nudDriveA020"
        Me.nudDriveA020.PermissionValues = Nothing
        Me.nudDriveA020.ValueText = "0.0"
        '
        'lblDriveTitle1
        '
        Me.lblDriveTitle1.AccessibleDescription = Nothing
        Me.lblDriveTitle1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDriveTitle1, "lblDriveTitle1")
        Me.lblDriveTitle1.AutoEllipsis = True
        Me.lblDriveTitle1.Font = Nothing
        Me.lblDriveTitle1.Name = "lblDriveTitle1"
        '
        'lblDriveTitle2
        '
        Me.lblDriveTitle2.AccessibleDescription = Nothing
        Me.lblDriveTitle2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDriveTitle2, "lblDriveTitle2")
        Me.lblDriveTitle2.AutoEllipsis = True
        Me.lblDriveTitle2.Font = Nothing
        Me.lblDriveTitle2.Name = "lblDriveTitle2"
        '
        'lblDriveText1
        '
        Me.lblDriveText1.AccessibleDescription = Nothing
        Me.lblDriveText1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDriveText1, "lblDriveText1")
        Me.lblDriveText1.AutoEllipsis = True
        Me.lblDriveText1.Font = Nothing
        Me.lblDriveText1.Name = "lblDriveText1"
        '
        'lblDriveA062Name
        '
        Me.lblDriveA062Name.AccessibleDescription = Nothing
        Me.lblDriveA062Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDriveA062Name, "lblDriveA062Name")
        Me.lblDriveA062Name.AutoEllipsis = True
        Me.lblDriveA062Name.Font = Nothing
        Me.lblDriveA062Name.Name = "lblDriveA062Name"
        '
        'lblDriveA020Unit
        '
        Me.lblDriveA020Unit.AccessibleDescription = Nothing
        Me.lblDriveA020Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDriveA020Unit, "lblDriveA020Unit")
        Me.lblDriveA020Unit.AutoEllipsis = True
        Me.lblDriveA020Unit.Font = Nothing
        Me.lblDriveA020Unit.Name = "lblDriveA020Unit"
        '
        'lblDriveA061Name
        '
        Me.lblDriveA061Name.AccessibleDescription = Nothing
        Me.lblDriveA061Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDriveA061Name, "lblDriveA061Name")
        Me.lblDriveA061Name.AutoEllipsis = True
        Me.lblDriveA061Name.Font = Nothing
        Me.lblDriveA061Name.Name = "lblDriveA061Name"
        '
        'lblDriveA061Unit
        '
        Me.lblDriveA061Unit.AccessibleDescription = Nothing
        Me.lblDriveA061Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDriveA061Unit, "lblDriveA061Unit")
        Me.lblDriveA061Unit.AutoEllipsis = True
        Me.lblDriveA061Unit.Font = Nothing
        Me.lblDriveA061Unit.Name = "lblDriveA061Unit"
        '
        'lblDriveA020Name
        '
        Me.lblDriveA020Name.AccessibleDescription = Nothing
        Me.lblDriveA020Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDriveA020Name, "lblDriveA020Name")
        Me.lblDriveA020Name.AutoEllipsis = True
        Me.lblDriveA020Name.Font = Nothing
        Me.lblDriveA020Name.Name = "lblDriveA020Name"
        '
        'lblDriveA062Unit
        '
        Me.lblDriveA062Unit.AccessibleDescription = Nothing
        Me.lblDriveA062Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDriveA062Unit, "lblDriveA062Unit")
        Me.lblDriveA062Unit.AutoEllipsis = True
        Me.lblDriveA062Unit.Font = Nothing
        Me.lblDriveA062Unit.Name = "lblDriveA062Unit"
        '
        'LimitFrequency
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.tabLimitFrequency)
        Me.Font = Nothing
        Me.Name = "LimitFrequency"
        Me.tabLimitFrequency.ResumeLayout(False)
        Me.tabPageMotor.ResumeLayout(False)
        Me.pnlViewMotor.ResumeLayout(False)
        Me.pnlViewMotor.PerformLayout()
        CType(Me.nigMotorGraph, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEditMotor.ResumeLayout(False)
        Me.pnlEditMotor.PerformLayout()
        CType(Me.nudMotorA004, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMotorA003, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPageDrive.ResumeLayout(False)
        Me.pnlViewDrive.ResumeLayout(False)
        Me.pnlViewDrive.PerformLayout()
        CType(Me.nigDriveGraph, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEditDrive.ResumeLayout(False)
        Me.pnlEditDrive.PerformLayout()
        CType(Me.nudDriveA062, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDriveA061, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDriveA020, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabPageMotor As System.Windows.Forms.TabPage
    Friend WithEvents tabPageDrive As System.Windows.Forms.TabPage
    Friend WithEvents pnlViewMotor As System.Windows.Forms.Panel
    Friend WithEvents pnlEditMotor As System.Windows.Forms.Panel
    Friend WithEvents lblMotorTitle1 As System.Windows.Forms.Label
    Friend WithEvents lblMotorA003Name As System.Windows.Forms.Label
    Friend WithEvents lblMotorA004Name As System.Windows.Forms.Label
    Friend WithEvents lblMotorText2 As System.Windows.Forms.Label
    Friend WithEvents lblMotorTitle2 As System.Windows.Forms.Label
    Friend WithEvents lblMotorA003Unit As System.Windows.Forms.Label
    Friend WithEvents lblMotorA004Unit As System.Windows.Forms.Label
    Friend WithEvents lblMotorText1 As System.Windows.Forms.Label
    Friend WithEvents lblMotorViewDescription As System.Windows.Forms.Label
    Friend WithEvents pnlEditDrive As System.Windows.Forms.Panel
    Friend WithEvents pnlViewDrive As System.Windows.Forms.Panel
    Friend WithEvents lblDriveTitle1 As System.Windows.Forms.Label
    Friend WithEvents lblDriveA062Name As System.Windows.Forms.Label
    Friend WithEvents lblDriveA020Unit As System.Windows.Forms.Label
    Friend WithEvents lblDriveA061Name As System.Windows.Forms.Label
    Friend WithEvents lblDriveTitle2 As System.Windows.Forms.Label
    Friend WithEvents lblDriveA061Unit As System.Windows.Forms.Label
    Friend WithEvents lblDriveA020Name As System.Windows.Forms.Label
    Friend WithEvents lblDriveText1 As System.Windows.Forms.Label
    Friend WithEvents lblDriveA062Unit As System.Windows.Forms.Label
    Friend WithEvents lblDriveViewDescription As System.Windows.Forms.Label
    Friend WithEvents nudMotorA004 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents nudMotorA003 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents nudDriveA020 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents nudDriveA061 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents nudDriveA062 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents lblAccDccGraphYCaption As Draviria.Inverter.Wizard.Controls.RotateLabel
    Friend WithEvents lblMotorGraphXCaption As System.Windows.Forms.Label
    Friend WithEvents nigMotorGraph As NationalInstruments.UI.WindowsForms.ComplexGraph
    Friend WithEvents nigMotorPlot As NationalInstruments.UI.ComplexPlot
    Friend WithEvents nigMotorXAxis As NationalInstruments.UI.ComplexXAxis
    Friend WithEvents nigMotorYAxis As NationalInstruments.UI.ComplexYAxis
    Friend WithEvents nigDriveGraph As NationalInstruments.UI.WindowsForms.ComplexGraph
    Friend WithEvents nigDrivePlot As NationalInstruments.UI.ComplexPlot
    Friend WithEvents nigDriveXAxis As NationalInstruments.UI.ComplexXAxis
    Friend WithEvents nigDriveYAxis As NationalInstruments.UI.ComplexYAxis
    Friend WithEvents lblDriveGraphXCaption As System.Windows.Forms.Label
    Friend WithEvents lblDriveGraphYCaption As Draviria.Inverter.Wizard.Controls.RotateLabel
    Friend WithEvents tabLimitFrequency As System.Windows.Forms.TabControl
    Friend WithEvents nigDrivePlotA020 As NationalInstruments.UI.ComplexPlot
End Class
End Namespace
