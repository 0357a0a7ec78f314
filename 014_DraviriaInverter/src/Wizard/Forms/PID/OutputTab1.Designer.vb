Namespace Wizard.Forms.PID
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Runtime.InteropServices.ComVisible(False)> _
Partial Class OutputTab1
    Inherits Draviria.Inverter.Wizard.Forms.BaseEditControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OutputTab1))
        Me.pnlEdit = New System.Windows.Forms.Panel
        Me.pnlOD = New System.Windows.Forms.Panel
        Me.cmbOD = New System.Windows.Forms.ComboBox
        Me.lblC044Unit = New System.Windows.Forms.Label
        Me.nudC044 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblC044Name = New System.Windows.Forms.Label
        Me.lblOD = New System.Windows.Forms.Label
        Me.pnlFBV = New System.Windows.Forms.Panel
        Me.cmbFBV = New System.Windows.Forms.ComboBox
        Me.lblC052Unit = New System.Windows.Forms.Label
        Me.nudC053 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.nudC052 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblC053Unit = New System.Windows.Forms.Label
        Me.lblFBV = New System.Windows.Forms.Label
        Me.lblC053Name = New System.Windows.Forms.Label
        Me.lblC052Name = New System.Windows.Forms.Label
        Me.lblMsg1 = New System.Windows.Forms.Label
        Me.lblMsg2 = New System.Windows.Forms.Label
        Me.lblMsg3 = New System.Windows.Forms.Label
        Me.chkOD = New System.Windows.Forms.CheckBox
        Me.chkFBV = New System.Windows.Forms.CheckBox
        Me.pnlView = New System.Windows.Forms.Panel
        Me.ctlTerminal11 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.ctlTerminal12 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.ctlTerminalCM2 = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.ctlTerminalAM = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.ctlTerminalL = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.ctlTerminalOI = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.ctlTerminalO = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.ctlTerminalH = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.ctlTerminalEA = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.ctlTerminalEO = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.ctlTerminalSP = New Draviria.Inverter.Wizard.Controls.Terminal
        Me.lblView1 = New System.Windows.Forms.Label
        Me.lblView2 = New System.Windows.Forms.Label
        Me.lblViewAL2 = New System.Windows.Forms.Label
        Me.lblViewAL = New System.Windows.Forms.Label
        Me.lblViewAL1 = New System.Windows.Forms.Label
        Me.lblViewAL0 = New System.Windows.Forms.Label
        Me.pnlEdit.SuspendLayout()
        Me.pnlOD.SuspendLayout()
        CType(Me.nudC044, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFBV.SuspendLayout()
        CType(Me.nudC053, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudC052, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlView.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.AccessibleDescription = Nothing
        Me.pnlEdit.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEdit, "pnlEdit")
        Me.pnlEdit.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEdit.BackgroundImage = Nothing
        Me.pnlEdit.Controls.Add(Me.pnlOD)
        Me.pnlEdit.Controls.Add(Me.pnlFBV)
        Me.pnlEdit.Controls.Add(Me.lblMsg1)
        Me.pnlEdit.Controls.Add(Me.lblMsg2)
        Me.pnlEdit.Controls.Add(Me.lblMsg3)
        Me.pnlEdit.Controls.Add(Me.chkOD)
        Me.pnlEdit.Controls.Add(Me.chkFBV)
        Me.pnlEdit.Font = Nothing
        Me.pnlEdit.Name = "pnlEdit"
        '
        'pnlOD
        '
        Me.pnlOD.AccessibleDescription = Nothing
        Me.pnlOD.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlOD, "pnlOD")
        Me.pnlOD.BackgroundImage = Nothing
        Me.pnlOD.Controls.Add(Me.cmbOD)
        Me.pnlOD.Controls.Add(Me.lblC044Unit)
        Me.pnlOD.Controls.Add(Me.nudC044)
        Me.pnlOD.Controls.Add(Me.lblC044Name)
        Me.pnlOD.Controls.Add(Me.lblOD)
        Me.pnlOD.Font = Nothing
        Me.pnlOD.Name = "pnlOD"
        '
        'cmbOD
        '
        Me.cmbOD.AccessibleDescription = Nothing
        Me.cmbOD.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbOD, "cmbOD")
        Me.cmbOD.BackgroundImage = Nothing
        Me.cmbOD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOD.Font = Nothing
        Me.cmbOD.FormattingEnabled = True
        Me.cmbOD.Name = "cmbOD"
        '
        'lblC044Unit
        '
        Me.lblC044Unit.AccessibleDescription = Nothing
        Me.lblC044Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblC044Unit, "lblC044Unit")
        Me.lblC044Unit.AutoEllipsis = True
        Me.lblC044Unit.Font = Nothing
        Me.lblC044Unit.Name = "lblC044Unit"
        '
        'nudC044
        '
        Me.nudC044.AccessibleDescription = Nothing
        Me.nudC044.AccessibleName = Nothing
        resources.ApplyResources(Me.nudC044, "nudC044")
        Me.nudC044.DecimalPlaces = 1
        Me.nudC044.ErrorColor = System.Drawing.Color.Empty
        Me.nudC044.Font = Nothing
        Me.nudC044.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudC044.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudC044.Name = "nudC044"
        Me.nudC044.PermissionValues = Nothing
        Me.nudC044.ValueText = "0.0"
        '
        'lblC044Name
        '
        Me.lblC044Name.AccessibleDescription = Nothing
        Me.lblC044Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblC044Name, "lblC044Name")
        Me.lblC044Name.AutoEllipsis = True
        Me.lblC044Name.Font = Nothing
        Me.lblC044Name.Name = "lblC044Name"
        Me.lblC044Name.UseMnemonic = False
        '
        'lblOD
        '
        Me.lblOD.AccessibleDescription = Nothing
        Me.lblOD.AccessibleName = Nothing
        resources.ApplyResources(Me.lblOD, "lblOD")
        Me.lblOD.AutoEllipsis = True
        Me.lblOD.Font = Nothing
        Me.lblOD.Name = "lblOD"
        '
        'pnlFBV
        '
        Me.pnlFBV.AccessibleDescription = Nothing
        Me.pnlFBV.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlFBV, "pnlFBV")
        Me.pnlFBV.BackgroundImage = Nothing
        Me.pnlFBV.Controls.Add(Me.cmbFBV)
        Me.pnlFBV.Controls.Add(Me.lblC052Unit)
        Me.pnlFBV.Controls.Add(Me.nudC053)
        Me.pnlFBV.Controls.Add(Me.nudC052)
        Me.pnlFBV.Controls.Add(Me.lblC053Unit)
        Me.pnlFBV.Controls.Add(Me.lblFBV)
        Me.pnlFBV.Controls.Add(Me.lblC053Name)
        Me.pnlFBV.Controls.Add(Me.lblC052Name)
        Me.pnlFBV.Font = Nothing
        Me.pnlFBV.Name = "pnlFBV"
        '
        'cmbFBV
        '
        Me.cmbFBV.AccessibleDescription = Nothing
        Me.cmbFBV.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbFBV, "cmbFBV")
        Me.cmbFBV.BackgroundImage = Nothing
        Me.cmbFBV.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFBV.Font = Nothing
        Me.cmbFBV.FormattingEnabled = True
        Me.cmbFBV.Name = "cmbFBV"
        '
        'lblC052Unit
        '
        Me.lblC052Unit.AccessibleDescription = Nothing
        Me.lblC052Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblC052Unit, "lblC052Unit")
        Me.lblC052Unit.AutoEllipsis = True
        Me.lblC052Unit.Font = Nothing
        Me.lblC052Unit.Name = "lblC052Unit"
        '
        'nudC053
        '
        Me.nudC053.AccessibleDescription = Nothing
        Me.nudC053.AccessibleName = Nothing
        resources.ApplyResources(Me.nudC053, "nudC053")
        Me.nudC053.DecimalPlaces = 1
        Me.nudC053.ErrorColor = System.Drawing.Color.Empty
        Me.nudC053.Font = Nothing
        Me.nudC053.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudC053.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudC053.Name = "nudC053"
        Me.nudC053.PermissionValues = Nothing
        Me.nudC053.ValueText = "0.0"
        '
        'nudC052
        '
        Me.nudC052.AccessibleDescription = Nothing
        Me.nudC052.AccessibleName = Nothing
        resources.ApplyResources(Me.nudC052, "nudC052")
        Me.nudC052.DecimalPlaces = 1
        Me.nudC052.ErrorColor = System.Drawing.Color.Empty
        Me.nudC052.Font = Nothing
        Me.nudC052.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudC052.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudC052.Name = "nudC052"
        Me.nudC052.PermissionValues = Nothing
        Me.nudC052.ValueText = "0.0"
        '
        'lblC053Unit
        '
        Me.lblC053Unit.AccessibleDescription = Nothing
        Me.lblC053Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblC053Unit, "lblC053Unit")
        Me.lblC053Unit.AutoEllipsis = True
        Me.lblC053Unit.Font = Nothing
        Me.lblC053Unit.Name = "lblC053Unit"
        '
        'lblFBV
        '
        Me.lblFBV.AccessibleDescription = Nothing
        Me.lblFBV.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFBV, "lblFBV")
        Me.lblFBV.AutoEllipsis = True
        Me.lblFBV.Font = Nothing
        Me.lblFBV.Name = "lblFBV"
        '
        'lblC053Name
        '
        Me.lblC053Name.AccessibleDescription = Nothing
        Me.lblC053Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblC053Name, "lblC053Name")
        Me.lblC053Name.AutoEllipsis = True
        Me.lblC053Name.Font = Nothing
        Me.lblC053Name.Name = "lblC053Name"
        Me.lblC053Name.UseMnemonic = False
        '
        'lblC052Name
        '
        Me.lblC052Name.AccessibleDescription = Nothing
        Me.lblC052Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblC052Name, "lblC052Name")
        Me.lblC052Name.AutoEllipsis = True
        Me.lblC052Name.Font = Nothing
        Me.lblC052Name.Name = "lblC052Name"
        Me.lblC052Name.UseMnemonic = False
        '
        'lblMsg1
        '
        Me.lblMsg1.AccessibleDescription = Nothing
        Me.lblMsg1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsg1, "lblMsg1")
        Me.lblMsg1.AutoEllipsis = True
        Me.lblMsg1.Font = Nothing
        Me.lblMsg1.Name = "lblMsg1"
        '
        'lblMsg2
        '
        Me.lblMsg2.AccessibleDescription = Nothing
        Me.lblMsg2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsg2, "lblMsg2")
        Me.lblMsg2.AutoEllipsis = True
        Me.lblMsg2.Font = Nothing
        Me.lblMsg2.Name = "lblMsg2"
        '
        'lblMsg3
        '
        Me.lblMsg3.AccessibleDescription = Nothing
        Me.lblMsg3.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsg3, "lblMsg3")
        Me.lblMsg3.AutoEllipsis = True
        Me.lblMsg3.Font = Nothing
        Me.lblMsg3.Name = "lblMsg3"
        '
        'chkOD
        '
        Me.chkOD.AccessibleDescription = Nothing
        Me.chkOD.AccessibleName = Nothing
        resources.ApplyResources(Me.chkOD, "chkOD")
        Me.chkOD.BackgroundImage = Nothing
        Me.chkOD.Font = Nothing
        Me.chkOD.Name = "chkOD"
        Me.chkOD.UseVisualStyleBackColor = True
        '
        'chkFBV
        '
        Me.chkFBV.AccessibleDescription = Nothing
        Me.chkFBV.AccessibleName = Nothing
        resources.ApplyResources(Me.chkFBV, "chkFBV")
        Me.chkFBV.BackgroundImage = Nothing
        Me.chkFBV.Font = Nothing
        Me.chkFBV.Name = "chkFBV"
        Me.chkFBV.UseVisualStyleBackColor = True
        '
        'pnlView
        '
        Me.pnlView.AccessibleDescription = Nothing
        Me.pnlView.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlView, "pnlView")
        Me.pnlView.BackColor = System.Drawing.Color.White
        Me.pnlView.BackgroundImage = Nothing
        Me.pnlView.Controls.Add(Me.ctlTerminal11)
        Me.pnlView.Controls.Add(Me.ctlTerminal12)
        Me.pnlView.Controls.Add(Me.ctlTerminalCM2)
        Me.pnlView.Controls.Add(Me.ctlTerminalAM)
        Me.pnlView.Controls.Add(Me.ctlTerminalL)
        Me.pnlView.Controls.Add(Me.ctlTerminalOI)
        Me.pnlView.Controls.Add(Me.ctlTerminalO)
        Me.pnlView.Controls.Add(Me.ctlTerminalH)
        Me.pnlView.Controls.Add(Me.ctlTerminalEA)
        Me.pnlView.Controls.Add(Me.ctlTerminalEO)
        Me.pnlView.Controls.Add(Me.ctlTerminalSP)
        Me.pnlView.Controls.Add(Me.lblView1)
        Me.pnlView.Controls.Add(Me.lblView2)
        Me.pnlView.Controls.Add(Me.lblViewAL2)
        Me.pnlView.Controls.Add(Me.lblViewAL)
        Me.pnlView.Controls.Add(Me.lblViewAL1)
        Me.pnlView.Controls.Add(Me.lblViewAL0)
        Me.pnlView.Font = Nothing
        Me.pnlView.Name = "pnlView"
        '
        'ctlTerminal11
        '
        Me.ctlTerminal11.AccessibleDescription = Nothing
        Me.ctlTerminal11.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminal11, "ctlTerminal11")
        Me.ctlTerminal11.BackColor = System.Drawing.Color.White
        Me.ctlTerminal11.BackgroundImage = Nothing
        Me.ctlTerminal11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminal11.Font = Nothing
        Me.ctlTerminal11.Name = "ctlTerminal11"
        Me.ctlTerminal11.NoText = "11/EDM"
        Me.ctlTerminal11.TabStop = False
        '
        'ctlTerminal12
        '
        Me.ctlTerminal12.AccessibleDescription = Nothing
        Me.ctlTerminal12.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminal12, "ctlTerminal12")
        Me.ctlTerminal12.BackColor = System.Drawing.Color.White
        Me.ctlTerminal12.BackgroundImage = Nothing
        Me.ctlTerminal12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminal12.Font = Nothing
        Me.ctlTerminal12.Name = "ctlTerminal12"
        Me.ctlTerminal12.NoText = "12"
        Me.ctlTerminal12.TabStop = False
        '
        'ctlTerminalCM2
        '
        Me.ctlTerminalCM2.AccessibleDescription = Nothing
        Me.ctlTerminalCM2.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminalCM2, "ctlTerminalCM2")
        Me.ctlTerminalCM2.BackColor = System.Drawing.Color.LightGray
        Me.ctlTerminalCM2.BackgroundImage = Nothing
        Me.ctlTerminalCM2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminalCM2.Font = Nothing
        Me.ctlTerminalCM2.Name = "ctlTerminalCM2"
        Me.ctlTerminalCM2.NoText = "CM2"
        Me.ctlTerminalCM2.TabStop = False
        '
        'ctlTerminalAM
        '
        Me.ctlTerminalAM.AccessibleDescription = Nothing
        Me.ctlTerminalAM.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminalAM, "ctlTerminalAM")
        Me.ctlTerminalAM.BackColor = System.Drawing.Color.LightGray
        Me.ctlTerminalAM.BackgroundImage = Nothing
        Me.ctlTerminalAM.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminalAM.Font = Nothing
        Me.ctlTerminalAM.Name = "ctlTerminalAM"
        Me.ctlTerminalAM.NoText = "AM"
        Me.ctlTerminalAM.TabStop = False
        '
        'ctlTerminalL
        '
        Me.ctlTerminalL.AccessibleDescription = Nothing
        Me.ctlTerminalL.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminalL, "ctlTerminalL")
        Me.ctlTerminalL.BackColor = System.Drawing.Color.LightGray
        Me.ctlTerminalL.BackgroundImage = Nothing
        Me.ctlTerminalL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminalL.Font = Nothing
        Me.ctlTerminalL.Name = "ctlTerminalL"
        Me.ctlTerminalL.NoText = "L"
        Me.ctlTerminalL.TabStop = False
        '
        'ctlTerminalOI
        '
        Me.ctlTerminalOI.AccessibleDescription = Nothing
        Me.ctlTerminalOI.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminalOI, "ctlTerminalOI")
        Me.ctlTerminalOI.BackColor = System.Drawing.Color.LightGray
        Me.ctlTerminalOI.BackgroundImage = Nothing
        Me.ctlTerminalOI.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminalOI.Font = Nothing
        Me.ctlTerminalOI.Name = "ctlTerminalOI"
        Me.ctlTerminalOI.NoText = "OI"
        Me.ctlTerminalOI.TabStop = False
        '
        'ctlTerminalO
        '
        Me.ctlTerminalO.AccessibleDescription = Nothing
        Me.ctlTerminalO.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminalO, "ctlTerminalO")
        Me.ctlTerminalO.BackColor = System.Drawing.Color.LightGray
        Me.ctlTerminalO.BackgroundImage = Nothing
        Me.ctlTerminalO.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminalO.Font = Nothing
        Me.ctlTerminalO.Name = "ctlTerminalO"
        Me.ctlTerminalO.NoText = "O"
        Me.ctlTerminalO.TabStop = False
        '
        'ctlTerminalH
        '
        Me.ctlTerminalH.AccessibleDescription = Nothing
        Me.ctlTerminalH.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminalH, "ctlTerminalH")
        Me.ctlTerminalH.BackColor = System.Drawing.Color.LightGray
        Me.ctlTerminalH.BackgroundImage = Nothing
        Me.ctlTerminalH.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminalH.Font = Nothing
        Me.ctlTerminalH.Name = "ctlTerminalH"
        Me.ctlTerminalH.NoText = "H"
        Me.ctlTerminalH.TabStop = False
        '
        'ctlTerminalEA
        '
        Me.ctlTerminalEA.AccessibleDescription = Nothing
        Me.ctlTerminalEA.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminalEA, "ctlTerminalEA")
        Me.ctlTerminalEA.BackColor = System.Drawing.Color.LightGray
        Me.ctlTerminalEA.BackgroundImage = Nothing
        Me.ctlTerminalEA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminalEA.Font = Nothing
        Me.ctlTerminalEA.Name = "ctlTerminalEA"
        Me.ctlTerminalEA.NoText = "EA"
        Me.ctlTerminalEA.TabStop = False
        '
        'ctlTerminalEO
        '
        Me.ctlTerminalEO.AccessibleDescription = Nothing
        Me.ctlTerminalEO.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminalEO, "ctlTerminalEO")
        Me.ctlTerminalEO.BackColor = System.Drawing.Color.LightGray
        Me.ctlTerminalEO.BackgroundImage = Nothing
        Me.ctlTerminalEO.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminalEO.Font = Nothing
        Me.ctlTerminalEO.Name = "ctlTerminalEO"
        Me.ctlTerminalEO.NoText = "EO"
        Me.ctlTerminalEO.TabStop = False
        '
        'ctlTerminalSP
        '
        Me.ctlTerminalSP.AccessibleDescription = Nothing
        Me.ctlTerminalSP.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminalSP, "ctlTerminalSP")
        Me.ctlTerminalSP.BackColor = System.Drawing.Color.LightGray
        Me.ctlTerminalSP.BackgroundImage = Nothing
        Me.ctlTerminalSP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminalSP.Font = Nothing
        Me.ctlTerminalSP.Name = "ctlTerminalSP"
        Me.ctlTerminalSP.NoText = "SP"
        Me.ctlTerminalSP.TabStop = False
        '
        'lblView1
        '
        Me.lblView1.AccessibleDescription = Nothing
        Me.lblView1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblView1, "lblView1")
        Me.lblView1.AutoEllipsis = True
        Me.lblView1.Font = Nothing
        Me.lblView1.Name = "lblView1"
        '
        'lblView2
        '
        Me.lblView2.AccessibleDescription = Nothing
        Me.lblView2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblView2, "lblView2")
        Me.lblView2.AutoEllipsis = True
        Me.lblView2.Font = Nothing
        Me.lblView2.Name = "lblView2"
        '
        'lblViewAL2
        '
        Me.lblViewAL2.AccessibleDescription = Nothing
        Me.lblViewAL2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewAL2, "lblViewAL2")
        Me.lblViewAL2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblViewAL2.Font = Nothing
        Me.lblViewAL2.Name = "lblViewAL2"
        '
        'lblViewAL
        '
        Me.lblViewAL.AccessibleDescription = Nothing
        Me.lblViewAL.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewAL, "lblViewAL")
        Me.lblViewAL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblViewAL.Font = Nothing
        Me.lblViewAL.Name = "lblViewAL"
        '
        'lblViewAL1
        '
        Me.lblViewAL1.AccessibleDescription = Nothing
        Me.lblViewAL1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewAL1, "lblViewAL1")
        Me.lblViewAL1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblViewAL1.Font = Nothing
        Me.lblViewAL1.Name = "lblViewAL1"
        '
        'lblViewAL0
        '
        Me.lblViewAL0.AccessibleDescription = Nothing
        Me.lblViewAL0.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewAL0, "lblViewAL0")
        Me.lblViewAL0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblViewAL0.Font = Nothing
        Me.lblViewAL0.Name = "lblViewAL0"
        '
        'OutputTab1
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.pnlView)
        Me.Controls.Add(Me.pnlEdit)
        Me.Font = Nothing
        Me.Name = "OutputTab1"
        Me.pnlEdit.ResumeLayout(False)
        Me.pnlEdit.PerformLayout()
        Me.pnlOD.ResumeLayout(False)
        Me.pnlOD.PerformLayout()
        CType(Me.nudC044, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFBV.ResumeLayout(False)
        Me.pnlFBV.PerformLayout()
        CType(Me.nudC053, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudC052, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlView.ResumeLayout(False)
        Me.pnlView.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlEdit As System.Windows.Forms.Panel
    Friend WithEvents pnlOD As System.Windows.Forms.Panel
    Friend WithEvents lblC044Name As System.Windows.Forms.Label
    Friend WithEvents lblOD As System.Windows.Forms.Label
    Friend WithEvents lblC044Unit As System.Windows.Forms.Label
    Friend WithEvents nudC044 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents pnlFBV As System.Windows.Forms.Panel
    Friend WithEvents lblFBV As System.Windows.Forms.Label
    Friend WithEvents lblC053Name As System.Windows.Forms.Label
    Friend WithEvents lblC052Unit As System.Windows.Forms.Label
    Friend WithEvents nudC053 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents lblC052Name As System.Windows.Forms.Label
    Friend WithEvents nudC052 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents lblC053Unit As System.Windows.Forms.Label
    Friend WithEvents lblMsg1 As System.Windows.Forms.Label
    Friend WithEvents chkOD As System.Windows.Forms.CheckBox
    Friend WithEvents lblMsg2 As System.Windows.Forms.Label
    Friend WithEvents lblMsg3 As System.Windows.Forms.Label
    Friend WithEvents chkFBV As System.Windows.Forms.CheckBox
    Friend WithEvents pnlView As System.Windows.Forms.Panel
    Friend WithEvents lblView1 As System.Windows.Forms.Label
    Friend WithEvents lblView2 As System.Windows.Forms.Label
    Friend WithEvents lblViewAL2 As System.Windows.Forms.Label
    Friend WithEvents lblViewAL As System.Windows.Forms.Label
    Friend WithEvents lblViewAL1 As System.Windows.Forms.Label
    Friend WithEvents lblViewAL0 As System.Windows.Forms.Label
    Friend WithEvents ctlTerminal11 As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents ctlTerminal12 As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents ctlTerminalCM2 As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents ctlTerminalAM As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents ctlTerminalL As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents ctlTerminalOI As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents ctlTerminalO As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents ctlTerminalH As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents ctlTerminalEA As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents ctlTerminalEO As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents ctlTerminalSP As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents cmbFBV As System.Windows.Forms.ComboBox
    Friend WithEvents cmbOD As System.Windows.Forms.ComboBox

End Class
End Namespace
