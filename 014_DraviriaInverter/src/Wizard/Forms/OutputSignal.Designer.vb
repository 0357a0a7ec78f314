Namespace Wizard.Forms
Partial Class OutputSignal
    Inherits Draviria.Inverter.Wizard.Forms.BaseEditControl

    'Control は Dispose をオーバーライドしてコンポーネントのリストをクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OutputSignal))
        Me.tabOutputSignal = New System.Windows.Forms.TabControl
        Me.tabPageIntelligentOut = New System.Windows.Forms.TabPage
        Me.pnlViewIntelligent = New System.Windows.Forms.Panel
        Me.lblInteView26 = New System.Windows.Forms.Label
        Me.trmInteViewAM = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmInteViewL = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmInteViewOI = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmInteViewO = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmInteViewN = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmInteViewEA = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmInteViewEO = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmInteView21 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmInteView22 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmInteVieCM2 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.trmInteViewSP = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.lblInteViewTitle1 = New System.Windows.Forms.Label
        Me.lblInteViewTitle2 = New System.Windows.Forms.Label
        Me.trmInteViewAL2 = New System.Windows.Forms.Label
        Me.trmInteViewAL1 = New System.Windows.Forms.Label
        Me.trmInteViewAL0 = New System.Windows.Forms.Label
        Me.pnlEditIntelligent = New System.Windows.Forms.Panel
        Me.lblInteText1 = New System.Windows.Forms.Label
        Me.pcmbInteC036 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.pcmbInteC021 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.pcmbInteC022 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.pcmbInteC032 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.lblInteB = New System.Windows.Forms.Label
        Me.pcmbInteC026 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.lblInteText2 = New System.Windows.Forms.Label
        Me.lblInteA = New System.Windows.Forms.Label
        Me.lblInteDescription = New System.Windows.Forms.Label
        Me.pcmbInteC031 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.lblInteC026Name = New System.Windows.Forms.Label
        Me.lblInteC022Name = New System.Windows.Forms.Label
        Me.lblInteC021Name = New System.Windows.Forms.Label
        Me.tabPageAnalog = New System.Windows.Forms.TabPage
        Me.pnlViewAnalog = New System.Windows.Forms.Panel
        Me.nigAnalogGraph = New NationalInstruments.UI.WindowsForms.ComplexGraph
        Me.nigAnaPlot = New NationalInstruments.UI.ComplexPlot
        Me.nigAnaXAxis = New NationalInstruments.UI.ComplexXAxis
        Me.nigAnaYAxis = New NationalInstruments.UI.ComplexYAxis
        Me.nigAnaPlotMinus = New NationalInstruments.UI.ComplexPlot
        Me.lblMotorGraphXCaption = New System.Windows.Forms.Label
        Me.lblAccDccGraphYCaption = New Draviria.Inverter.Wizard.Controls.RotateLabel
        Me.pnlEditAnalog = New System.Windows.Forms.Panel
        Me.nudAnaC109 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.nudAnaC106 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblAnalogText1 = New System.Windows.Forms.Label
        Me.pcmbAnaC028 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.lblAnalogText2 = New System.Windows.Forms.Label
        Me.lblAnaDescription = New System.Windows.Forms.Label
        Me.lblAnalogText3 = New System.Windows.Forms.Label
        Me.lblAnaC109Name = New System.Windows.Forms.Label
        Me.lblAnaC106Name = New System.Windows.Forms.Label
        Me.lblAnaC109Unit = New System.Windows.Forms.Label
        Me.lblAnaC028Name = New System.Windows.Forms.Label
        Me.lblAnaC106Unit = New System.Windows.Forms.Label
        Me.tabPagePulse = New System.Windows.Forms.TabPage
        Me.pnlViewPulse = New System.Windows.Forms.Panel
        Me.pnlEditPulse = New System.Windows.Forms.Panel
        Me.nudPulseC047 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.nudPulseC030 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.nudPulseC105 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblPulseText1 = New System.Windows.Forms.Label
        Me.pcmbPulseC027 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.lblPulseDescription = New System.Windows.Forms.Label
        Me.lblPulseText2 = New System.Windows.Forms.Label
        Me.lblPulseText3 = New System.Windows.Forms.Label
        Me.lblPulseText4 = New System.Windows.Forms.Label
        Me.lblPulseC047Name = New System.Windows.Forms.Label
        Me.lblPulseC105Unit = New System.Windows.Forms.Label
        Me.lblPulseC030Name = New System.Windows.Forms.Label
        Me.lblPulseC030Unit = New System.Windows.Forms.Label
        Me.lblPulseC027Name = New System.Windows.Forms.Label
        Me.lblPulseC105Name = New System.Windows.Forms.Label
        Me.lblPulseC047Unit = New System.Windows.Forms.Label
        Me.tabOutputSignal.SuspendLayout()
        Me.tabPageIntelligentOut.SuspendLayout()
        Me.pnlViewIntelligent.SuspendLayout()
        Me.pnlEditIntelligent.SuspendLayout()
        Me.tabPageAnalog.SuspendLayout()
        Me.pnlViewAnalog.SuspendLayout()
        CType(Me.nigAnalogGraph, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlEditAnalog.SuspendLayout()
        CType(Me.nudAnaC109, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudAnaC106, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPagePulse.SuspendLayout()
        Me.pnlEditPulse.SuspendLayout()
        CType(Me.nudPulseC047, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPulseC030, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPulseC105, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabOutputSignal
        '
        Me.tabOutputSignal.AccessibleDescription = Nothing
        Me.tabOutputSignal.AccessibleName = Nothing
        resources.ApplyResources(Me.tabOutputSignal, "tabOutputSignal")
        Me.tabOutputSignal.BackgroundImage = Nothing
        Me.tabOutputSignal.Controls.Add(Me.tabPageIntelligentOut)
        Me.tabOutputSignal.Controls.Add(Me.tabPageAnalog)
        Me.tabOutputSignal.Controls.Add(Me.tabPagePulse)
        Me.tabOutputSignal.Font = Nothing
        Me.tabOutputSignal.Name = "tabOutputSignal"
        Me.tabOutputSignal.SelectedIndex = 0
        Me.tabOutputSignal.TabStop = False
        '
        'tabPageIntelligentOut
        '
        Me.tabPageIntelligentOut.AccessibleDescription = Nothing
        Me.tabPageIntelligentOut.AccessibleName = Nothing
        resources.ApplyResources(Me.tabPageIntelligentOut, "tabPageIntelligentOut")
        Me.tabPageIntelligentOut.BackColor = System.Drawing.Color.Transparent
        Me.tabPageIntelligentOut.BackgroundImage = Nothing
        Me.tabPageIntelligentOut.Controls.Add(Me.pnlViewIntelligent)
        Me.tabPageIntelligentOut.Controls.Add(Me.pnlEditIntelligent)
        Me.tabPageIntelligentOut.Font = Nothing
        Me.tabPageIntelligentOut.Name = "tabPageIntelligentOut"
        Me.tabPageIntelligentOut.UseVisualStyleBackColor = True
        '
        'pnlViewIntelligent
        '
        Me.pnlViewIntelligent.AccessibleDescription = Nothing
        Me.pnlViewIntelligent.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlViewIntelligent, "pnlViewIntelligent")
        Me.pnlViewIntelligent.BackColor = System.Drawing.Color.White
        Me.pnlViewIntelligent.BackgroundImage = Nothing
        Me.pnlViewIntelligent.Controls.Add(Me.lblInteView26)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteViewAM)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteViewL)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteViewOI)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteViewO)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteViewN)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteViewEA)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteViewEO)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteView21)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteView22)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteVieCM2)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteViewSP)
        Me.pnlViewIntelligent.Controls.Add(Me.lblInteViewTitle1)
        Me.pnlViewIntelligent.Controls.Add(Me.lblInteViewTitle2)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteViewAL2)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteViewAL1)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteViewAL0)
        Me.pnlViewIntelligent.Font = Nothing
        Me.pnlViewIntelligent.Name = "pnlViewIntelligent"
        '
        'lblInteView26
        '
        Me.lblInteView26.AccessibleDescription = Nothing
        Me.lblInteView26.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteView26, "lblInteView26")
        Me.lblInteView26.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblInteView26.Font = Nothing
        Me.lblInteView26.Name = "lblInteView26"
        '
        'trmInteViewAM
        '
        Me.trmInteViewAM.AccessibleDescription = Nothing
        Me.trmInteViewAM.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteViewAM, "trmInteViewAM")
        Me.trmInteViewAM.BackColor = System.Drawing.SystemColors.Control
        Me.trmInteViewAM.BackgroundImage = Nothing
        Me.trmInteViewAM.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteViewAM.Font = Nothing
        Me.trmInteViewAM.Name = "trmInteViewAM"
        Me.trmInteViewAM.NoText = "AM"
        Me.trmInteViewAM.TabStop = False
        '
        'trmInteViewL
        '
        Me.trmInteViewL.AccessibleDescription = Nothing
        Me.trmInteViewL.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteViewL, "trmInteViewL")
        Me.trmInteViewL.BackColor = System.Drawing.SystemColors.Control
        Me.trmInteViewL.BackgroundImage = Nothing
        Me.trmInteViewL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteViewL.Font = Nothing
        Me.trmInteViewL.Name = "trmInteViewL"
        Me.trmInteViewL.NoText = "L"
        Me.trmInteViewL.TabStop = False
        '
        'trmInteViewOI
        '
        Me.trmInteViewOI.AccessibleDescription = Nothing
        Me.trmInteViewOI.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteViewOI, "trmInteViewOI")
        Me.trmInteViewOI.BackColor = System.Drawing.SystemColors.Control
        Me.trmInteViewOI.BackgroundImage = Nothing
        Me.trmInteViewOI.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteViewOI.Font = Nothing
        Me.trmInteViewOI.Name = "trmInteViewOI"
        Me.trmInteViewOI.NoText = "OI"
        Me.trmInteViewOI.TabStop = False
        '
        'trmInteViewO
        '
        Me.trmInteViewO.AccessibleDescription = Nothing
        Me.trmInteViewO.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteViewO, "trmInteViewO")
        Me.trmInteViewO.BackColor = System.Drawing.SystemColors.Control
        Me.trmInteViewO.BackgroundImage = Nothing
        Me.trmInteViewO.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteViewO.Font = Nothing
        Me.trmInteViewO.Name = "trmInteViewO"
        Me.trmInteViewO.NoText = "O"
        Me.trmInteViewO.TabStop = False
        '
        'trmInteViewN
        '
        Me.trmInteViewN.AccessibleDescription = Nothing
        Me.trmInteViewN.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteViewN, "trmInteViewN")
        Me.trmInteViewN.BackColor = System.Drawing.SystemColors.Control
        Me.trmInteViewN.BackgroundImage = Nothing
        Me.trmInteViewN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteViewN.Font = Nothing
        Me.trmInteViewN.Name = "trmInteViewN"
        Me.trmInteViewN.NoText = "N"
        Me.trmInteViewN.TabStop = False
        '
        'trmInteViewEA
        '
        Me.trmInteViewEA.AccessibleDescription = Nothing
        Me.trmInteViewEA.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteViewEA, "trmInteViewEA")
        Me.trmInteViewEA.BackColor = System.Drawing.SystemColors.Control
        Me.trmInteViewEA.BackgroundImage = Nothing
        Me.trmInteViewEA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteViewEA.Font = Nothing
        Me.trmInteViewEA.Name = "trmInteViewEA"
        Me.trmInteViewEA.NoText = "EA"
        Me.trmInteViewEA.TabStop = False
        '
        'trmInteViewEO
        '
        Me.trmInteViewEO.AccessibleDescription = Nothing
        Me.trmInteViewEO.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteViewEO, "trmInteViewEO")
        Me.trmInteViewEO.BackColor = System.Drawing.SystemColors.Control
        Me.trmInteViewEO.BackgroundImage = Nothing
        Me.trmInteViewEO.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteViewEO.Font = Nothing
        Me.trmInteViewEO.Name = "trmInteViewEO"
        Me.trmInteViewEO.NoText = "EO"
        Me.trmInteViewEO.TabStop = False
        '
        'trmInteView21
        '
        Me.trmInteView21.AccessibleDescription = Nothing
        Me.trmInteView21.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteView21, "trmInteView21")
        Me.trmInteView21.BackColor = System.Drawing.Color.White
        Me.trmInteView21.BackgroundImage = Nothing
        Me.trmInteView21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteView21.Font = Nothing
        Me.trmInteView21.Name = "trmInteView21"
        Me.trmInteView21.NoText = "11/EDM"
        Me.trmInteView21.TabStop = False
        '
        'trmInteView22
        '
        Me.trmInteView22.AccessibleDescription = Nothing
        Me.trmInteView22.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteView22, "trmInteView22")
        Me.trmInteView22.BackColor = System.Drawing.Color.White
        Me.trmInteView22.BackgroundImage = Nothing
        Me.trmInteView22.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteView22.Font = Nothing
        Me.trmInteView22.Name = "trmInteView22"
        Me.trmInteView22.NoText = "12"
        Me.trmInteView22.TabStop = False
        '
        'trmInteVieCM2
        '
        Me.trmInteVieCM2.AccessibleDescription = Nothing
        Me.trmInteVieCM2.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteVieCM2, "trmInteVieCM2")
        Me.trmInteVieCM2.BackColor = System.Drawing.SystemColors.Control
        Me.trmInteVieCM2.BackgroundImage = Nothing
        Me.trmInteVieCM2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteVieCM2.Font = Nothing
        Me.trmInteVieCM2.Name = "trmInteVieCM2"
        Me.trmInteVieCM2.NoText = "CM2"
        Me.trmInteVieCM2.TabStop = False
        '
        'trmInteViewSP
        '
        Me.trmInteViewSP.AccessibleDescription = Nothing
        Me.trmInteViewSP.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteViewSP, "trmInteViewSP")
        Me.trmInteViewSP.BackColor = System.Drawing.SystemColors.Control
        Me.trmInteViewSP.BackgroundImage = Nothing
        Me.trmInteViewSP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteViewSP.Font = Nothing
        Me.trmInteViewSP.Name = "trmInteViewSP"
        Me.trmInteViewSP.NoText = "SN"
        Me.trmInteViewSP.TabStop = False
        '
        'lblInteViewTitle1
        '
        Me.lblInteViewTitle1.AccessibleDescription = Nothing
        Me.lblInteViewTitle1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteViewTitle1, "lblInteViewTitle1")
        Me.lblInteViewTitle1.AutoEllipsis = True
        Me.lblInteViewTitle1.Font = Nothing
        Me.lblInteViewTitle1.Name = "lblInteViewTitle1"
        '
        'lblInteViewTitle2
        '
        Me.lblInteViewTitle2.AccessibleDescription = Nothing
        Me.lblInteViewTitle2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteViewTitle2, "lblInteViewTitle2")
        Me.lblInteViewTitle2.AutoEllipsis = True
        Me.lblInteViewTitle2.Font = Nothing
        Me.lblInteViewTitle2.Name = "lblInteViewTitle2"
        '
        'trmInteViewAL2
        '
        Me.trmInteViewAL2.AccessibleDescription = Nothing
        Me.trmInteViewAL2.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteViewAL2, "trmInteViewAL2")
        Me.trmInteViewAL2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteViewAL2.Font = Nothing
        Me.trmInteViewAL2.Name = "trmInteViewAL2"
        '
        'trmInteViewAL1
        '
        Me.trmInteViewAL1.AccessibleDescription = Nothing
        Me.trmInteViewAL1.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteViewAL1, "trmInteViewAL1")
        Me.trmInteViewAL1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteViewAL1.Font = Nothing
        Me.trmInteViewAL1.Name = "trmInteViewAL1"
        '
        'trmInteViewAL0
        '
        Me.trmInteViewAL0.AccessibleDescription = Nothing
        Me.trmInteViewAL0.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteViewAL0, "trmInteViewAL0")
        Me.trmInteViewAL0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteViewAL0.Font = Nothing
        Me.trmInteViewAL0.Name = "trmInteViewAL0"
        '
        'pnlEditIntelligent
        '
        Me.pnlEditIntelligent.AccessibleDescription = Nothing
        Me.pnlEditIntelligent.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEditIntelligent, "pnlEditIntelligent")
        Me.pnlEditIntelligent.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEditIntelligent.BackgroundImage = Nothing
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteText1)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC036)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC021)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC022)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC032)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteB)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC026)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteText2)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteA)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteDescription)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC031)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteC026Name)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteC022Name)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteC021Name)
        Me.pnlEditIntelligent.Font = Nothing
        Me.pnlEditIntelligent.Name = "pnlEditIntelligent"
        '
        'lblInteText1
        '
        Me.lblInteText1.AccessibleDescription = Nothing
        Me.lblInteText1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteText1, "lblInteText1")
        Me.lblInteText1.AutoEllipsis = True
        Me.lblInteText1.Font = Nothing
        Me.lblInteText1.Name = "lblInteText1"
        '
        'pcmbInteC036
        '
        Me.pcmbInteC036.AccessibleDescription = Nothing
        Me.pcmbInteC036.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC036, "pcmbInteC036")
        Me.pcmbInteC036.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC036.BackgroundImage = Nothing
        Me.pcmbInteC036.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC036.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC036.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC036.Font = Nothing
        Me.pcmbInteC036.FormattingEnabled = True
        Me.pcmbInteC036.Name = "pcmbInteC036"
        Me.pcmbInteC036.SelectedValue = -1
        '
        'pcmbInteC021
        '
        Me.pcmbInteC021.AccessibleDescription = Nothing
        Me.pcmbInteC021.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC021, "pcmbInteC021")
        Me.pcmbInteC021.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC021.BackgroundImage = Nothing
        Me.pcmbInteC021.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC021.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC021.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC021.Font = Nothing
        Me.pcmbInteC021.FormattingEnabled = True
        Me.pcmbInteC021.Name = "pcmbInteC021"
        Me.pcmbInteC021.SelectedValue = -1
        '
        'pcmbInteC022
        '
        Me.pcmbInteC022.AccessibleDescription = Nothing
        Me.pcmbInteC022.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC022, "pcmbInteC022")
        Me.pcmbInteC022.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC022.BackgroundImage = Nothing
        Me.pcmbInteC022.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC022.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC022.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC022.Font = Nothing
        Me.pcmbInteC022.FormattingEnabled = True
        Me.pcmbInteC022.Name = "pcmbInteC022"
        Me.pcmbInteC022.SelectedValue = -1
        '
        'pcmbInteC032
        '
        Me.pcmbInteC032.AccessibleDescription = Nothing
        Me.pcmbInteC032.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC032, "pcmbInteC032")
        Me.pcmbInteC032.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC032.BackgroundImage = Nothing
        Me.pcmbInteC032.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC032.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC032.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC032.Font = Nothing
        Me.pcmbInteC032.FormattingEnabled = True
        Me.pcmbInteC032.Name = "pcmbInteC032"
        Me.pcmbInteC032.SelectedValue = -1
        '
        'lblInteB
        '
        Me.lblInteB.AccessibleDescription = Nothing
        Me.lblInteB.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteB, "lblInteB")
        Me.lblInteB.AutoEllipsis = True
        Me.lblInteB.Font = Nothing
        Me.lblInteB.Name = "lblInteB"
        '
        'pcmbInteC026
        '
        Me.pcmbInteC026.AccessibleDescription = Nothing
        Me.pcmbInteC026.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC026, "pcmbInteC026")
        Me.pcmbInteC026.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC026.BackgroundImage = Nothing
        Me.pcmbInteC026.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC026.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC026.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC026.Font = Nothing
        Me.pcmbInteC026.FormattingEnabled = True
        Me.pcmbInteC026.Name = "pcmbInteC026"
        Me.pcmbInteC026.SelectedValue = -1
        '
        'lblInteText2
        '
        Me.lblInteText2.AccessibleDescription = Nothing
        Me.lblInteText2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteText2, "lblInteText2")
        Me.lblInteText2.AutoEllipsis = True
        Me.lblInteText2.Font = Nothing
        Me.lblInteText2.Name = "lblInteText2"
        '
        'lblInteA
        '
        Me.lblInteA.AccessibleDescription = Nothing
        Me.lblInteA.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteA, "lblInteA")
        Me.lblInteA.AutoEllipsis = True
        Me.lblInteA.Font = Nothing
        Me.lblInteA.Name = "lblInteA"
        '
        'lblInteDescription
        '
        Me.lblInteDescription.AccessibleDescription = Nothing
        Me.lblInteDescription.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteDescription, "lblInteDescription")
        Me.lblInteDescription.AutoEllipsis = True
        Me.lblInteDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblInteDescription.Font = Nothing
        Me.lblInteDescription.Name = "lblInteDescription"
        '
        'pcmbInteC031
        '
        Me.pcmbInteC031.AccessibleDescription = Nothing
        Me.pcmbInteC031.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC031, "pcmbInteC031")
        Me.pcmbInteC031.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC031.BackgroundImage = Nothing
        Me.pcmbInteC031.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC031.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC031.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC031.Font = Nothing
        Me.pcmbInteC031.FormattingEnabled = True
        Me.pcmbInteC031.Name = "pcmbInteC031"
        Me.pcmbInteC031.SelectedValue = -1
        '
        'lblInteC026Name
        '
        Me.lblInteC026Name.AccessibleDescription = Nothing
        Me.lblInteC026Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteC026Name, "lblInteC026Name")
        Me.lblInteC026Name.AutoEllipsis = True
        Me.lblInteC026Name.Font = Nothing
        Me.lblInteC026Name.Name = "lblInteC026Name"
        '
        'lblInteC022Name
        '
        Me.lblInteC022Name.AccessibleDescription = Nothing
        Me.lblInteC022Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteC022Name, "lblInteC022Name")
        Me.lblInteC022Name.AutoEllipsis = True
        Me.lblInteC022Name.Font = Nothing
        Me.lblInteC022Name.Name = "lblInteC022Name"
        '
        'lblInteC021Name
        '
        Me.lblInteC021Name.AccessibleDescription = Nothing
        Me.lblInteC021Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteC021Name, "lblInteC021Name")
        Me.lblInteC021Name.AutoEllipsis = True
        Me.lblInteC021Name.Font = Nothing
        Me.lblInteC021Name.Name = "lblInteC021Name"
        '
        'tabPageAnalog
        '
        Me.tabPageAnalog.AccessibleDescription = Nothing
        Me.tabPageAnalog.AccessibleName = Nothing
        resources.ApplyResources(Me.tabPageAnalog, "tabPageAnalog")
        Me.tabPageAnalog.BackColor = System.Drawing.Color.Transparent
        Me.tabPageAnalog.BackgroundImage = Nothing
        Me.tabPageAnalog.Controls.Add(Me.pnlViewAnalog)
        Me.tabPageAnalog.Controls.Add(Me.pnlEditAnalog)
        Me.tabPageAnalog.Font = Nothing
        Me.tabPageAnalog.Name = "tabPageAnalog"
        Me.tabPageAnalog.UseVisualStyleBackColor = True
        '
        'pnlViewAnalog
        '
        Me.pnlViewAnalog.AccessibleDescription = Nothing
        Me.pnlViewAnalog.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlViewAnalog, "pnlViewAnalog")
        Me.pnlViewAnalog.BackColor = System.Drawing.Color.White
        Me.pnlViewAnalog.BackgroundImage = Nothing
        Me.pnlViewAnalog.Controls.Add(Me.nigAnalogGraph)
        Me.pnlViewAnalog.Controls.Add(Me.lblMotorGraphXCaption)
        Me.pnlViewAnalog.Controls.Add(Me.lblAccDccGraphYCaption)
        Me.pnlViewAnalog.Font = Nothing
        Me.pnlViewAnalog.Name = "pnlViewAnalog"
        '
        'nigAnalogGraph
        '
        Me.nigAnalogGraph.AccessibleDescription = Nothing
        Me.nigAnalogGraph.AccessibleName = Nothing
        resources.ApplyResources(Me.nigAnalogGraph, "nigAnalogGraph")
        Me.nigAnalogGraph.BackgroundImage = Nothing
        Me.nigAnalogGraph.Font = Nothing
        Me.nigAnalogGraph.InteractionMode = CType(0, NationalInstruments.UI.ComplexGraphInteractionModes)
        Me.nigAnalogGraph.Name = "nigAnalogGraph"
        Me.nigAnalogGraph.Plots.AddRange(New NationalInstruments.UI.ComplexPlot() {Me.nigAnaPlot, Me.nigAnaPlotMinus})
        Me.nigAnalogGraph.TabStop = False
        Me.nigAnalogGraph.XAxes.AddRange(New NationalInstruments.UI.ComplexXAxis() {Me.nigAnaXAxis})
        Me.nigAnalogGraph.YAxes.AddRange(New NationalInstruments.UI.ComplexYAxis() {Me.nigAnaYAxis})
        Me.nigAnalogGraph.ZoomAnimation = False
        '
        'nigAnaPlot
        '
        Me.nigAnaPlot.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.nigAnaPlot.LineWidth = 2
        Me.nigAnaPlot.XAxis = Me.nigAnaXAxis
        Me.nigAnaPlot.YAxis = Me.nigAnaYAxis
        '
        'nigAnaXAxis
        '
        Me.nigAnaXAxis.AutoSpacing = False
        Me.nigAnaXAxis.CaptionVisible = False
        Me.nigAnaXAxis.MajorDivisions.GridColor = System.Drawing.Color.DodgerBlue
        Me.nigAnaXAxis.MajorDivisions.GridLineStyle = NationalInstruments.UI.LineStyle.Dot
        Me.nigAnaXAxis.MajorDivisions.GridVisible = True
        Me.nigAnaXAxis.MajorDivisions.Interval = 20
        Me.nigAnaXAxis.MajorDivisions.LineWidth = 1.5!
        Me.nigAnaXAxis.MajorDivisions.TickLength = 4.0!
        Me.nigAnaXAxis.Mode = CType(0, NationalInstruments.UI.AxisMode)
        Me.nigAnaXAxis.OriginLineColor = System.Drawing.Color.DodgerBlue
        Me.nigAnaXAxis.OriginLineVisible = False
        Me.nigAnaXAxis.Range = New NationalInstruments.UI.Range(0.0R, 200.0R)
        '
        'nigAnaYAxis
        '
        Me.nigAnaYAxis.AutoSpacing = False
        Me.nigAnaYAxis.CaptionFont = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte), True)
        Me.nigAnaYAxis.CaptionVisible = False
        Me.nigAnaYAxis.MajorDivisions.GridColor = System.Drawing.Color.DodgerBlue
        Me.nigAnaYAxis.MajorDivisions.GridLineStyle = NationalInstruments.UI.LineStyle.Dot
        Me.nigAnaYAxis.MajorDivisions.GridVisible = True
        Me.nigAnaYAxis.MajorDivisions.Interval = 1
        Me.nigAnaYAxis.MajorDivisions.TickLength = 4.0!
        Me.nigAnaYAxis.Mode = CType(0, NationalInstruments.UI.AxisMode)
        Me.nigAnaYAxis.OriginLineColor = System.Drawing.Color.DodgerBlue
        Me.nigAnaYAxis.OriginLineVisible = False
        Me.nigAnaYAxis.Range = New NationalInstruments.UI.Range(0.0R, 10.0R)
        '
        'nigAnaPlotMinus
        '
        Me.nigAnaPlotMinus.LineColor = System.Drawing.Color.Cyan
        Me.nigAnaPlotMinus.LineWidth = 2
        Me.nigAnaPlotMinus.XAxis = Me.nigAnaXAxis
        Me.nigAnaPlotMinus.YAxis = Me.nigAnaYAxis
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
        'pnlEditAnalog
        '
        Me.pnlEditAnalog.AccessibleDescription = Nothing
        Me.pnlEditAnalog.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEditAnalog, "pnlEditAnalog")
        Me.pnlEditAnalog.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEditAnalog.BackgroundImage = Nothing
        Me.pnlEditAnalog.Controls.Add(Me.nudAnaC109)
        Me.pnlEditAnalog.Controls.Add(Me.nudAnaC106)
        Me.pnlEditAnalog.Controls.Add(Me.lblAnalogText1)
        Me.pnlEditAnalog.Controls.Add(Me.pcmbAnaC028)
        Me.pnlEditAnalog.Controls.Add(Me.lblAnalogText2)
        Me.pnlEditAnalog.Controls.Add(Me.lblAnaDescription)
        Me.pnlEditAnalog.Controls.Add(Me.lblAnalogText3)
        Me.pnlEditAnalog.Controls.Add(Me.lblAnaC109Name)
        Me.pnlEditAnalog.Controls.Add(Me.lblAnaC106Name)
        Me.pnlEditAnalog.Controls.Add(Me.lblAnaC109Unit)
        Me.pnlEditAnalog.Controls.Add(Me.lblAnaC028Name)
        Me.pnlEditAnalog.Controls.Add(Me.lblAnaC106Unit)
        Me.pnlEditAnalog.Font = Nothing
        Me.pnlEditAnalog.Name = "pnlEditAnalog"
        '
        'nudAnaC109
        '
        Me.nudAnaC109.AccessibleDescription = Nothing
        Me.nudAnaC109.AccessibleName = Nothing
        resources.ApplyResources(Me.nudAnaC109, "nudAnaC109")
        Me.nudAnaC109.ErrorColor = System.Drawing.Color.Gold
        Me.nudAnaC109.Font = Nothing
        Me.nudAnaC109.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudAnaC109.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudAnaC109.Name = "nudAnaC109"
        Me.nudAnaC109.PermissionValues = Nothing
        Me.nudAnaC109.ValueText = "0"
        '
        'nudAnaC106
        '
        Me.nudAnaC106.AccessibleDescription = Nothing
        Me.nudAnaC106.AccessibleName = Nothing
        resources.ApplyResources(Me.nudAnaC106, "nudAnaC106")
        Me.nudAnaC106.ErrorColor = System.Drawing.Color.Gold
        Me.nudAnaC106.Font = Nothing
        Me.nudAnaC106.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudAnaC106.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudAnaC106.Name = "nudAnaC106"
        Me.nudAnaC106.PermissionValues = Nothing
        Me.nudAnaC106.ValueText = "0"
        '
        'lblAnalogText1
        '
        Me.lblAnalogText1.AccessibleDescription = Nothing
        Me.lblAnalogText1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAnalogText1, "lblAnalogText1")
        Me.lblAnalogText1.AutoEllipsis = True
        Me.lblAnalogText1.Font = Nothing
        Me.lblAnalogText1.Name = "lblAnalogText1"
        '
        'pcmbAnaC028
        '
        Me.pcmbAnaC028.AccessibleDescription = Nothing
        Me.pcmbAnaC028.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbAnaC028, "pcmbAnaC028")
        Me.pcmbAnaC028.BackColor = System.Drawing.Color.Gold
        Me.pcmbAnaC028.BackgroundImage = Nothing
        Me.pcmbAnaC028.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbAnaC028.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbAnaC028.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbAnaC028.Font = Nothing
        Me.pcmbAnaC028.FormattingEnabled = True
        Me.pcmbAnaC028.Name = "pcmbAnaC028"
        Me.pcmbAnaC028.SelectedValue = -1
        '
        'lblAnalogText2
        '
        Me.lblAnalogText2.AccessibleDescription = Nothing
        Me.lblAnalogText2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAnalogText2, "lblAnalogText2")
        Me.lblAnalogText2.AutoEllipsis = True
        Me.lblAnalogText2.Font = Nothing
        Me.lblAnalogText2.Name = "lblAnalogText2"
        '
        'lblAnaDescription
        '
        Me.lblAnaDescription.AccessibleDescription = Nothing
        Me.lblAnaDescription.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAnaDescription, "lblAnaDescription")
        Me.lblAnaDescription.AutoEllipsis = True
        Me.lblAnaDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAnaDescription.Font = Nothing
        Me.lblAnaDescription.Name = "lblAnaDescription"
        '
        'lblAnalogText3
        '
        Me.lblAnalogText3.AccessibleDescription = Nothing
        Me.lblAnalogText3.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAnalogText3, "lblAnalogText3")
        Me.lblAnalogText3.AutoEllipsis = True
        Me.lblAnalogText3.Font = Nothing
        Me.lblAnalogText3.Name = "lblAnalogText3"
        '
        'lblAnaC109Name
        '
        Me.lblAnaC109Name.AccessibleDescription = Nothing
        Me.lblAnaC109Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAnaC109Name, "lblAnaC109Name")
        Me.lblAnaC109Name.AutoEllipsis = True
        Me.lblAnaC109Name.Font = Nothing
        Me.lblAnaC109Name.Name = "lblAnaC109Name"
        '
        'lblAnaC106Name
        '
        Me.lblAnaC106Name.AccessibleDescription = Nothing
        Me.lblAnaC106Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAnaC106Name, "lblAnaC106Name")
        Me.lblAnaC106Name.AutoEllipsis = True
        Me.lblAnaC106Name.Font = Nothing
        Me.lblAnaC106Name.Name = "lblAnaC106Name"
        '
        'lblAnaC109Unit
        '
        Me.lblAnaC109Unit.AccessibleDescription = Nothing
        Me.lblAnaC109Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAnaC109Unit, "lblAnaC109Unit")
        Me.lblAnaC109Unit.AutoEllipsis = True
        Me.lblAnaC109Unit.Font = Nothing
        Me.lblAnaC109Unit.Name = "lblAnaC109Unit"
        '
        'lblAnaC028Name
        '
        Me.lblAnaC028Name.AccessibleDescription = Nothing
        Me.lblAnaC028Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAnaC028Name, "lblAnaC028Name")
        Me.lblAnaC028Name.AutoEllipsis = True
        Me.lblAnaC028Name.Font = Nothing
        Me.lblAnaC028Name.Name = "lblAnaC028Name"
        '
        'lblAnaC106Unit
        '
        Me.lblAnaC106Unit.AccessibleDescription = Nothing
        Me.lblAnaC106Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAnaC106Unit, "lblAnaC106Unit")
        Me.lblAnaC106Unit.AutoEllipsis = True
        Me.lblAnaC106Unit.Font = Nothing
        Me.lblAnaC106Unit.Name = "lblAnaC106Unit"
        '
        'tabPagePulse
        '
        Me.tabPagePulse.AccessibleDescription = Nothing
        Me.tabPagePulse.AccessibleName = Nothing
        resources.ApplyResources(Me.tabPagePulse, "tabPagePulse")
        Me.tabPagePulse.BackColor = System.Drawing.Color.Transparent
        Me.tabPagePulse.BackgroundImage = Nothing
        Me.tabPagePulse.Controls.Add(Me.pnlViewPulse)
        Me.tabPagePulse.Controls.Add(Me.pnlEditPulse)
        Me.tabPagePulse.Font = Nothing
        Me.tabPagePulse.Name = "tabPagePulse"
        Me.tabPagePulse.UseVisualStyleBackColor = True
        '
        'pnlViewPulse
        '
        Me.pnlViewPulse.AccessibleDescription = Nothing
        Me.pnlViewPulse.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlViewPulse, "pnlViewPulse")
        Me.pnlViewPulse.BackColor = System.Drawing.Color.White
        Me.pnlViewPulse.BackgroundImage = Nothing
        Me.pnlViewPulse.Font = Nothing
        Me.pnlViewPulse.Name = "pnlViewPulse"
        '
        'pnlEditPulse
        '
        Me.pnlEditPulse.AccessibleDescription = Nothing
        Me.pnlEditPulse.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEditPulse, "pnlEditPulse")
        Me.pnlEditPulse.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEditPulse.BackgroundImage = Nothing
        Me.pnlEditPulse.Controls.Add(Me.nudPulseC047)
        Me.pnlEditPulse.Controls.Add(Me.nudPulseC030)
        Me.pnlEditPulse.Controls.Add(Me.nudPulseC105)
        Me.pnlEditPulse.Controls.Add(Me.lblPulseText1)
        Me.pnlEditPulse.Controls.Add(Me.pcmbPulseC027)
        Me.pnlEditPulse.Controls.Add(Me.lblPulseDescription)
        Me.pnlEditPulse.Controls.Add(Me.lblPulseText2)
        Me.pnlEditPulse.Controls.Add(Me.lblPulseText3)
        Me.pnlEditPulse.Controls.Add(Me.lblPulseText4)
        Me.pnlEditPulse.Controls.Add(Me.lblPulseC047Name)
        Me.pnlEditPulse.Controls.Add(Me.lblPulseC105Unit)
        Me.pnlEditPulse.Controls.Add(Me.lblPulseC030Name)
        Me.pnlEditPulse.Controls.Add(Me.lblPulseC030Unit)
        Me.pnlEditPulse.Controls.Add(Me.lblPulseC027Name)
        Me.pnlEditPulse.Controls.Add(Me.lblPulseC105Name)
        Me.pnlEditPulse.Controls.Add(Me.lblPulseC047Unit)
        Me.pnlEditPulse.Font = Nothing
        Me.pnlEditPulse.Name = "pnlEditPulse"
        '
        'nudPulseC047
        '
        Me.nudPulseC047.AccessibleDescription = Nothing
        Me.nudPulseC047.AccessibleName = Nothing
        resources.ApplyResources(Me.nudPulseC047, "nudPulseC047")
        Me.nudPulseC047.DecimalPlaces = 2
        Me.nudPulseC047.ErrorColor = System.Drawing.Color.Gold
        Me.nudPulseC047.Font = Nothing
        Me.nudPulseC047.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudPulseC047.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudPulseC047.Name = "nudPulseC047"
        Me.nudPulseC047.PermissionValues = Nothing
        Me.nudPulseC047.ValueText = "0.00"
        '
        'nudPulseC030
        '
        Me.nudPulseC030.AccessibleDescription = Nothing
        Me.nudPulseC030.AccessibleName = Nothing
        resources.ApplyResources(Me.nudPulseC030, "nudPulseC030")
        Me.nudPulseC030.DecimalPlaces = 1
        Me.nudPulseC030.ErrorColor = System.Drawing.Color.Gold
        Me.nudPulseC030.Font = Nothing
        Me.nudPulseC030.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudPulseC030.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudPulseC030.Name = "nudPulseC030"
        Me.nudPulseC030.PermissionValues = Nothing
        Me.nudPulseC030.ValueText = "0.0"
        '
        'nudPulseC105
        '
        Me.nudPulseC105.AccessibleDescription = Nothing
        Me.nudPulseC105.AccessibleName = Nothing
        resources.ApplyResources(Me.nudPulseC105, "nudPulseC105")
        Me.nudPulseC105.ErrorColor = System.Drawing.Color.Gold
        Me.nudPulseC105.Font = Nothing
        Me.nudPulseC105.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudPulseC105.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudPulseC105.Name = "nudPulseC105"
        Me.nudPulseC105.PermissionValues = Nothing
        Me.nudPulseC105.ValueText = "0"
        '
        'lblPulseText1
        '
        Me.lblPulseText1.AccessibleDescription = Nothing
        Me.lblPulseText1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblPulseText1, "lblPulseText1")
        Me.lblPulseText1.AutoEllipsis = True
        Me.lblPulseText1.Font = Nothing
        Me.lblPulseText1.Name = "lblPulseText1"
        '
        'pcmbPulseC027
        '
        Me.pcmbPulseC027.AccessibleDescription = Nothing
        Me.pcmbPulseC027.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbPulseC027, "pcmbPulseC027")
        Me.pcmbPulseC027.BackColor = System.Drawing.Color.Gold
        Me.pcmbPulseC027.BackgroundImage = Nothing
        Me.pcmbPulseC027.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbPulseC027.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbPulseC027.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbPulseC027.Font = Nothing
        Me.pcmbPulseC027.FormattingEnabled = True
        Me.pcmbPulseC027.Name = "pcmbPulseC027"
        Me.pcmbPulseC027.SelectedValue = -1
        '
        'lblPulseDescription
        '
        Me.lblPulseDescription.AccessibleDescription = Nothing
        Me.lblPulseDescription.AccessibleName = Nothing
        resources.ApplyResources(Me.lblPulseDescription, "lblPulseDescription")
        Me.lblPulseDescription.AutoEllipsis = True
        Me.lblPulseDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPulseDescription.Font = Nothing
        Me.lblPulseDescription.Name = "lblPulseDescription"
        '
        'lblPulseText2
        '
        Me.lblPulseText2.AccessibleDescription = Nothing
        Me.lblPulseText2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblPulseText2, "lblPulseText2")
        Me.lblPulseText2.AutoEllipsis = True
        Me.lblPulseText2.Font = Nothing
        Me.lblPulseText2.Name = "lblPulseText2"
        '
        'lblPulseText3
        '
        Me.lblPulseText3.AccessibleDescription = Nothing
        Me.lblPulseText3.AccessibleName = Nothing
        resources.ApplyResources(Me.lblPulseText3, "lblPulseText3")
        Me.lblPulseText3.AutoEllipsis = True
        Me.lblPulseText3.Font = Nothing
        Me.lblPulseText3.Name = "lblPulseText3"
        '
        'lblPulseText4
        '
        Me.lblPulseText4.AccessibleDescription = Nothing
        Me.lblPulseText4.AccessibleName = Nothing
        resources.ApplyResources(Me.lblPulseText4, "lblPulseText4")
        Me.lblPulseText4.AutoEllipsis = True
        Me.lblPulseText4.Font = Nothing
        Me.lblPulseText4.Name = "lblPulseText4"
        '
        'lblPulseC047Name
        '
        Me.lblPulseC047Name.AccessibleDescription = Nothing
        Me.lblPulseC047Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblPulseC047Name, "lblPulseC047Name")
        Me.lblPulseC047Name.AutoEllipsis = True
        Me.lblPulseC047Name.Font = Nothing
        Me.lblPulseC047Name.Name = "lblPulseC047Name"
        '
        'lblPulseC105Unit
        '
        Me.lblPulseC105Unit.AccessibleDescription = Nothing
        Me.lblPulseC105Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblPulseC105Unit, "lblPulseC105Unit")
        Me.lblPulseC105Unit.AutoEllipsis = True
        Me.lblPulseC105Unit.Font = Nothing
        Me.lblPulseC105Unit.Name = "lblPulseC105Unit"
        '
        'lblPulseC030Name
        '
        Me.lblPulseC030Name.AccessibleDescription = Nothing
        Me.lblPulseC030Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblPulseC030Name, "lblPulseC030Name")
        Me.lblPulseC030Name.AutoEllipsis = True
        Me.lblPulseC030Name.Font = Nothing
        Me.lblPulseC030Name.Name = "lblPulseC030Name"
        '
        'lblPulseC030Unit
        '
        Me.lblPulseC030Unit.AccessibleDescription = Nothing
        Me.lblPulseC030Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblPulseC030Unit, "lblPulseC030Unit")
        Me.lblPulseC030Unit.AutoEllipsis = True
        Me.lblPulseC030Unit.Font = Nothing
        Me.lblPulseC030Unit.Name = "lblPulseC030Unit"
        '
        'lblPulseC027Name
        '
        Me.lblPulseC027Name.AccessibleDescription = Nothing
        Me.lblPulseC027Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblPulseC027Name, "lblPulseC027Name")
        Me.lblPulseC027Name.AutoEllipsis = True
        Me.lblPulseC027Name.Font = Nothing
        Me.lblPulseC027Name.Name = "lblPulseC027Name"
        '
        'lblPulseC105Name
        '
        Me.lblPulseC105Name.AccessibleDescription = Nothing
        Me.lblPulseC105Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblPulseC105Name, "lblPulseC105Name")
        Me.lblPulseC105Name.AutoEllipsis = True
        Me.lblPulseC105Name.Font = Nothing
        Me.lblPulseC105Name.Name = "lblPulseC105Name"
        '
        'lblPulseC047Unit
        '
        Me.lblPulseC047Unit.AccessibleDescription = Nothing
        Me.lblPulseC047Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblPulseC047Unit, "lblPulseC047Unit")
        Me.lblPulseC047Unit.AutoEllipsis = True
        Me.lblPulseC047Unit.Font = Nothing
        Me.lblPulseC047Unit.Name = "lblPulseC047Unit"
        '
        'OutputSignal
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.tabOutputSignal)
        Me.Font = Nothing
        Me.Name = "OutputSignal"
        Me.tabOutputSignal.ResumeLayout(False)
        Me.tabPageIntelligentOut.ResumeLayout(False)
        Me.pnlViewIntelligent.ResumeLayout(False)
        Me.pnlEditIntelligent.ResumeLayout(False)
        Me.tabPageAnalog.ResumeLayout(False)
        Me.pnlViewAnalog.ResumeLayout(False)
        CType(Me.nigAnalogGraph, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEditAnalog.ResumeLayout(False)
        CType(Me.nudAnaC109, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudAnaC106, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPagePulse.ResumeLayout(False)
        Me.pnlEditPulse.ResumeLayout(False)
        CType(Me.nudPulseC047, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPulseC030, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPulseC105, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabOutputSignal As System.Windows.Forms.TabControl
    Friend WithEvents tabPageIntelligentOut As System.Windows.Forms.TabPage
    Friend WithEvents pnlEditIntelligent As System.Windows.Forms.Panel
    Friend WithEvents pnlViewIntelligent As System.Windows.Forms.Panel
    Friend WithEvents lblInteText1 As System.Windows.Forms.Label
    Friend WithEvents lblInteText2 As System.Windows.Forms.Label
    Friend WithEvents lblInteA As System.Windows.Forms.Label
    Friend WithEvents lblInteB As System.Windows.Forms.Label
    Friend WithEvents lblInteDescription As System.Windows.Forms.Label
    Friend WithEvents lblInteC021Name As System.Windows.Forms.Label
    Friend WithEvents lblInteC022Name As System.Windows.Forms.Label
    Friend WithEvents lblInteC026Name As System.Windows.Forms.Label
    Friend WithEvents pcmbInteC026 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents pcmbInteC036 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents pcmbInteC021 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents pcmbInteC031 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents pcmbInteC022 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents pcmbInteC032 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents lblInteViewTitle1 As System.Windows.Forms.Label
    Friend WithEvents lblInteViewTitle2 As System.Windows.Forms.Label
    Friend WithEvents trmInteViewAL0 As System.Windows.Forms.Label
    Friend WithEvents trmInteViewAL1 As System.Windows.Forms.Label
    Friend WithEvents trmInteViewAL2 As System.Windows.Forms.Label
    Friend WithEvents trmInteViewAM As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteViewL As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteViewOI As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteViewO As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteViewN As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteViewEA As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteViewEO As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteView21 As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteView22 As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteVieCM2 As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteViewSP As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents tabPageAnalog As System.Windows.Forms.TabPage
    Friend WithEvents pnlEditAnalog As System.Windows.Forms.Panel
    Friend WithEvents pnlViewAnalog As System.Windows.Forms.Panel
    Friend WithEvents lblAnalogText1 As System.Windows.Forms.Label
    Friend WithEvents lblAnaC109Name As System.Windows.Forms.Label
    Friend WithEvents pcmbAnaC028 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents lblAnalogText2 As System.Windows.Forms.Label
    Friend WithEvents lblAnaC106Name As System.Windows.Forms.Label
    Friend WithEvents lblAnaC109Unit As System.Windows.Forms.Label
    Friend WithEvents lblAnaDescription As System.Windows.Forms.Label
    Friend WithEvents lblAnalogText3 As System.Windows.Forms.Label
    Friend WithEvents lblAnaC028Name As System.Windows.Forms.Label
    Friend WithEvents lblAnaC106Unit As System.Windows.Forms.Label
    Friend WithEvents nudAnaC109 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents nudAnaC106 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents tabPagePulse As System.Windows.Forms.TabPage
    Friend WithEvents pnlEditPulse As System.Windows.Forms.Panel
    Friend WithEvents pnlViewPulse As System.Windows.Forms.Panel
    Friend WithEvents lblPulseText1 As System.Windows.Forms.Label
    Friend WithEvents pcmbPulseC027 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents lblPulseDescription As System.Windows.Forms.Label
    Friend WithEvents lblPulseText2 As System.Windows.Forms.Label
    Friend WithEvents lblPulseC047Name As System.Windows.Forms.Label
    Friend WithEvents lblPulseC105Unit As System.Windows.Forms.Label
    Friend WithEvents lblPulseText3 As System.Windows.Forms.Label
    Friend WithEvents lblPulseC030Name As System.Windows.Forms.Label
    Friend WithEvents lblPulseText4 As System.Windows.Forms.Label
    Friend WithEvents lblPulseC030Unit As System.Windows.Forms.Label
    Friend WithEvents lblPulseC027Name As System.Windows.Forms.Label
    Friend WithEvents lblPulseC105Name As System.Windows.Forms.Label
    Friend WithEvents lblPulseC047Unit As System.Windows.Forms.Label
    Friend WithEvents nudPulseC105 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents nudPulseC047 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents nudPulseC030 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents nigAnalogGraph As NationalInstruments.UI.WindowsForms.ComplexGraph
    Friend WithEvents nigAnaPlot As NationalInstruments.UI.ComplexPlot
    Friend WithEvents nigAnaXAxis As NationalInstruments.UI.ComplexXAxis
    Friend WithEvents nigAnaYAxis As NationalInstruments.UI.ComplexYAxis
    Friend WithEvents lblMotorGraphXCaption As System.Windows.Forms.Label
    Friend WithEvents lblAccDccGraphYCaption As Draviria.Inverter.Wizard.Controls.RotateLabel
    Friend WithEvents lblInteView26 As System.Windows.Forms.Label
    Friend WithEvents nigAnaPlotMinus As NationalInstruments.UI.ComplexPlot
End Class
End Namespace
