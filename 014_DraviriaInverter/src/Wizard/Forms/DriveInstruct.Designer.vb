Namespace Wizard.Forms
Partial Public Class DriveInstruct
    Inherits BaseEditControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DriveInstruct))
        Me.tabDriveInstruct = New System.Windows.Forms.TabControl
        Me.tabPageFrequency = New System.Windows.Forms.TabPage
        Me.pnlViewFrequency = New System.Windows.Forms.Panel
        Me.lineFreqVolumeToAna1 = New Draviria.Inverter.Wizard.Controls.Line
        Me.circleFrec = New Draviria.Inverter.Wizard.Controls.Circle
        Me.lineFreqVoltage = New Draviria.Inverter.Wizard.Controls.Line
        Me.picFrecArrowBottom = New System.Windows.Forms.PictureBox
        Me.lblexFreqViewCalc = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lineFreqCalc = New Draviria.Inverter.Wizard.Controls.Line
        Me.lblexFreqViewOutput = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lineFreqExSQ = New Draviria.Inverter.Wizard.Controls.Line
        Me.lblexFreqViewExSQ = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lineFreqPulse = New Draviria.Inverter.Wizard.Controls.Line
        Me.lblFreqView2 = New System.Windows.Forms.Label
        Me.lineFreqOption = New Draviria.Inverter.Wizard.Controls.Line
        Me.lblexFreqViewPulse = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lineFreqOut = New Draviria.Inverter.Wizard.Controls.Line
        Me.lblexFreqViewOption = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lineFreqModbus = New Draviria.Inverter.Wizard.Controls.Line
        Me.lblexFreqViewModbus = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lineFreqOperator = New Draviria.Inverter.Wizard.Controls.Line
        Me.lblexFreqViewOperator = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lineFreqVolumeToAna2 = New Draviria.Inverter.Wizard.Controls.Line
        Me.lblFreqViewOut = New System.Windows.Forms.Label
        Me.lineFreqVolume1 = New Draviria.Inverter.Wizard.Controls.Line
        Me.lineFreqVolume2 = New Draviria.Inverter.Wizard.Controls.Line
        Me.lblexFreqViewVolume = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lineFreqControl = New Draviria.Inverter.Wizard.Controls.Line
        Me.lblFreqViewNumControl = New System.Windows.Forms.Label
        Me.lineFreqCurrent = New Draviria.Inverter.Wizard.Controls.Line
        Me.lblexFreqViewAnalogDirective = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lblFreqViewNumVolume = New System.Windows.Forms.Label
        Me.lblFreqViewNumOperator = New System.Windows.Forms.Label
        Me.lblFreqViewNumCalc = New System.Windows.Forms.Label
        Me.lblexFreqViewCurrent = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lblFreqViewNumExSQ = New System.Windows.Forms.Label
        Me.lblFreqViewNumModbus = New System.Windows.Forms.Label
        Me.lblFreqViewNumPulse = New System.Windows.Forms.Label
        Me.lblexFreqViewVoltage = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lblFreqViewNumOption = New System.Windows.Forms.Label
        Me.lblFreqViewTitle = New System.Windows.Forms.Label
        Me.lblFreqView1 = New System.Windows.Forms.Label
        Me.pnlEditFrequency = New System.Windows.Forms.Panel
        Me.grpFrequency = New System.Windows.Forms.GroupBox
        Me.pcmbFreqA002 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.lblFreqUse = New System.Windows.Forms.Label
        Me.lblFreqFWRV = New System.Windows.Forms.Label
        Me.lblFreqOther = New System.Windows.Forms.Label
        Me.pcmbFreqA001 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.rdbFreqFWRV = New System.Windows.Forms.RadioButton
        Me.rdbFreqUse = New System.Windows.Forms.RadioButton
        Me.rdbFreqOther = New System.Windows.Forms.RadioButton
        Me.lblFreqA001Name = New System.Windows.Forms.Label
        Me.lblFreqA002Name = New System.Windows.Forms.Label
        Me.tabPageSig = New System.Windows.Forms.TabPage
        Me.pnlViewSig = New System.Windows.Forms.Panel
        Me.trmSigViewAM = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigView1 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigViewL2 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigView2 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigViewOI = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigView3 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigViewO = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigView4 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigViewN = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigView5 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigViewEA = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigView6 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigViewEO = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigView7 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigView11 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigViewP24 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigView12 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigViewPLC = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigViewCM2 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigViewL1 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigViewSP = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmSigViewSN = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.lblSigViewTitle = New System.Windows.Forms.Label
        Me.pnlEditSig = New System.Windows.Forms.Panel
        Me.grpSig = New System.Windows.Forms.GroupBox
        Me.tcmbSigFR = New Draviria.Inverter.Wizard.Controls.TerminalDropDownList
        Me.tcmbSigSTP = New Draviria.Inverter.Wizard.Controls.TerminalDropDownList
        Me.tcmbSigSTA = New Draviria.Inverter.Wizard.Controls.TerminalDropDownList
        Me.tcmbSigRV = New Draviria.Inverter.Wizard.Controls.TerminalDropDownList
        Me.tcmbSigFW = New Draviria.Inverter.Wizard.Controls.TerminalDropDownList
        Me.lblSigStpOn = New System.Windows.Forms.Label
        Me.lblSigFwRvOn = New System.Windows.Forms.Label
        Me.lblSigStaOn2 = New System.Windows.Forms.Label
        Me.lblSigRvOn = New System.Windows.Forms.Label
        Me.lblSigStaOn1 = New System.Windows.Forms.Label
        Me.lblSigFwOn = New System.Windows.Forms.Label
        Me.rdbSigThree = New System.Windows.Forms.RadioButton
        Me.rdbSigFwRv = New System.Windows.Forms.RadioButton
        Me.lblSigFRName = New System.Windows.Forms.Label
        Me.lblSigRVName = New System.Windows.Forms.Label
        Me.lblSigSTPName = New System.Windows.Forms.Label
        Me.lblSigFWName = New System.Windows.Forms.Label
        Me.lblSigSTAName = New System.Windows.Forms.Label
        Me.lblSigText = New System.Windows.Forms.Label
        Me.tabPageOperation = New System.Windows.Forms.TabPage
        Me.pnlEditOperation = New System.Windows.Forms.Panel
        Me.pcmbOpeA143 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.pcmbOpeA142 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.pcmbOpeA141 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.lblOpeDescription = New System.Windows.Forms.Label
        Me.lblOpeText1 = New System.Windows.Forms.Label
        Me.lblOpeText2 = New System.Windows.Forms.Label
        Me.lblOpeA141Name = New System.Windows.Forms.Label
        Me.lblOpeA142Name = New System.Windows.Forms.Label
        Me.lblOpeA143Name = New System.Windows.Forms.Label
        Me.pnlViewOperation = New System.Windows.Forms.Panel
        Me.lineOpeA142b = New Draviria.Inverter.Wizard.Controls.Line
        Me.lineOpeOut = New Draviria.Inverter.Wizard.Controls.Line
        Me.lineOpeA142a = New Draviria.Inverter.Wizard.Controls.Line
        Me.lineOpeA141b = New Draviria.Inverter.Wizard.Controls.Line
        Me.lineOpeA141a = New Draviria.Inverter.Wizard.Controls.Line
        Me.circleOpeCalc = New Draviria.Inverter.Wizard.Controls.Circle
        Me.lblOpeViewOut = New System.Windows.Forms.Label
        Me.lblexOpeViewA142 = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lblexOpeViewA141 = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lblOpeView2 = New System.Windows.Forms.Label
        Me.lblOpeView1 = New System.Windows.Forms.Label
        Me.tabDriveInstruct.SuspendLayout()
        Me.tabPageFrequency.SuspendLayout()
        Me.pnlViewFrequency.SuspendLayout()
        CType(Me.picFrecArrowBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlEditFrequency.SuspendLayout()
        Me.grpFrequency.SuspendLayout()
        Me.tabPageSig.SuspendLayout()
        Me.pnlViewSig.SuspendLayout()
        Me.pnlEditSig.SuspendLayout()
        Me.grpSig.SuspendLayout()
        Me.tabPageOperation.SuspendLayout()
        Me.pnlEditOperation.SuspendLayout()
        Me.pnlViewOperation.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabDriveInstruct
        '
        Me.tabDriveInstruct.AccessibleDescription = Nothing
        Me.tabDriveInstruct.AccessibleName = Nothing
        resources.ApplyResources(Me.tabDriveInstruct, "tabDriveInstruct")
        Me.tabDriveInstruct.BackgroundImage = Nothing
        Me.tabDriveInstruct.Controls.Add(Me.tabPageFrequency)
        Me.tabDriveInstruct.Controls.Add(Me.tabPageSig)
        Me.tabDriveInstruct.Controls.Add(Me.tabPageOperation)
        Me.tabDriveInstruct.Font = Nothing
        Me.tabDriveInstruct.Name = "tabDriveInstruct"
        Me.tabDriveInstruct.SelectedIndex = 0
        Me.tabDriveInstruct.TabStop = False
        '
        'tabPageFrequency
        '
        Me.tabPageFrequency.AccessibleDescription = Nothing
        Me.tabPageFrequency.AccessibleName = Nothing
        resources.ApplyResources(Me.tabPageFrequency, "tabPageFrequency")
        Me.tabPageFrequency.BackColor = System.Drawing.Color.Transparent
        Me.tabPageFrequency.BackgroundImage = Nothing
        Me.tabPageFrequency.Controls.Add(Me.pnlViewFrequency)
        Me.tabPageFrequency.Controls.Add(Me.pnlEditFrequency)
        Me.tabPageFrequency.Font = Nothing
        Me.tabPageFrequency.Name = "tabPageFrequency"
        Me.tabPageFrequency.UseVisualStyleBackColor = True
        '
        'pnlViewFrequency
        '
        Me.pnlViewFrequency.AccessibleDescription = Nothing
        Me.pnlViewFrequency.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlViewFrequency, "pnlViewFrequency")
        Me.pnlViewFrequency.BackColor = System.Drawing.Color.White
        Me.pnlViewFrequency.BackgroundImage = Nothing
        Me.pnlViewFrequency.Controls.Add(Me.lineFreqVolumeToAna1)
        Me.pnlViewFrequency.Controls.Add(Me.circleFrec)
        Me.pnlViewFrequency.Controls.Add(Me.lineFreqVoltage)
        Me.pnlViewFrequency.Controls.Add(Me.picFrecArrowBottom)
        Me.pnlViewFrequency.Controls.Add(Me.lblexFreqViewCalc)
        Me.pnlViewFrequency.Controls.Add(Me.lineFreqCalc)
        Me.pnlViewFrequency.Controls.Add(Me.lblexFreqViewOutput)
        Me.pnlViewFrequency.Controls.Add(Me.lineFreqExSQ)
        Me.pnlViewFrequency.Controls.Add(Me.lblexFreqViewExSQ)
        Me.pnlViewFrequency.Controls.Add(Me.lineFreqPulse)
        Me.pnlViewFrequency.Controls.Add(Me.lblFreqView2)
        Me.pnlViewFrequency.Controls.Add(Me.lineFreqOption)
        Me.pnlViewFrequency.Controls.Add(Me.lblexFreqViewPulse)
        Me.pnlViewFrequency.Controls.Add(Me.lineFreqOut)
        Me.pnlViewFrequency.Controls.Add(Me.lblexFreqViewOption)
        Me.pnlViewFrequency.Controls.Add(Me.lineFreqModbus)
        Me.pnlViewFrequency.Controls.Add(Me.lblexFreqViewModbus)
        Me.pnlViewFrequency.Controls.Add(Me.lineFreqOperator)
        Me.pnlViewFrequency.Controls.Add(Me.lblexFreqViewOperator)
        Me.pnlViewFrequency.Controls.Add(Me.lineFreqVolumeToAna2)
        Me.pnlViewFrequency.Controls.Add(Me.lblFreqViewOut)
        Me.pnlViewFrequency.Controls.Add(Me.lineFreqVolume1)
        Me.pnlViewFrequency.Controls.Add(Me.lineFreqVolume2)
        Me.pnlViewFrequency.Controls.Add(Me.lblexFreqViewVolume)
        Me.pnlViewFrequency.Controls.Add(Me.lineFreqControl)
        Me.pnlViewFrequency.Controls.Add(Me.lblFreqViewNumControl)
        Me.pnlViewFrequency.Controls.Add(Me.lineFreqCurrent)
        Me.pnlViewFrequency.Controls.Add(Me.lblexFreqViewAnalogDirective)
        Me.pnlViewFrequency.Controls.Add(Me.lblFreqViewNumVolume)
        Me.pnlViewFrequency.Controls.Add(Me.lblFreqViewNumOperator)
        Me.pnlViewFrequency.Controls.Add(Me.lblFreqViewNumCalc)
        Me.pnlViewFrequency.Controls.Add(Me.lblexFreqViewCurrent)
        Me.pnlViewFrequency.Controls.Add(Me.lblFreqViewNumExSQ)
        Me.pnlViewFrequency.Controls.Add(Me.lblFreqViewNumModbus)
        Me.pnlViewFrequency.Controls.Add(Me.lblFreqViewNumPulse)
        Me.pnlViewFrequency.Controls.Add(Me.lblexFreqViewVoltage)
        Me.pnlViewFrequency.Controls.Add(Me.lblFreqViewNumOption)
        Me.pnlViewFrequency.Controls.Add(Me.lblFreqViewTitle)
        Me.pnlViewFrequency.Controls.Add(Me.lblFreqView1)
        Me.pnlViewFrequency.Font = Nothing
        Me.pnlViewFrequency.Name = "pnlViewFrequency"
        '
        'lineFreqVolumeToAna1
        '
        Me.lineFreqVolumeToAna1.AccessibleDescription = Nothing
        Me.lineFreqVolumeToAna1.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFreqVolumeToAna1, "lineFreqVolumeToAna1")
        Me.lineFreqVolumeToAna1.BackColor = System.Drawing.Color.Transparent
        Me.lineFreqVolumeToAna1.BackgroundImage = Nothing
        Me.lineFreqVolumeToAna1.EndArrow = False
        Me.lineFreqVolumeToAna1.Font = Nothing
        Me.lineFreqVolumeToAna1.LineColor = System.Drawing.Color.DarkGray
        Me.lineFreqVolumeToAna1.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineFreqVolumeToAna1.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Vertical
        Me.lineFreqVolumeToAna1.LineWidth = 3.0!
        Me.lineFreqVolumeToAna1.Name = "lineFreqVolumeToAna1"
        Me.lineFreqVolumeToAna1.StartArrow = False
        Me.lineFreqVolumeToAna1.TabStop = False
        '
        'circleFrec
        '
        Me.circleFrec.AccessibleDescription = Nothing
        Me.circleFrec.AccessibleName = Nothing
        Me.circleFrec.AllowTransparency = True
        resources.ApplyResources(Me.circleFrec, "circleFrec")
        Me.circleFrec.BackColor = System.Drawing.Color.Transparent
        Me.circleFrec.BackgroundImage = Nothing
        Me.circleFrec.BorderColor = System.Drawing.Color.Red
        Me.circleFrec.BorderDashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.circleFrec.BorderWidth = 2.0!
        Me.circleFrec.Font = Nothing
        Me.circleFrec.LabelAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.circleFrec.Name = "circleFrec"
        Me.circleFrec.TabStop = False
        '
        'lineFreqVoltage
        '
        Me.lineFreqVoltage.AccessibleDescription = Nothing
        Me.lineFreqVoltage.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFreqVoltage, "lineFreqVoltage")
        Me.lineFreqVoltage.BackColor = System.Drawing.Color.Transparent
        Me.lineFreqVoltage.BackgroundImage = Nothing
        Me.lineFreqVoltage.EndArrow = True
        Me.lineFreqVoltage.Font = Nothing
        Me.lineFreqVoltage.LineColor = System.Drawing.Color.DarkGray
        Me.lineFreqVoltage.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineFreqVoltage.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.lineFreqVoltage.LineWidth = 3.0!
        Me.lineFreqVoltage.Name = "lineFreqVoltage"
        Me.lineFreqVoltage.StartArrow = False
        Me.lineFreqVoltage.TabStop = False
        '
        'picFrecArrowBottom
        '
        Me.picFrecArrowBottom.AccessibleDescription = Nothing
        Me.picFrecArrowBottom.AccessibleName = Nothing
        resources.ApplyResources(Me.picFrecArrowBottom, "picFrecArrowBottom")
        Me.picFrecArrowBottom.BackgroundImage = Nothing
        Me.picFrecArrowBottom.Font = Nothing
        Me.picFrecArrowBottom.ImageLocation = Nothing
        Me.picFrecArrowBottom.Name = "picFrecArrowBottom"
        Me.picFrecArrowBottom.TabStop = False
        '
        'lblexFreqViewCalc
        '
        Me.lblexFreqViewCalc.AccessibleDescription = Nothing
        Me.lblexFreqViewCalc.AccessibleName = Nothing
        resources.ApplyResources(Me.lblexFreqViewCalc, "lblexFreqViewCalc")
        Me.lblexFreqViewCalc.AutoEllipsis = True
        Me.lblexFreqViewCalc.BackColor = System.Drawing.Color.LightGreen
        Me.lblexFreqViewCalc.BorderColor = System.Drawing.Color.Green
        Me.lblexFreqViewCalc.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.Solid
        Me.lblexFreqViewCalc.BorderWidth = 3
        Me.lblexFreqViewCalc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblexFreqViewCalc.Font = Nothing
        Me.lblexFreqViewCalc.Name = "lblexFreqViewCalc"
        '
        'lineFreqCalc
        '
        Me.lineFreqCalc.AccessibleDescription = Nothing
        Me.lineFreqCalc.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFreqCalc, "lineFreqCalc")
        Me.lineFreqCalc.BackColor = System.Drawing.Color.Transparent
        Me.lineFreqCalc.BackgroundImage = Nothing
        Me.lineFreqCalc.EndArrow = True
        Me.lineFreqCalc.Font = Nothing
        Me.lineFreqCalc.LineColor = System.Drawing.Color.DarkGray
        Me.lineFreqCalc.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineFreqCalc.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.lineFreqCalc.LineWidth = 3.0!
        Me.lineFreqCalc.Name = "lineFreqCalc"
        Me.lineFreqCalc.StartArrow = False
        Me.lineFreqCalc.TabStop = False
        '
        'lblexFreqViewOutput
        '
        Me.lblexFreqViewOutput.AccessibleDescription = Nothing
        Me.lblexFreqViewOutput.AccessibleName = Nothing
        resources.ApplyResources(Me.lblexFreqViewOutput, "lblexFreqViewOutput")
        Me.lblexFreqViewOutput.AutoEllipsis = True
        Me.lblexFreqViewOutput.BackColor = System.Drawing.Color.LightGreen
        Me.lblexFreqViewOutput.BorderColor = System.Drawing.Color.Green
        Me.lblexFreqViewOutput.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.Solid
        Me.lblexFreqViewOutput.BorderWidth = 3
        Me.lblexFreqViewOutput.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblexFreqViewOutput.Font = Nothing
        Me.lblexFreqViewOutput.Name = "lblexFreqViewOutput"
        '
        'lineFreqExSQ
        '
        Me.lineFreqExSQ.AccessibleDescription = Nothing
        Me.lineFreqExSQ.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFreqExSQ, "lineFreqExSQ")
        Me.lineFreqExSQ.BackColor = System.Drawing.Color.Transparent
        Me.lineFreqExSQ.BackgroundImage = Nothing
        Me.lineFreqExSQ.EndArrow = True
        Me.lineFreqExSQ.Font = Nothing
        Me.lineFreqExSQ.LineColor = System.Drawing.Color.DarkGray
        Me.lineFreqExSQ.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineFreqExSQ.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.lineFreqExSQ.LineWidth = 3.0!
        Me.lineFreqExSQ.Name = "lineFreqExSQ"
        Me.lineFreqExSQ.StartArrow = False
        Me.lineFreqExSQ.TabStop = False
        '
        'lblexFreqViewExSQ
        '
        Me.lblexFreqViewExSQ.AccessibleDescription = Nothing
        Me.lblexFreqViewExSQ.AccessibleName = Nothing
        resources.ApplyResources(Me.lblexFreqViewExSQ, "lblexFreqViewExSQ")
        Me.lblexFreqViewExSQ.AutoEllipsis = True
        Me.lblexFreqViewExSQ.BackColor = System.Drawing.Color.Lavender
        Me.lblexFreqViewExSQ.BorderColor = System.Drawing.Color.RoyalBlue
        Me.lblexFreqViewExSQ.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.Solid
        Me.lblexFreqViewExSQ.BorderWidth = 3
        Me.lblexFreqViewExSQ.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblexFreqViewExSQ.Font = Nothing
        Me.lblexFreqViewExSQ.Name = "lblexFreqViewExSQ"
        '
        'lineFreqPulse
        '
        Me.lineFreqPulse.AccessibleDescription = Nothing
        Me.lineFreqPulse.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFreqPulse, "lineFreqPulse")
        Me.lineFreqPulse.BackColor = System.Drawing.Color.Transparent
        Me.lineFreqPulse.BackgroundImage = Nothing
        Me.lineFreqPulse.EndArrow = True
        Me.lineFreqPulse.Font = Nothing
        Me.lineFreqPulse.LineColor = System.Drawing.Color.DarkGray
        Me.lineFreqPulse.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineFreqPulse.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.lineFreqPulse.LineWidth = 3.0!
        Me.lineFreqPulse.Name = "lineFreqPulse"
        Me.lineFreqPulse.StartArrow = False
        Me.lineFreqPulse.TabStop = False
        '
        'lblFreqView2
        '
        Me.lblFreqView2.AccessibleDescription = Nothing
        Me.lblFreqView2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFreqView2, "lblFreqView2")
        Me.lblFreqView2.AutoEllipsis = True
        Me.lblFreqView2.ForeColor = System.Drawing.SystemColors.MenuHighlight
        Me.lblFreqView2.Name = "lblFreqView2"
        '
        'lineFreqOption
        '
        Me.lineFreqOption.AccessibleDescription = Nothing
        Me.lineFreqOption.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFreqOption, "lineFreqOption")
        Me.lineFreqOption.BackColor = System.Drawing.Color.Transparent
        Me.lineFreqOption.BackgroundImage = Nothing
        Me.lineFreqOption.EndArrow = True
        Me.lineFreqOption.Font = Nothing
        Me.lineFreqOption.LineColor = System.Drawing.Color.DarkGray
        Me.lineFreqOption.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineFreqOption.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.lineFreqOption.LineWidth = 3.0!
        Me.lineFreqOption.Name = "lineFreqOption"
        Me.lineFreqOption.StartArrow = False
        Me.lineFreqOption.TabStop = False
        '
        'lblexFreqViewPulse
        '
        Me.lblexFreqViewPulse.AccessibleDescription = Nothing
        Me.lblexFreqViewPulse.AccessibleName = Nothing
        resources.ApplyResources(Me.lblexFreqViewPulse, "lblexFreqViewPulse")
        Me.lblexFreqViewPulse.AutoEllipsis = True
        Me.lblexFreqViewPulse.BackColor = System.Drawing.Color.Lavender
        Me.lblexFreqViewPulse.BorderColor = System.Drawing.Color.RoyalBlue
        Me.lblexFreqViewPulse.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.Solid
        Me.lblexFreqViewPulse.BorderWidth = 3
        Me.lblexFreqViewPulse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblexFreqViewPulse.Font = Nothing
        Me.lblexFreqViewPulse.Name = "lblexFreqViewPulse"
        '
        'lineFreqOut
        '
        Me.lineFreqOut.AccessibleDescription = Nothing
        Me.lineFreqOut.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFreqOut, "lineFreqOut")
        Me.lineFreqOut.BackColor = System.Drawing.Color.Transparent
        Me.lineFreqOut.BackgroundImage = Nothing
        Me.lineFreqOut.EndArrow = True
        Me.lineFreqOut.Font = Nothing
        Me.lineFreqOut.LineColor = System.Drawing.Color.DarkGray
        Me.lineFreqOut.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineFreqOut.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.lineFreqOut.LineWidth = 3.0!
        Me.lineFreqOut.Name = "lineFreqOut"
        Me.lineFreqOut.StartArrow = False
        Me.lineFreqOut.TabStop = False
        '
        'lblexFreqViewOption
        '
        Me.lblexFreqViewOption.AccessibleDescription = Nothing
        Me.lblexFreqViewOption.AccessibleName = Nothing
        resources.ApplyResources(Me.lblexFreqViewOption, "lblexFreqViewOption")
        Me.lblexFreqViewOption.AutoEllipsis = True
        Me.lblexFreqViewOption.BackColor = System.Drawing.Color.Lavender
        Me.lblexFreqViewOption.BorderColor = System.Drawing.Color.RoyalBlue
        Me.lblexFreqViewOption.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.Solid
        Me.lblexFreqViewOption.BorderWidth = 3
        Me.lblexFreqViewOption.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblexFreqViewOption.Font = Nothing
        Me.lblexFreqViewOption.Name = "lblexFreqViewOption"
        '
        'lineFreqModbus
        '
        Me.lineFreqModbus.AccessibleDescription = Nothing
        Me.lineFreqModbus.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFreqModbus, "lineFreqModbus")
        Me.lineFreqModbus.BackColor = System.Drawing.Color.Transparent
        Me.lineFreqModbus.BackgroundImage = Nothing
        Me.lineFreqModbus.EndArrow = True
        Me.lineFreqModbus.Font = Nothing
        Me.lineFreqModbus.LineColor = System.Drawing.Color.DarkGray
        Me.lineFreqModbus.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineFreqModbus.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.lineFreqModbus.LineWidth = 3.0!
        Me.lineFreqModbus.Name = "lineFreqModbus"
        Me.lineFreqModbus.StartArrow = False
        Me.lineFreqModbus.TabStop = False
        '
        'lblexFreqViewModbus
        '
        Me.lblexFreqViewModbus.AccessibleDescription = Nothing
        Me.lblexFreqViewModbus.AccessibleName = Nothing
        resources.ApplyResources(Me.lblexFreqViewModbus, "lblexFreqViewModbus")
        Me.lblexFreqViewModbus.AutoEllipsis = True
        Me.lblexFreqViewModbus.BackColor = System.Drawing.Color.Lavender
        Me.lblexFreqViewModbus.BorderColor = System.Drawing.Color.RoyalBlue
        Me.lblexFreqViewModbus.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.Solid
        Me.lblexFreqViewModbus.BorderWidth = 3
        Me.lblexFreqViewModbus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblexFreqViewModbus.Font = Nothing
        Me.lblexFreqViewModbus.Name = "lblexFreqViewModbus"
        '
        'lineFreqOperator
        '
        Me.lineFreqOperator.AccessibleDescription = Nothing
        Me.lineFreqOperator.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFreqOperator, "lineFreqOperator")
        Me.lineFreqOperator.BackColor = System.Drawing.Color.Transparent
        Me.lineFreqOperator.BackgroundImage = Nothing
        Me.lineFreqOperator.EndArrow = True
        Me.lineFreqOperator.Font = Nothing
        Me.lineFreqOperator.LineColor = System.Drawing.Color.DarkGray
        Me.lineFreqOperator.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineFreqOperator.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.lineFreqOperator.LineWidth = 3.0!
        Me.lineFreqOperator.Name = "lineFreqOperator"
        Me.lineFreqOperator.StartArrow = False
        Me.lineFreqOperator.TabStop = False
        '
        'lblexFreqViewOperator
        '
        Me.lblexFreqViewOperator.AccessibleDescription = Nothing
        Me.lblexFreqViewOperator.AccessibleName = Nothing
        resources.ApplyResources(Me.lblexFreqViewOperator, "lblexFreqViewOperator")
        Me.lblexFreqViewOperator.AutoEllipsis = True
        Me.lblexFreqViewOperator.BackColor = System.Drawing.Color.Lavender
        Me.lblexFreqViewOperator.BorderColor = System.Drawing.Color.RoyalBlue
        Me.lblexFreqViewOperator.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.Solid
        Me.lblexFreqViewOperator.BorderWidth = 3
        Me.lblexFreqViewOperator.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblexFreqViewOperator.Font = Nothing
        Me.lblexFreqViewOperator.Name = "lblexFreqViewOperator"
        '
        'lineFreqVolumeToAna2
        '
        Me.lineFreqVolumeToAna2.AccessibleDescription = Nothing
        Me.lineFreqVolumeToAna2.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFreqVolumeToAna2, "lineFreqVolumeToAna2")
        Me.lineFreqVolumeToAna2.BackColor = System.Drawing.Color.Transparent
        Me.lineFreqVolumeToAna2.BackgroundImage = Nothing
        Me.lineFreqVolumeToAna2.EndArrow = True
        Me.lineFreqVolumeToAna2.Font = Nothing
        Me.lineFreqVolumeToAna2.LineColor = System.Drawing.Color.DarkGray
        Me.lineFreqVolumeToAna2.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineFreqVolumeToAna2.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.lineFreqVolumeToAna2.LineWidth = 3.0!
        Me.lineFreqVolumeToAna2.Name = "lineFreqVolumeToAna2"
        Me.lineFreqVolumeToAna2.StartArrow = False
        Me.lineFreqVolumeToAna2.TabStop = False
        '
        'lblFreqViewOut
        '
        Me.lblFreqViewOut.AccessibleDescription = Nothing
        Me.lblFreqViewOut.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFreqViewOut, "lblFreqViewOut")
        Me.lblFreqViewOut.AutoEllipsis = True
        Me.lblFreqViewOut.Font = Nothing
        Me.lblFreqViewOut.Name = "lblFreqViewOut"
        '
        'lineFreqVolume1
        '
        Me.lineFreqVolume1.AccessibleDescription = Nothing
        Me.lineFreqVolume1.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFreqVolume1, "lineFreqVolume1")
        Me.lineFreqVolume1.BackColor = System.Drawing.Color.Transparent
        Me.lineFreqVolume1.BackgroundImage = Nothing
        Me.lineFreqVolume1.EndArrow = False
        Me.lineFreqVolume1.Font = Nothing
        Me.lineFreqVolume1.LineColor = System.Drawing.Color.DarkGray
        Me.lineFreqVolume1.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineFreqVolume1.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.lineFreqVolume1.LineWidth = 3.0!
        Me.lineFreqVolume1.Name = "lineFreqVolume1"
        Me.lineFreqVolume1.StartArrow = False
        Me.lineFreqVolume1.TabStop = False
        '
        'lineFreqVolume2
        '
        Me.lineFreqVolume2.AccessibleDescription = Nothing
        Me.lineFreqVolume2.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFreqVolume2, "lineFreqVolume2")
        Me.lineFreqVolume2.BackColor = System.Drawing.Color.Transparent
        Me.lineFreqVolume2.BackgroundImage = Nothing
        Me.lineFreqVolume2.EndArrow = True
        Me.lineFreqVolume2.Font = Nothing
        Me.lineFreqVolume2.LineColor = System.Drawing.Color.DarkGray
        Me.lineFreqVolume2.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineFreqVolume2.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.lineFreqVolume2.LineWidth = 3.0!
        Me.lineFreqVolume2.Name = "lineFreqVolume2"
        Me.lineFreqVolume2.StartArrow = False
        Me.lineFreqVolume2.TabStop = False
        '
        'lblexFreqViewVolume
        '
        Me.lblexFreqViewVolume.AccessibleDescription = Nothing
        Me.lblexFreqViewVolume.AccessibleName = Nothing
        resources.ApplyResources(Me.lblexFreqViewVolume, "lblexFreqViewVolume")
        Me.lblexFreqViewVolume.AutoEllipsis = True
        Me.lblexFreqViewVolume.BackColor = System.Drawing.Color.Lavender
        Me.lblexFreqViewVolume.BorderColor = System.Drawing.Color.RoyalBlue
        Me.lblexFreqViewVolume.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.Solid
        Me.lblexFreqViewVolume.BorderWidth = 3
        Me.lblexFreqViewVolume.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblexFreqViewVolume.Font = Nothing
        Me.lblexFreqViewVolume.Name = "lblexFreqViewVolume"
        '
        'lineFreqControl
        '
        Me.lineFreqControl.AccessibleDescription = Nothing
        Me.lineFreqControl.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFreqControl, "lineFreqControl")
        Me.lineFreqControl.BackColor = System.Drawing.Color.Transparent
        Me.lineFreqControl.BackgroundImage = Nothing
        Me.lineFreqControl.EndArrow = True
        Me.lineFreqControl.Font = Nothing
        Me.lineFreqControl.LineColor = System.Drawing.Color.DarkGray
        Me.lineFreqControl.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineFreqControl.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.lineFreqControl.LineWidth = 3.0!
        Me.lineFreqControl.Name = "lineFreqControl"
        Me.lineFreqControl.StartArrow = False
        Me.lineFreqControl.TabStop = False
        '
        'lblFreqViewNumControl
        '
        Me.lblFreqViewNumControl.AccessibleDescription = Nothing
        Me.lblFreqViewNumControl.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFreqViewNumControl, "lblFreqViewNumControl")
        Me.lblFreqViewNumControl.Font = Nothing
        Me.lblFreqViewNumControl.Name = "lblFreqViewNumControl"
        '
        'lineFreqCurrent
        '
        Me.lineFreqCurrent.AccessibleDescription = Nothing
        Me.lineFreqCurrent.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFreqCurrent, "lineFreqCurrent")
        Me.lineFreqCurrent.BackColor = System.Drawing.Color.Transparent
        Me.lineFreqCurrent.BackgroundImage = Nothing
        Me.lineFreqCurrent.EndArrow = True
        Me.lineFreqCurrent.Font = Nothing
        Me.lineFreqCurrent.LineColor = System.Drawing.Color.DarkGray
        Me.lineFreqCurrent.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineFreqCurrent.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.lineFreqCurrent.LineWidth = 3.0!
        Me.lineFreqCurrent.Name = "lineFreqCurrent"
        Me.lineFreqCurrent.StartArrow = False
        Me.lineFreqCurrent.TabStop = False
        '
        'lblexFreqViewAnalogDirective
        '
        Me.lblexFreqViewAnalogDirective.AccessibleDescription = Nothing
        Me.lblexFreqViewAnalogDirective.AccessibleName = Nothing
        resources.ApplyResources(Me.lblexFreqViewAnalogDirective, "lblexFreqViewAnalogDirective")
        Me.lblexFreqViewAnalogDirective.AutoEllipsis = True
        Me.lblexFreqViewAnalogDirective.BackColor = System.Drawing.Color.White
        Me.lblexFreqViewAnalogDirective.BorderColor = System.Drawing.Color.LimeGreen
        Me.lblexFreqViewAnalogDirective.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.Solid
        Me.lblexFreqViewAnalogDirective.BorderWidth = 3
        Me.lblexFreqViewAnalogDirective.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblexFreqViewAnalogDirective.Font = Nothing
        Me.lblexFreqViewAnalogDirective.Name = "lblexFreqViewAnalogDirective"
        '
        'lblFreqViewNumVolume
        '
        Me.lblFreqViewNumVolume.AccessibleDescription = Nothing
        Me.lblFreqViewNumVolume.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFreqViewNumVolume, "lblFreqViewNumVolume")
        Me.lblFreqViewNumVolume.Font = Nothing
        Me.lblFreqViewNumVolume.Name = "lblFreqViewNumVolume"
        '
        'lblFreqViewNumOperator
        '
        Me.lblFreqViewNumOperator.AccessibleDescription = Nothing
        Me.lblFreqViewNumOperator.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFreqViewNumOperator, "lblFreqViewNumOperator")
        Me.lblFreqViewNumOperator.Font = Nothing
        Me.lblFreqViewNumOperator.Name = "lblFreqViewNumOperator"
        '
        'lblFreqViewNumCalc
        '
        Me.lblFreqViewNumCalc.AccessibleDescription = Nothing
        Me.lblFreqViewNumCalc.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFreqViewNumCalc, "lblFreqViewNumCalc")
        Me.lblFreqViewNumCalc.Font = Nothing
        Me.lblFreqViewNumCalc.Name = "lblFreqViewNumCalc"
        '
        'lblexFreqViewCurrent
        '
        Me.lblexFreqViewCurrent.AccessibleDescription = Nothing
        Me.lblexFreqViewCurrent.AccessibleName = Nothing
        resources.ApplyResources(Me.lblexFreqViewCurrent, "lblexFreqViewCurrent")
        Me.lblexFreqViewCurrent.AutoEllipsis = True
        Me.lblexFreqViewCurrent.BackColor = System.Drawing.Color.Lavender
        Me.lblexFreqViewCurrent.BorderColor = System.Drawing.Color.RoyalBlue
        Me.lblexFreqViewCurrent.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.Solid
        Me.lblexFreqViewCurrent.BorderWidth = 3
        Me.lblexFreqViewCurrent.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblexFreqViewCurrent.Font = Nothing
        Me.lblexFreqViewCurrent.Name = "lblexFreqViewCurrent"
        '
        'lblFreqViewNumExSQ
        '
        Me.lblFreqViewNumExSQ.AccessibleDescription = Nothing
        Me.lblFreqViewNumExSQ.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFreqViewNumExSQ, "lblFreqViewNumExSQ")
        Me.lblFreqViewNumExSQ.Font = Nothing
        Me.lblFreqViewNumExSQ.Name = "lblFreqViewNumExSQ"
        '
        'lblFreqViewNumModbus
        '
        Me.lblFreqViewNumModbus.AccessibleDescription = Nothing
        Me.lblFreqViewNumModbus.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFreqViewNumModbus, "lblFreqViewNumModbus")
        Me.lblFreqViewNumModbus.Font = Nothing
        Me.lblFreqViewNumModbus.Name = "lblFreqViewNumModbus"
        '
        'lblFreqViewNumPulse
        '
        Me.lblFreqViewNumPulse.AccessibleDescription = Nothing
        Me.lblFreqViewNumPulse.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFreqViewNumPulse, "lblFreqViewNumPulse")
        Me.lblFreqViewNumPulse.Font = Nothing
        Me.lblFreqViewNumPulse.Name = "lblFreqViewNumPulse"
        '
        'lblexFreqViewVoltage
        '
        Me.lblexFreqViewVoltage.AccessibleDescription = Nothing
        Me.lblexFreqViewVoltage.AccessibleName = Nothing
        resources.ApplyResources(Me.lblexFreqViewVoltage, "lblexFreqViewVoltage")
        Me.lblexFreqViewVoltage.AutoEllipsis = True
        Me.lblexFreqViewVoltage.BackColor = System.Drawing.Color.Lavender
        Me.lblexFreqViewVoltage.BorderColor = System.Drawing.Color.RoyalBlue
        Me.lblexFreqViewVoltage.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.Solid
        Me.lblexFreqViewVoltage.BorderWidth = 3
        Me.lblexFreqViewVoltage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblexFreqViewVoltage.Font = Nothing
        Me.lblexFreqViewVoltage.Name = "lblexFreqViewVoltage"
        '
        'lblFreqViewNumOption
        '
        Me.lblFreqViewNumOption.AccessibleDescription = Nothing
        Me.lblFreqViewNumOption.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFreqViewNumOption, "lblFreqViewNumOption")
        Me.lblFreqViewNumOption.Font = Nothing
        Me.lblFreqViewNumOption.Name = "lblFreqViewNumOption"
        '
        'lblFreqViewTitle
        '
        Me.lblFreqViewTitle.AccessibleDescription = Nothing
        Me.lblFreqViewTitle.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFreqViewTitle, "lblFreqViewTitle")
        Me.lblFreqViewTitle.AutoEllipsis = True
        Me.lblFreqViewTitle.Font = Nothing
        Me.lblFreqViewTitle.Name = "lblFreqViewTitle"
        '
        'lblFreqView1
        '
        Me.lblFreqView1.AccessibleDescription = Nothing
        Me.lblFreqView1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFreqView1, "lblFreqView1")
        Me.lblFreqView1.AutoEllipsis = True
        Me.lblFreqView1.Font = Nothing
        Me.lblFreqView1.Name = "lblFreqView1"
        '
        'pnlEditFrequency
        '
        Me.pnlEditFrequency.AccessibleDescription = Nothing
        Me.pnlEditFrequency.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEditFrequency, "pnlEditFrequency")
        Me.pnlEditFrequency.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEditFrequency.BackgroundImage = Nothing
        Me.pnlEditFrequency.Controls.Add(Me.grpFrequency)
        Me.pnlEditFrequency.Font = Nothing
        Me.pnlEditFrequency.Name = "pnlEditFrequency"
        '
        'grpFrequency
        '
        Me.grpFrequency.AccessibleDescription = Nothing
        Me.grpFrequency.AccessibleName = Nothing
        resources.ApplyResources(Me.grpFrequency, "grpFrequency")
        Me.grpFrequency.BackgroundImage = Nothing
        Me.grpFrequency.Controls.Add(Me.pcmbFreqA002)
        Me.grpFrequency.Controls.Add(Me.lblFreqUse)
        Me.grpFrequency.Controls.Add(Me.lblFreqFWRV)
        Me.grpFrequency.Controls.Add(Me.lblFreqOther)
        Me.grpFrequency.Controls.Add(Me.pcmbFreqA001)
        Me.grpFrequency.Controls.Add(Me.rdbFreqFWRV)
        Me.grpFrequency.Controls.Add(Me.rdbFreqUse)
        Me.grpFrequency.Controls.Add(Me.rdbFreqOther)
        Me.grpFrequency.Controls.Add(Me.lblFreqA001Name)
        Me.grpFrequency.Controls.Add(Me.lblFreqA002Name)
        Me.grpFrequency.Font = Nothing
        Me.grpFrequency.Name = "grpFrequency"
        Me.grpFrequency.TabStop = False
        '
        'pcmbFreqA002
        '
        Me.pcmbFreqA002.AccessibleDescription = Nothing
        Me.pcmbFreqA002.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbFreqA002, "pcmbFreqA002")
        Me.pcmbFreqA002.BackColor = System.Drawing.Color.Gold
        Me.pcmbFreqA002.BackgroundImage = Nothing
        Me.pcmbFreqA002.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbFreqA002.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbFreqA002.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbFreqA002.Font = Nothing
        Me.pcmbFreqA002.FormattingEnabled = True
        Me.pcmbFreqA002.Name = "pcmbFreqA002"
        Me.pcmbFreqA002.SelectedValue = -1
        '
        'lblFreqUse
        '
        Me.lblFreqUse.AccessibleDescription = Nothing
        Me.lblFreqUse.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFreqUse, "lblFreqUse")
        Me.lblFreqUse.AutoEllipsis = True
        Me.lblFreqUse.Font = Nothing
        Me.lblFreqUse.Name = "lblFreqUse"
        '
        'lblFreqFWRV
        '
        Me.lblFreqFWRV.AccessibleDescription = Nothing
        Me.lblFreqFWRV.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFreqFWRV, "lblFreqFWRV")
        Me.lblFreqFWRV.AutoEllipsis = True
        Me.lblFreqFWRV.Font = Nothing
        Me.lblFreqFWRV.Name = "lblFreqFWRV"
        '
        'lblFreqOther
        '
        Me.lblFreqOther.AccessibleDescription = Nothing
        Me.lblFreqOther.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFreqOther, "lblFreqOther")
        Me.lblFreqOther.AutoEllipsis = True
        Me.lblFreqOther.Font = Nothing
        Me.lblFreqOther.Name = "lblFreqOther"
        '
        'pcmbFreqA001
        '
        Me.pcmbFreqA001.AccessibleDescription = Nothing
        Me.pcmbFreqA001.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbFreqA001, "pcmbFreqA001")
        Me.pcmbFreqA001.BackColor = System.Drawing.Color.Gold
        Me.pcmbFreqA001.BackgroundImage = Nothing
        Me.pcmbFreqA001.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbFreqA001.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbFreqA001.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbFreqA001.Font = Nothing
        Me.pcmbFreqA001.FormattingEnabled = True
        Me.pcmbFreqA001.Name = "pcmbFreqA001"
        Me.pcmbFreqA001.SelectedValue = -1
        '
        'rdbFreqFWRV
        '
        Me.rdbFreqFWRV.AccessibleDescription = Nothing
        Me.rdbFreqFWRV.AccessibleName = Nothing
        resources.ApplyResources(Me.rdbFreqFWRV, "rdbFreqFWRV")
        Me.rdbFreqFWRV.BackgroundImage = Nothing
        Me.rdbFreqFWRV.Font = Nothing
        Me.rdbFreqFWRV.Name = "rdbFreqFWRV"
        Me.rdbFreqFWRV.TabStop = True
        Me.rdbFreqFWRV.UseVisualStyleBackColor = True
        '
        'rdbFreqUse
        '
        Me.rdbFreqUse.AccessibleDescription = Nothing
        Me.rdbFreqUse.AccessibleName = Nothing
        resources.ApplyResources(Me.rdbFreqUse, "rdbFreqUse")
        Me.rdbFreqUse.BackgroundImage = Nothing
        Me.rdbFreqUse.Font = Nothing
        Me.rdbFreqUse.Name = "rdbFreqUse"
        Me.rdbFreqUse.TabStop = True
        Me.rdbFreqUse.UseVisualStyleBackColor = True
        '
        'rdbFreqOther
        '
        Me.rdbFreqOther.AccessibleDescription = Nothing
        Me.rdbFreqOther.AccessibleName = Nothing
        resources.ApplyResources(Me.rdbFreqOther, "rdbFreqOther")
        Me.rdbFreqOther.BackgroundImage = Nothing
        Me.rdbFreqOther.Font = Nothing
        Me.rdbFreqOther.Name = "rdbFreqOther"
        Me.rdbFreqOther.TabStop = True
        Me.rdbFreqOther.UseVisualStyleBackColor = True
        '
        'lblFreqA001Name
        '
        Me.lblFreqA001Name.AccessibleDescription = Nothing
        Me.lblFreqA001Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFreqA001Name, "lblFreqA001Name")
        Me.lblFreqA001Name.AutoEllipsis = True
        Me.lblFreqA001Name.Font = Nothing
        Me.lblFreqA001Name.Name = "lblFreqA001Name"
        '
        'lblFreqA002Name
        '
        Me.lblFreqA002Name.AccessibleDescription = Nothing
        Me.lblFreqA002Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFreqA002Name, "lblFreqA002Name")
        Me.lblFreqA002Name.AutoEllipsis = True
        Me.lblFreqA002Name.Font = Nothing
        Me.lblFreqA002Name.Name = "lblFreqA002Name"
        '
        'tabPageSig
        '
        Me.tabPageSig.AccessibleDescription = Nothing
        Me.tabPageSig.AccessibleName = Nothing
        resources.ApplyResources(Me.tabPageSig, "tabPageSig")
        Me.tabPageSig.BackColor = System.Drawing.Color.Transparent
        Me.tabPageSig.BackgroundImage = Nothing
        Me.tabPageSig.Controls.Add(Me.pnlViewSig)
        Me.tabPageSig.Controls.Add(Me.pnlEditSig)
        Me.tabPageSig.Font = Nothing
        Me.tabPageSig.Name = "tabPageSig"
        Me.tabPageSig.UseVisualStyleBackColor = True
        '
        'pnlViewSig
        '
        Me.pnlViewSig.AccessibleDescription = Nothing
        Me.pnlViewSig.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlViewSig, "pnlViewSig")
        Me.pnlViewSig.BackColor = System.Drawing.Color.White
        Me.pnlViewSig.BackgroundImage = Nothing
        Me.pnlViewSig.Controls.Add(Me.trmSigViewAM)
        Me.pnlViewSig.Controls.Add(Me.trmSigView1)
        Me.pnlViewSig.Controls.Add(Me.trmSigViewL2)
        Me.pnlViewSig.Controls.Add(Me.trmSigView2)
        Me.pnlViewSig.Controls.Add(Me.trmSigViewOI)
        Me.pnlViewSig.Controls.Add(Me.trmSigView3)
        Me.pnlViewSig.Controls.Add(Me.trmSigViewO)
        Me.pnlViewSig.Controls.Add(Me.trmSigView4)
        Me.pnlViewSig.Controls.Add(Me.trmSigViewN)
        Me.pnlViewSig.Controls.Add(Me.trmSigView5)
        Me.pnlViewSig.Controls.Add(Me.trmSigViewEA)
        Me.pnlViewSig.Controls.Add(Me.trmSigView6)
        Me.pnlViewSig.Controls.Add(Me.trmSigViewEO)
        Me.pnlViewSig.Controls.Add(Me.trmSigView7)
        Me.pnlViewSig.Controls.Add(Me.trmSigView11)
        Me.pnlViewSig.Controls.Add(Me.trmSigViewP24)
        Me.pnlViewSig.Controls.Add(Me.trmSigView12)
        Me.pnlViewSig.Controls.Add(Me.trmSigViewPLC)
        Me.pnlViewSig.Controls.Add(Me.trmSigViewCM2)
        Me.pnlViewSig.Controls.Add(Me.trmSigViewL1)
        Me.pnlViewSig.Controls.Add(Me.trmSigViewSP)
        Me.pnlViewSig.Controls.Add(Me.trmSigViewSN)
        Me.pnlViewSig.Controls.Add(Me.lblSigViewTitle)
        Me.pnlViewSig.Font = Nothing
        Me.pnlViewSig.Name = "pnlViewSig"
        '
        'trmSigViewAM
        '
        Me.trmSigViewAM.AccessibleDescription = Nothing
        Me.trmSigViewAM.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigViewAM, "trmSigViewAM")
        Me.trmSigViewAM.BackColor = System.Drawing.SystemColors.Control
        Me.trmSigViewAM.BackgroundImage = Nothing
        Me.trmSigViewAM.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigViewAM.Font = Nothing
        Me.trmSigViewAM.Name = "trmSigViewAM"
        Me.trmSigViewAM.NoText = "AM"
        Me.trmSigViewAM.TabStop = False
        '
        'trmSigView1
        '
        Me.trmSigView1.AccessibleDescription = Nothing
        Me.trmSigView1.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigView1, "trmSigView1")
        Me.trmSigView1.BackgroundImage = Nothing
        Me.trmSigView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigView1.Font = Nothing
        Me.trmSigView1.Name = "trmSigView1"
        Me.trmSigView1.NoText = "1"
        Me.trmSigView1.TabStop = False
        '
        'trmSigViewL2
        '
        Me.trmSigViewL2.AccessibleDescription = Nothing
        Me.trmSigViewL2.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigViewL2, "trmSigViewL2")
        Me.trmSigViewL2.BackColor = System.Drawing.SystemColors.Control
        Me.trmSigViewL2.BackgroundImage = Nothing
        Me.trmSigViewL2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigViewL2.Font = Nothing
        Me.trmSigViewL2.Name = "trmSigViewL2"
        Me.trmSigViewL2.NoText = "L"
        Me.trmSigViewL2.TabStop = False
        '
        'trmSigView2
        '
        Me.trmSigView2.AccessibleDescription = Nothing
        Me.trmSigView2.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigView2, "trmSigView2")
        Me.trmSigView2.BackgroundImage = Nothing
        Me.trmSigView2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigView2.Font = Nothing
        Me.trmSigView2.Name = "trmSigView2"
        Me.trmSigView2.NoText = "2"
        Me.trmSigView2.TabStop = False
        '
        'trmSigViewOI
        '
        Me.trmSigViewOI.AccessibleDescription = Nothing
        Me.trmSigViewOI.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigViewOI, "trmSigViewOI")
        Me.trmSigViewOI.BackColor = System.Drawing.SystemColors.Control
        Me.trmSigViewOI.BackgroundImage = Nothing
        Me.trmSigViewOI.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigViewOI.Font = Nothing
        Me.trmSigViewOI.Name = "trmSigViewOI"
        Me.trmSigViewOI.NoText = "OI"
        Me.trmSigViewOI.TabStop = False
        '
        'trmSigView3
        '
        Me.trmSigView3.AccessibleDescription = Nothing
        Me.trmSigView3.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigView3, "trmSigView3")
        Me.trmSigView3.BackgroundImage = Nothing
        Me.trmSigView3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigView3.Font = Nothing
        Me.trmSigView3.Name = "trmSigView3"
        Me.trmSigView3.NoText = "3"
        Me.trmSigView3.TabStop = False
        '
        'trmSigViewO
        '
        Me.trmSigViewO.AccessibleDescription = Nothing
        Me.trmSigViewO.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigViewO, "trmSigViewO")
        Me.trmSigViewO.BackColor = System.Drawing.SystemColors.Control
        Me.trmSigViewO.BackgroundImage = Nothing
        Me.trmSigViewO.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigViewO.Font = Nothing
        Me.trmSigViewO.Name = "trmSigViewO"
        Me.trmSigViewO.NoText = "O"
        Me.trmSigViewO.TabStop = False
        '
        'trmSigView4
        '
        Me.trmSigView4.AccessibleDescription = Nothing
        Me.trmSigView4.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigView4, "trmSigView4")
        Me.trmSigView4.BackgroundImage = Nothing
        Me.trmSigView4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigView4.Font = Nothing
        Me.trmSigView4.Name = "trmSigView4"
        Me.trmSigView4.NoText = "4"
        Me.trmSigView4.TabStop = False
        '
        'trmSigViewN
        '
        Me.trmSigViewN.AccessibleDescription = Nothing
        Me.trmSigViewN.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigViewN, "trmSigViewN")
        Me.trmSigViewN.BackColor = System.Drawing.SystemColors.Control
        Me.trmSigViewN.BackgroundImage = Nothing
        Me.trmSigViewN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigViewN.Font = Nothing
        Me.trmSigViewN.Name = "trmSigViewN"
        Me.trmSigViewN.NoText = "N"
        Me.trmSigViewN.TabStop = False
        '
        'trmSigView5
        '
        Me.trmSigView5.AccessibleDescription = Nothing
        Me.trmSigView5.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigView5, "trmSigView5")
        Me.trmSigView5.BackgroundImage = Nothing
        Me.trmSigView5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigView5.Font = Nothing
        Me.trmSigView5.Name = "trmSigView5"
        Me.trmSigView5.NoText = "5"
        Me.trmSigView5.TabStop = False
        '
        'trmSigViewEA
        '
        Me.trmSigViewEA.AccessibleDescription = Nothing
        Me.trmSigViewEA.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigViewEA, "trmSigViewEA")
        Me.trmSigViewEA.BackColor = System.Drawing.SystemColors.Control
        Me.trmSigViewEA.BackgroundImage = Nothing
        Me.trmSigViewEA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigViewEA.Font = Nothing
        Me.trmSigViewEA.Name = "trmSigViewEA"
        Me.trmSigViewEA.NoText = "EA"
        Me.trmSigViewEA.TabStop = False
        '
        'trmSigView6
        '
        Me.trmSigView6.AccessibleDescription = Nothing
        Me.trmSigView6.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigView6, "trmSigView6")
        Me.trmSigView6.BackgroundImage = Nothing
        Me.trmSigView6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigView6.Font = Nothing
        Me.trmSigView6.Name = "trmSigView6"
        Me.trmSigView6.NoText = "6"
        Me.trmSigView6.TabStop = False
        '
        'trmSigViewEO
        '
        Me.trmSigViewEO.AccessibleDescription = Nothing
        Me.trmSigViewEO.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigViewEO, "trmSigViewEO")
        Me.trmSigViewEO.BackColor = System.Drawing.SystemColors.Control
        Me.trmSigViewEO.BackgroundImage = Nothing
        Me.trmSigViewEO.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigViewEO.Font = Nothing
        Me.trmSigViewEO.Name = "trmSigViewEO"
        Me.trmSigViewEO.NoText = "EO"
        Me.trmSigViewEO.TabStop = False
        '
        'trmSigView7
        '
        Me.trmSigView7.AccessibleDescription = Nothing
        Me.trmSigView7.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigView7, "trmSigView7")
        Me.trmSigView7.BackgroundImage = Nothing
        Me.trmSigView7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigView7.Font = Nothing
        Me.trmSigView7.Name = "trmSigView7"
        Me.trmSigView7.NoText = "7"
        Me.trmSigView7.TabStop = False
        '
        'trmSigView11
        '
        Me.trmSigView11.AccessibleDescription = Nothing
        Me.trmSigView11.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigView11, "trmSigView11")
        Me.trmSigView11.BackColor = System.Drawing.SystemColors.Control
        Me.trmSigView11.BackgroundImage = Nothing
        Me.trmSigView11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigView11.Font = Nothing
        Me.trmSigView11.Name = "trmSigView11"
        Me.trmSigView11.NoText = "11/"
        Me.trmSigView11.TabStop = False
        Me.trmSigView11.ValueText = "EDM"
        '
        'trmSigViewP24
        '
        Me.trmSigViewP24.AccessibleDescription = Nothing
        Me.trmSigViewP24.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigViewP24, "trmSigViewP24")
        Me.trmSigViewP24.BackColor = System.Drawing.SystemColors.Control
        Me.trmSigViewP24.BackgroundImage = Nothing
        Me.trmSigViewP24.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigViewP24.Font = Nothing
        Me.trmSigViewP24.Name = "trmSigViewP24"
        Me.trmSigViewP24.NoText = "P24"
        Me.trmSigViewP24.TabStop = False
        '
        'trmSigView12
        '
        Me.trmSigView12.AccessibleDescription = Nothing
        Me.trmSigView12.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigView12, "trmSigView12")
        Me.trmSigView12.BackColor = System.Drawing.SystemColors.Control
        Me.trmSigView12.BackgroundImage = Nothing
        Me.trmSigView12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigView12.Font = Nothing
        Me.trmSigView12.Name = "trmSigView12"
        Me.trmSigView12.NoText = "12"
        Me.trmSigView12.TabStop = False
        '
        'trmSigViewPLC
        '
        Me.trmSigViewPLC.AccessibleDescription = Nothing
        Me.trmSigViewPLC.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigViewPLC, "trmSigViewPLC")
        Me.trmSigViewPLC.BackColor = System.Drawing.SystemColors.Control
        Me.trmSigViewPLC.BackgroundImage = Nothing
        Me.trmSigViewPLC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigViewPLC.Font = Nothing
        Me.trmSigViewPLC.Name = "trmSigViewPLC"
        Me.trmSigViewPLC.NoText = "PLC"
        Me.trmSigViewPLC.TabStop = False
        '
        'trmSigViewCM2
        '
        Me.trmSigViewCM2.AccessibleDescription = Nothing
        Me.trmSigViewCM2.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigViewCM2, "trmSigViewCM2")
        Me.trmSigViewCM2.BackColor = System.Drawing.SystemColors.Control
        Me.trmSigViewCM2.BackgroundImage = Nothing
        Me.trmSigViewCM2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigViewCM2.Font = Nothing
        Me.trmSigViewCM2.Name = "trmSigViewCM2"
        Me.trmSigViewCM2.NoText = "CM2"
        Me.trmSigViewCM2.TabStop = False
        '
        'trmSigViewL1
        '
        Me.trmSigViewL1.AccessibleDescription = Nothing
        Me.trmSigViewL1.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigViewL1, "trmSigViewL1")
        Me.trmSigViewL1.BackColor = System.Drawing.SystemColors.Control
        Me.trmSigViewL1.BackgroundImage = Nothing
        Me.trmSigViewL1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigViewL1.Font = Nothing
        Me.trmSigViewL1.Name = "trmSigViewL1"
        Me.trmSigViewL1.NoText = "L"
        Me.trmSigViewL1.TabStop = False
        '
        'trmSigViewSP
        '
        Me.trmSigViewSP.AccessibleDescription = Nothing
        Me.trmSigViewSP.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigViewSP, "trmSigViewSP")
        Me.trmSigViewSP.BackColor = System.Drawing.SystemColors.Control
        Me.trmSigViewSP.BackgroundImage = Nothing
        Me.trmSigViewSP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigViewSP.Font = Nothing
        Me.trmSigViewSP.Name = "trmSigViewSP"
        Me.trmSigViewSP.NoText = "SP"
        Me.trmSigViewSP.TabStop = False
        '
        'trmSigViewSN
        '
        Me.trmSigViewSN.AccessibleDescription = Nothing
        Me.trmSigViewSN.AccessibleName = Nothing
        resources.ApplyResources(Me.trmSigViewSN, "trmSigViewSN")
        Me.trmSigViewSN.BackColor = System.Drawing.SystemColors.Control
        Me.trmSigViewSN.BackgroundImage = Nothing
        Me.trmSigViewSN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmSigViewSN.Font = Nothing
        Me.trmSigViewSN.Name = "trmSigViewSN"
        Me.trmSigViewSN.NoText = "SN"
        Me.trmSigViewSN.TabStop = False
        '
        'lblSigViewTitle
        '
        Me.lblSigViewTitle.AccessibleDescription = Nothing
        Me.lblSigViewTitle.AccessibleName = Nothing
        resources.ApplyResources(Me.lblSigViewTitle, "lblSigViewTitle")
        Me.lblSigViewTitle.AutoEllipsis = True
        Me.lblSigViewTitle.Font = Nothing
        Me.lblSigViewTitle.Name = "lblSigViewTitle"
        '
        'pnlEditSig
        '
        Me.pnlEditSig.AccessibleDescription = Nothing
        Me.pnlEditSig.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEditSig, "pnlEditSig")
        Me.pnlEditSig.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEditSig.BackgroundImage = Nothing
        Me.pnlEditSig.Controls.Add(Me.grpSig)
        Me.pnlEditSig.Controls.Add(Me.lblSigText)
        Me.pnlEditSig.Font = Nothing
        Me.pnlEditSig.Name = "pnlEditSig"
        '
        'grpSig
        '
        Me.grpSig.AccessibleDescription = Nothing
        Me.grpSig.AccessibleName = Nothing
        resources.ApplyResources(Me.grpSig, "grpSig")
        Me.grpSig.BackgroundImage = Nothing
        Me.grpSig.Controls.Add(Me.tcmbSigFR)
        Me.grpSig.Controls.Add(Me.tcmbSigSTP)
        Me.grpSig.Controls.Add(Me.tcmbSigSTA)
        Me.grpSig.Controls.Add(Me.tcmbSigRV)
        Me.grpSig.Controls.Add(Me.tcmbSigFW)
        Me.grpSig.Controls.Add(Me.lblSigStpOn)
        Me.grpSig.Controls.Add(Me.lblSigFwRvOn)
        Me.grpSig.Controls.Add(Me.lblSigStaOn2)
        Me.grpSig.Controls.Add(Me.lblSigRvOn)
        Me.grpSig.Controls.Add(Me.lblSigStaOn1)
        Me.grpSig.Controls.Add(Me.lblSigFwOn)
        Me.grpSig.Controls.Add(Me.rdbSigThree)
        Me.grpSig.Controls.Add(Me.rdbSigFwRv)
        Me.grpSig.Controls.Add(Me.lblSigFRName)
        Me.grpSig.Controls.Add(Me.lblSigRVName)
        Me.grpSig.Controls.Add(Me.lblSigSTPName)
        Me.grpSig.Controls.Add(Me.lblSigFWName)
        Me.grpSig.Controls.Add(Me.lblSigSTAName)
        Me.grpSig.Font = Nothing
        Me.grpSig.Name = "grpSig"
        Me.grpSig.TabStop = False
        '
        'tcmbSigFR
        '
        Me.tcmbSigFR.AccessibleDescription = Nothing
        Me.tcmbSigFR.AccessibleName = Nothing
        resources.ApplyResources(Me.tcmbSigFR, "tcmbSigFR")
        Me.tcmbSigFR.BackColor = System.Drawing.Color.Gold
        Me.tcmbSigFR.BackgroundImage = Nothing
        Me.tcmbSigFR.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.tcmbSigFR.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tcmbSigFR.ErrorColor = System.Drawing.Color.Gold
        Me.tcmbSigFR.Font = Nothing
        Me.tcmbSigFR.FormattingEnabled = True
        Me.tcmbSigFR.Name = "tcmbSigFR"
        Me.tcmbSigFR.NoList = Nothing
        Me.tcmbSigFR.SelectedNo = -1
        '
        'tcmbSigSTP
        '
        Me.tcmbSigSTP.AccessibleDescription = Nothing
        Me.tcmbSigSTP.AccessibleName = Nothing
        resources.ApplyResources(Me.tcmbSigSTP, "tcmbSigSTP")
        Me.tcmbSigSTP.BackColor = System.Drawing.Color.Gold
        Me.tcmbSigSTP.BackgroundImage = Nothing
        Me.tcmbSigSTP.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.tcmbSigSTP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tcmbSigSTP.ErrorColor = System.Drawing.Color.Gold
        Me.tcmbSigSTP.Font = Nothing
        Me.tcmbSigSTP.FormattingEnabled = True
        Me.tcmbSigSTP.Name = "tcmbSigSTP"
        Me.tcmbSigSTP.NoList = Nothing
        Me.tcmbSigSTP.SelectedNo = -1
        '
        'tcmbSigSTA
        '
        Me.tcmbSigSTA.AccessibleDescription = Nothing
        Me.tcmbSigSTA.AccessibleName = Nothing
        resources.ApplyResources(Me.tcmbSigSTA, "tcmbSigSTA")
        Me.tcmbSigSTA.BackColor = System.Drawing.Color.Gold
        Me.tcmbSigSTA.BackgroundImage = Nothing
        Me.tcmbSigSTA.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.tcmbSigSTA.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tcmbSigSTA.ErrorColor = System.Drawing.Color.Gold
        Me.tcmbSigSTA.Font = Nothing
        Me.tcmbSigSTA.FormattingEnabled = True
        Me.tcmbSigSTA.Name = "tcmbSigSTA"
        Me.tcmbSigSTA.NoList = Nothing
        Me.tcmbSigSTA.SelectedNo = -1
        '
        'tcmbSigRV
        '
        Me.tcmbSigRV.AccessibleDescription = Nothing
        Me.tcmbSigRV.AccessibleName = Nothing
        resources.ApplyResources(Me.tcmbSigRV, "tcmbSigRV")
        Me.tcmbSigRV.BackColor = System.Drawing.Color.Gold
        Me.tcmbSigRV.BackgroundImage = Nothing
        Me.tcmbSigRV.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.tcmbSigRV.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tcmbSigRV.ErrorColor = System.Drawing.Color.Gold
        Me.tcmbSigRV.Font = Nothing
        Me.tcmbSigRV.FormattingEnabled = True
        Me.tcmbSigRV.Name = "tcmbSigRV"
        Me.tcmbSigRV.NoList = Nothing
        Me.tcmbSigRV.SelectedNo = -1
        '
        'tcmbSigFW
        '
        Me.tcmbSigFW.AccessibleDescription = Nothing
        Me.tcmbSigFW.AccessibleName = Nothing
        resources.ApplyResources(Me.tcmbSigFW, "tcmbSigFW")
        Me.tcmbSigFW.BackColor = System.Drawing.Color.Gold
        Me.tcmbSigFW.BackgroundImage = Nothing
        Me.tcmbSigFW.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.tcmbSigFW.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tcmbSigFW.ErrorColor = System.Drawing.Color.Gold
        Me.tcmbSigFW.Font = Nothing
        Me.tcmbSigFW.FormattingEnabled = True
        Me.tcmbSigFW.Name = "tcmbSigFW"
        Me.tcmbSigFW.NoList = Nothing
        Me.tcmbSigFW.SelectedNo = -1
        '
        'lblSigStpOn
        '
        Me.lblSigStpOn.AccessibleDescription = Nothing
        Me.lblSigStpOn.AccessibleName = Nothing
        resources.ApplyResources(Me.lblSigStpOn, "lblSigStpOn")
        Me.lblSigStpOn.AutoEllipsis = True
        Me.lblSigStpOn.Font = Nothing
        Me.lblSigStpOn.Name = "lblSigStpOn"
        '
        'lblSigFwRvOn
        '
        Me.lblSigFwRvOn.AccessibleDescription = Nothing
        Me.lblSigFwRvOn.AccessibleName = Nothing
        resources.ApplyResources(Me.lblSigFwRvOn, "lblSigFwRvOn")
        Me.lblSigFwRvOn.AutoEllipsis = True
        Me.lblSigFwRvOn.Font = Nothing
        Me.lblSigFwRvOn.Name = "lblSigFwRvOn"
        '
        'lblSigStaOn2
        '
        Me.lblSigStaOn2.AccessibleDescription = Nothing
        Me.lblSigStaOn2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblSigStaOn2, "lblSigStaOn2")
        Me.lblSigStaOn2.AutoEllipsis = True
        Me.lblSigStaOn2.Font = Nothing
        Me.lblSigStaOn2.Name = "lblSigStaOn2"
        '
        'lblSigRvOn
        '
        Me.lblSigRvOn.AccessibleDescription = Nothing
        Me.lblSigRvOn.AccessibleName = Nothing
        resources.ApplyResources(Me.lblSigRvOn, "lblSigRvOn")
        Me.lblSigRvOn.AutoEllipsis = True
        Me.lblSigRvOn.Font = Nothing
        Me.lblSigRvOn.Name = "lblSigRvOn"
        '
        'lblSigStaOn1
        '
        Me.lblSigStaOn1.AccessibleDescription = Nothing
        Me.lblSigStaOn1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblSigStaOn1, "lblSigStaOn1")
        Me.lblSigStaOn1.AutoEllipsis = True
        Me.lblSigStaOn1.Font = Nothing
        Me.lblSigStaOn1.Name = "lblSigStaOn1"
        '
        'lblSigFwOn
        '
        Me.lblSigFwOn.AccessibleDescription = Nothing
        Me.lblSigFwOn.AccessibleName = Nothing
        resources.ApplyResources(Me.lblSigFwOn, "lblSigFwOn")
        Me.lblSigFwOn.AutoEllipsis = True
        Me.lblSigFwOn.Font = Nothing
        Me.lblSigFwOn.Name = "lblSigFwOn"
        '
        'rdbSigThree
        '
        Me.rdbSigThree.AccessibleDescription = Nothing
        Me.rdbSigThree.AccessibleName = Nothing
        resources.ApplyResources(Me.rdbSigThree, "rdbSigThree")
        Me.rdbSigThree.BackgroundImage = Nothing
        Me.rdbSigThree.Font = Nothing
        Me.rdbSigThree.Name = "rdbSigThree"
        Me.rdbSigThree.UseVisualStyleBackColor = True
        '
        'rdbSigFwRv
        '
        Me.rdbSigFwRv.AccessibleDescription = Nothing
        Me.rdbSigFwRv.AccessibleName = Nothing
        resources.ApplyResources(Me.rdbSigFwRv, "rdbSigFwRv")
        Me.rdbSigFwRv.BackgroundImage = Nothing
        Me.rdbSigFwRv.Checked = True
        Me.rdbSigFwRv.Font = Nothing
        Me.rdbSigFwRv.Name = "rdbSigFwRv"
        Me.rdbSigFwRv.TabStop = True
        Me.rdbSigFwRv.UseVisualStyleBackColor = True
        '
        'lblSigFRName
        '
        Me.lblSigFRName.AccessibleDescription = Nothing
        Me.lblSigFRName.AccessibleName = Nothing
        resources.ApplyResources(Me.lblSigFRName, "lblSigFRName")
        Me.lblSigFRName.AutoEllipsis = True
        Me.lblSigFRName.Font = Nothing
        Me.lblSigFRName.Name = "lblSigFRName"
        '
        'lblSigRVName
        '
        Me.lblSigRVName.AccessibleDescription = Nothing
        Me.lblSigRVName.AccessibleName = Nothing
        resources.ApplyResources(Me.lblSigRVName, "lblSigRVName")
        Me.lblSigRVName.AutoEllipsis = True
        Me.lblSigRVName.Font = Nothing
        Me.lblSigRVName.Name = "lblSigRVName"
        '
        'lblSigSTPName
        '
        Me.lblSigSTPName.AccessibleDescription = Nothing
        Me.lblSigSTPName.AccessibleName = Nothing
        resources.ApplyResources(Me.lblSigSTPName, "lblSigSTPName")
        Me.lblSigSTPName.AutoEllipsis = True
        Me.lblSigSTPName.Font = Nothing
        Me.lblSigSTPName.Name = "lblSigSTPName"
        '
        'lblSigFWName
        '
        Me.lblSigFWName.AccessibleDescription = Nothing
        Me.lblSigFWName.AccessibleName = Nothing
        resources.ApplyResources(Me.lblSigFWName, "lblSigFWName")
        Me.lblSigFWName.AutoEllipsis = True
        Me.lblSigFWName.Font = Nothing
        Me.lblSigFWName.Name = "lblSigFWName"
        '
        'lblSigSTAName
        '
        Me.lblSigSTAName.AccessibleDescription = Nothing
        Me.lblSigSTAName.AccessibleName = Nothing
        resources.ApplyResources(Me.lblSigSTAName, "lblSigSTAName")
        Me.lblSigSTAName.AutoEllipsis = True
        Me.lblSigSTAName.Font = Nothing
        Me.lblSigSTAName.Name = "lblSigSTAName"
        '
        'lblSigText
        '
        Me.lblSigText.AccessibleDescription = Nothing
        Me.lblSigText.AccessibleName = Nothing
        resources.ApplyResources(Me.lblSigText, "lblSigText")
        Me.lblSigText.AutoEllipsis = True
        Me.lblSigText.Font = Nothing
        Me.lblSigText.Name = "lblSigText"
        '
        'tabPageOperation
        '
        Me.tabPageOperation.AccessibleDescription = Nothing
        Me.tabPageOperation.AccessibleName = Nothing
        resources.ApplyResources(Me.tabPageOperation, "tabPageOperation")
        Me.tabPageOperation.BackColor = System.Drawing.Color.Transparent
        Me.tabPageOperation.BackgroundImage = Nothing
        Me.tabPageOperation.Controls.Add(Me.pnlEditOperation)
        Me.tabPageOperation.Controls.Add(Me.pnlViewOperation)
        Me.tabPageOperation.Font = Nothing
        Me.tabPageOperation.Name = "tabPageOperation"
        Me.tabPageOperation.UseVisualStyleBackColor = True
        '
        'pnlEditOperation
        '
        Me.pnlEditOperation.AccessibleDescription = Nothing
        Me.pnlEditOperation.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEditOperation, "pnlEditOperation")
        Me.pnlEditOperation.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEditOperation.BackgroundImage = Nothing
        Me.pnlEditOperation.Controls.Add(Me.pcmbOpeA143)
        Me.pnlEditOperation.Controls.Add(Me.pcmbOpeA142)
        Me.pnlEditOperation.Controls.Add(Me.pcmbOpeA141)
        Me.pnlEditOperation.Controls.Add(Me.lblOpeDescription)
        Me.pnlEditOperation.Controls.Add(Me.lblOpeText1)
        Me.pnlEditOperation.Controls.Add(Me.lblOpeText2)
        Me.pnlEditOperation.Controls.Add(Me.lblOpeA141Name)
        Me.pnlEditOperation.Controls.Add(Me.lblOpeA142Name)
        Me.pnlEditOperation.Controls.Add(Me.lblOpeA143Name)
        Me.pnlEditOperation.Font = Nothing
        Me.pnlEditOperation.Name = "pnlEditOperation"
        '
        'pcmbOpeA143
        '
        Me.pcmbOpeA143.AccessibleDescription = Nothing
        Me.pcmbOpeA143.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbOpeA143, "pcmbOpeA143")
        Me.pcmbOpeA143.BackColor = System.Drawing.Color.Gold
        Me.pcmbOpeA143.BackgroundImage = Nothing
        Me.pcmbOpeA143.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbOpeA143.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbOpeA143.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbOpeA143.Font = Nothing
        Me.pcmbOpeA143.FormattingEnabled = True
        Me.pcmbOpeA143.Name = "pcmbOpeA143"
        Me.pcmbOpeA143.SelectedValue = -1
        '
        'pcmbOpeA142
        '
        Me.pcmbOpeA142.AccessibleDescription = Nothing
        Me.pcmbOpeA142.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbOpeA142, "pcmbOpeA142")
        Me.pcmbOpeA142.BackColor = System.Drawing.Color.Gold
        Me.pcmbOpeA142.BackgroundImage = Nothing
        Me.pcmbOpeA142.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbOpeA142.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbOpeA142.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbOpeA142.Font = Nothing
        Me.pcmbOpeA142.FormattingEnabled = True
        Me.pcmbOpeA142.Name = "pcmbOpeA142"
        Me.pcmbOpeA142.SelectedValue = -1
        '
        'pcmbOpeA141
        '
        Me.pcmbOpeA141.AccessibleDescription = Nothing
        Me.pcmbOpeA141.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbOpeA141, "pcmbOpeA141")
        Me.pcmbOpeA141.BackColor = System.Drawing.Color.Gold
        Me.pcmbOpeA141.BackgroundImage = Nothing
        Me.pcmbOpeA141.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbOpeA141.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbOpeA141.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbOpeA141.Font = Nothing
        Me.pcmbOpeA141.FormattingEnabled = True
        Me.pcmbOpeA141.Name = "pcmbOpeA141"
        Me.pcmbOpeA141.SelectedValue = -1
        '
        'lblOpeDescription
        '
        Me.lblOpeDescription.AccessibleDescription = Nothing
        Me.lblOpeDescription.AccessibleName = Nothing
        resources.ApplyResources(Me.lblOpeDescription, "lblOpeDescription")
        Me.lblOpeDescription.AutoEllipsis = True
        Me.lblOpeDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOpeDescription.Font = Nothing
        Me.lblOpeDescription.Name = "lblOpeDescription"
        '
        'lblOpeText1
        '
        Me.lblOpeText1.AccessibleDescription = Nothing
        Me.lblOpeText1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblOpeText1, "lblOpeText1")
        Me.lblOpeText1.AutoEllipsis = True
        Me.lblOpeText1.Font = Nothing
        Me.lblOpeText1.Name = "lblOpeText1"
        '
        'lblOpeText2
        '
        Me.lblOpeText2.AccessibleDescription = Nothing
        Me.lblOpeText2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblOpeText2, "lblOpeText2")
        Me.lblOpeText2.AutoEllipsis = True
        Me.lblOpeText2.Font = Nothing
        Me.lblOpeText2.Name = "lblOpeText2"
        '
        'lblOpeA141Name
        '
        Me.lblOpeA141Name.AccessibleDescription = Nothing
        Me.lblOpeA141Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblOpeA141Name, "lblOpeA141Name")
        Me.lblOpeA141Name.AutoEllipsis = True
        Me.lblOpeA141Name.Font = Nothing
        Me.lblOpeA141Name.Name = "lblOpeA141Name"
        '
        'lblOpeA142Name
        '
        Me.lblOpeA142Name.AccessibleDescription = Nothing
        Me.lblOpeA142Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblOpeA142Name, "lblOpeA142Name")
        Me.lblOpeA142Name.AutoEllipsis = True
        Me.lblOpeA142Name.Font = Nothing
        Me.lblOpeA142Name.Name = "lblOpeA142Name"
        '
        'lblOpeA143Name
        '
        Me.lblOpeA143Name.AccessibleDescription = Nothing
        Me.lblOpeA143Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblOpeA143Name, "lblOpeA143Name")
        Me.lblOpeA143Name.AutoEllipsis = True
        Me.lblOpeA143Name.Font = Nothing
        Me.lblOpeA143Name.Name = "lblOpeA143Name"
        '
        'pnlViewOperation
        '
        Me.pnlViewOperation.AccessibleDescription = Nothing
        Me.pnlViewOperation.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlViewOperation, "pnlViewOperation")
        Me.pnlViewOperation.BackColor = System.Drawing.Color.White
        Me.pnlViewOperation.BackgroundImage = Nothing
        Me.pnlViewOperation.Controls.Add(Me.lineOpeA142b)
        Me.pnlViewOperation.Controls.Add(Me.lineOpeOut)
        Me.pnlViewOperation.Controls.Add(Me.lineOpeA142a)
        Me.pnlViewOperation.Controls.Add(Me.lineOpeA141b)
        Me.pnlViewOperation.Controls.Add(Me.lineOpeA141a)
        Me.pnlViewOperation.Controls.Add(Me.circleOpeCalc)
        Me.pnlViewOperation.Controls.Add(Me.lblOpeViewOut)
        Me.pnlViewOperation.Controls.Add(Me.lblexOpeViewA142)
        Me.pnlViewOperation.Controls.Add(Me.lblexOpeViewA141)
        Me.pnlViewOperation.Controls.Add(Me.lblOpeView2)
        Me.pnlViewOperation.Controls.Add(Me.lblOpeView1)
        Me.pnlViewOperation.Font = Nothing
        Me.pnlViewOperation.Name = "pnlViewOperation"
        '
        'lineOpeA142b
        '
        Me.lineOpeA142b.AccessibleDescription = Nothing
        Me.lineOpeA142b.AccessibleName = Nothing
        resources.ApplyResources(Me.lineOpeA142b, "lineOpeA142b")
        Me.lineOpeA142b.BackColor = System.Drawing.Color.Transparent
        Me.lineOpeA142b.BackgroundImage = Nothing
        Me.lineOpeA142b.EndArrow = False
        Me.lineOpeA142b.Font = Nothing
        Me.lineOpeA142b.LineColor = System.Drawing.Color.RoyalBlue
        Me.lineOpeA142b.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineOpeA142b.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Vertical
        Me.lineOpeA142b.LineWidth = 3.0!
        Me.lineOpeA142b.Name = "lineOpeA142b"
        Me.lineOpeA142b.StartArrow = True
        Me.lineOpeA142b.TabStop = False
        '
        'lineOpeOut
        '
        Me.lineOpeOut.AccessibleDescription = Nothing
        Me.lineOpeOut.AccessibleName = Nothing
        resources.ApplyResources(Me.lineOpeOut, "lineOpeOut")
        Me.lineOpeOut.BackColor = System.Drawing.Color.Transparent
        Me.lineOpeOut.BackgroundImage = Nothing
        Me.lineOpeOut.EndArrow = True
        Me.lineOpeOut.Font = Nothing
        Me.lineOpeOut.LineColor = System.Drawing.Color.RoyalBlue
        Me.lineOpeOut.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineOpeOut.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.lineOpeOut.LineWidth = 3.0!
        Me.lineOpeOut.Name = "lineOpeOut"
        Me.lineOpeOut.StartArrow = False
        Me.lineOpeOut.TabStop = False
        '
        'lineOpeA142a
        '
        Me.lineOpeA142a.AccessibleDescription = Nothing
        Me.lineOpeA142a.AccessibleName = Nothing
        resources.ApplyResources(Me.lineOpeA142a, "lineOpeA142a")
        Me.lineOpeA142a.BackColor = System.Drawing.Color.Transparent
        Me.lineOpeA142a.BackgroundImage = Nothing
        Me.lineOpeA142a.EndArrow = False
        Me.lineOpeA142a.Font = Nothing
        Me.lineOpeA142a.LineColor = System.Drawing.Color.RoyalBlue
        Me.lineOpeA142a.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineOpeA142a.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.lineOpeA142a.LineWidth = 3.0!
        Me.lineOpeA142a.Name = "lineOpeA142a"
        Me.lineOpeA142a.StartArrow = False
        Me.lineOpeA142a.TabStop = False
        '
        'lineOpeA141b
        '
        Me.lineOpeA141b.AccessibleDescription = Nothing
        Me.lineOpeA141b.AccessibleName = Nothing
        resources.ApplyResources(Me.lineOpeA141b, "lineOpeA141b")
        Me.lineOpeA141b.BackColor = System.Drawing.Color.Transparent
        Me.lineOpeA141b.BackgroundImage = Nothing
        Me.lineOpeA141b.EndArrow = True
        Me.lineOpeA141b.Font = Nothing
        Me.lineOpeA141b.LineColor = System.Drawing.Color.RoyalBlue
        Me.lineOpeA141b.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineOpeA141b.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Vertical
        Me.lineOpeA141b.LineWidth = 3.0!
        Me.lineOpeA141b.Name = "lineOpeA141b"
        Me.lineOpeA141b.StartArrow = False
        Me.lineOpeA141b.TabStop = False
        '
        'lineOpeA141a
        '
        Me.lineOpeA141a.AccessibleDescription = Nothing
        Me.lineOpeA141a.AccessibleName = Nothing
        resources.ApplyResources(Me.lineOpeA141a, "lineOpeA141a")
        Me.lineOpeA141a.BackColor = System.Drawing.Color.Transparent
        Me.lineOpeA141a.BackgroundImage = Nothing
        Me.lineOpeA141a.EndArrow = False
        Me.lineOpeA141a.Font = Nothing
        Me.lineOpeA141a.LineColor = System.Drawing.Color.RoyalBlue
        Me.lineOpeA141a.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.lineOpeA141a.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.lineOpeA141a.LineWidth = 3.0!
        Me.lineOpeA141a.Name = "lineOpeA141a"
        Me.lineOpeA141a.StartArrow = False
        Me.lineOpeA141a.TabStop = False
        '
        'circleOpeCalc
        '
        Me.circleOpeCalc.AccessibleDescription = Nothing
        Me.circleOpeCalc.AccessibleName = Nothing
        resources.ApplyResources(Me.circleOpeCalc, "circleOpeCalc")
        Me.circleOpeCalc.BackColor = System.Drawing.Color.Transparent
        Me.circleOpeCalc.BackgroundImage = Nothing
        Me.circleOpeCalc.BorderColor = System.Drawing.Color.RoyalBlue
        Me.circleOpeCalc.BorderDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.circleOpeCalc.BorderWidth = 3.0!
        Me.circleOpeCalc.FillColor = System.Drawing.Color.Lavender
        Me.circleOpeCalc.LabelAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.circleOpeCalc.Name = "circleOpeCalc"
        Me.circleOpeCalc.TabStop = False
        '
        'lblOpeViewOut
        '
        Me.lblOpeViewOut.AccessibleDescription = Nothing
        Me.lblOpeViewOut.AccessibleName = Nothing
        resources.ApplyResources(Me.lblOpeViewOut, "lblOpeViewOut")
        Me.lblOpeViewOut.AutoEllipsis = True
        Me.lblOpeViewOut.Font = Nothing
        Me.lblOpeViewOut.Name = "lblOpeViewOut"
        '
        'lblexOpeViewA142
        '
        Me.lblexOpeViewA142.AccessibleDescription = Nothing
        Me.lblexOpeViewA142.AccessibleName = Nothing
        resources.ApplyResources(Me.lblexOpeViewA142, "lblexOpeViewA142")
        Me.lblexOpeViewA142.AutoEllipsis = True
        Me.lblexOpeViewA142.BackColor = System.Drawing.Color.Lavender
        Me.lblexOpeViewA142.BorderColor = System.Drawing.Color.RoyalBlue
        Me.lblexOpeViewA142.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.Solid
        Me.lblexOpeViewA142.BorderWidth = 3
        Me.lblexOpeViewA142.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblexOpeViewA142.Font = Nothing
        Me.lblexOpeViewA142.Name = "lblexOpeViewA142"
        '
        'lblexOpeViewA141
        '
        Me.lblexOpeViewA141.AccessibleDescription = Nothing
        Me.lblexOpeViewA141.AccessibleName = Nothing
        resources.ApplyResources(Me.lblexOpeViewA141, "lblexOpeViewA141")
        Me.lblexOpeViewA141.AutoEllipsis = True
        Me.lblexOpeViewA141.BackColor = System.Drawing.Color.Lavender
        Me.lblexOpeViewA141.BorderColor = System.Drawing.Color.RoyalBlue
        Me.lblexOpeViewA141.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.Solid
        Me.lblexOpeViewA141.BorderWidth = 3
        Me.lblexOpeViewA141.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblexOpeViewA141.Font = Nothing
        Me.lblexOpeViewA141.Name = "lblexOpeViewA141"
        '
        'lblOpeView2
        '
        Me.lblOpeView2.AccessibleDescription = Nothing
        Me.lblOpeView2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblOpeView2, "lblOpeView2")
        Me.lblOpeView2.AutoEllipsis = True
        Me.lblOpeView2.Font = Nothing
        Me.lblOpeView2.Name = "lblOpeView2"
        '
        'lblOpeView1
        '
        Me.lblOpeView1.AccessibleDescription = Nothing
        Me.lblOpeView1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblOpeView1, "lblOpeView1")
        Me.lblOpeView1.AutoEllipsis = True
        Me.lblOpeView1.Font = Nothing
        Me.lblOpeView1.Name = "lblOpeView1"
        '
        'DriveInstruct
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.tabDriveInstruct)
        Me.Font = Nothing
        Me.Name = "DriveInstruct"
        Me.tabDriveInstruct.ResumeLayout(False)
        Me.tabPageFrequency.ResumeLayout(False)
        Me.pnlViewFrequency.ResumeLayout(False)
        Me.pnlViewFrequency.PerformLayout()
        CType(Me.picFrecArrowBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEditFrequency.ResumeLayout(False)
        Me.grpFrequency.ResumeLayout(False)
        Me.grpFrequency.PerformLayout()
        Me.tabPageSig.ResumeLayout(False)
        Me.pnlViewSig.ResumeLayout(False)
        Me.pnlViewSig.PerformLayout()
        Me.pnlEditSig.ResumeLayout(False)
        Me.grpSig.ResumeLayout(False)
        Me.grpSig.PerformLayout()
        Me.tabPageOperation.ResumeLayout(False)
        Me.pnlEditOperation.ResumeLayout(False)
        Me.pnlEditOperation.PerformLayout()
        Me.pnlViewOperation.ResumeLayout(False)
        Me.pnlViewOperation.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
