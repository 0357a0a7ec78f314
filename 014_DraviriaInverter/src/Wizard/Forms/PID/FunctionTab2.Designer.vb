Imports Draviria.Inverter.Wizard.Controls
Namespace Wizard.Forms.PID
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FunctionTab2
    Inherits BaseEditControl

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FunctionTab2))
        Me.pnlEdit = New System.Windows.Forms.Panel
        Me.cmbb091 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.nudA157 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.nudA156 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblMsg1 = New System.Windows.Forms.Label
        Me.lblA157Unit = New System.Windows.Forms.Label
        Me.lblb091Name = New System.Windows.Forms.Label
        Me.lblA156Name = New System.Windows.Forms.Label
        Me.lblA156Unit = New System.Windows.Forms.Label
        Me.lblMsg2 = New System.Windows.Forms.Label
        Me.lblA157Name = New System.Windows.Forms.Label
        Me.pnlView = New System.Windows.Forms.Panel
        Me.pnlEdit.SuspendLayout()
        CType(Me.nudA157, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudA156, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.AccessibleDescription = Nothing
        Me.pnlEdit.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEdit, "pnlEdit")
        Me.pnlEdit.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEdit.BackgroundImage = Nothing
        Me.pnlEdit.Controls.Add(Me.cmbb091)
        Me.pnlEdit.Controls.Add(Me.nudA157)
        Me.pnlEdit.Controls.Add(Me.nudA156)
        Me.pnlEdit.Controls.Add(Me.lblMsg1)
        Me.pnlEdit.Controls.Add(Me.lblA157Unit)
        Me.pnlEdit.Controls.Add(Me.lblb091Name)
        Me.pnlEdit.Controls.Add(Me.lblA156Name)
        Me.pnlEdit.Controls.Add(Me.lblA156Unit)
        Me.pnlEdit.Controls.Add(Me.lblMsg2)
        Me.pnlEdit.Controls.Add(Me.lblA157Name)
        Me.pnlEdit.Font = Nothing
        Me.pnlEdit.Name = "pnlEdit"
        '
        'cmbb091
        '
        Me.cmbb091.AccessibleDescription = Nothing
        Me.cmbb091.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbb091, "cmbb091")
        Me.cmbb091.BackColor = System.Drawing.Color.Gold
        Me.cmbb091.BackgroundImage = Nothing
        Me.cmbb091.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbb091.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbb091.ErrorColor = System.Drawing.Color.Gold
        Me.cmbb091.Font = Nothing
        Me.cmbb091.FormattingEnabled = True
        Me.cmbb091.Name = "cmbb091"
        Me.cmbb091.SelectedValue = -1
        '
        'nudA157
        '
        Me.nudA157.AccessibleDescription = Nothing
        Me.nudA157.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA157, "nudA157")
        Me.nudA157.DecimalPlaces = 1
        Me.nudA157.ErrorColor = System.Drawing.Color.Empty
        Me.nudA157.Font = Nothing
        Me.nudA157.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA157.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA157.Name = "nudA157"
        Me.nudA157.PermissionValues = Nothing
        Me.nudA157.ValueText = "0.0"
        '
        'nudA156
        '
        Me.nudA156.AccessibleDescription = Nothing
        Me.nudA156.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA156, "nudA156")
        Me.nudA156.DecimalPlaces = 1
        Me.nudA156.ErrorColor = System.Drawing.Color.Empty
        Me.nudA156.Font = Nothing
        Me.nudA156.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA156.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA156.Name = "nudA156"
        Me.nudA156.PermissionValues = Nothing
        Me.nudA156.ValueText = "0.0"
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
        'lblA157Unit
        '
        Me.lblA157Unit.AccessibleDescription = Nothing
        Me.lblA157Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA157Unit, "lblA157Unit")
        Me.lblA157Unit.AutoEllipsis = True
        Me.lblA157Unit.Font = Nothing
        Me.lblA157Unit.Name = "lblA157Unit"
        '
        'lblb091Name
        '
        Me.lblb091Name.AccessibleDescription = Nothing
        Me.lblb091Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblb091Name, "lblb091Name")
        Me.lblb091Name.AutoEllipsis = True
        Me.lblb091Name.Font = Nothing
        Me.lblb091Name.Name = "lblb091Name"
        '
        'lblA156Name
        '
        Me.lblA156Name.AccessibleDescription = Nothing
        Me.lblA156Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA156Name, "lblA156Name")
        Me.lblA156Name.AutoEllipsis = True
        Me.lblA156Name.Font = Nothing
        Me.lblA156Name.Name = "lblA156Name"
        Me.lblA156Name.UseMnemonic = False
        '
        'lblA156Unit
        '
        Me.lblA156Unit.AccessibleDescription = Nothing
        Me.lblA156Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA156Unit, "lblA156Unit")
        Me.lblA156Unit.AutoEllipsis = True
        Me.lblA156Unit.Font = Nothing
        Me.lblA156Unit.Name = "lblA156Unit"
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
        'lblA157Name
        '
        Me.lblA157Name.AccessibleDescription = Nothing
        Me.lblA157Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA157Name, "lblA157Name")
        Me.lblA157Name.AutoEllipsis = True
        Me.lblA157Name.Font = Nothing
        Me.lblA157Name.Name = "lblA157Name"
        Me.lblA157Name.UseMnemonic = False
        '
        'pnlView
        '
        Me.pnlView.AccessibleDescription = Nothing
        Me.pnlView.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlView, "pnlView")
        Me.pnlView.BackColor = System.Drawing.Color.White
        Me.pnlView.BackgroundImage = Nothing
        Me.pnlView.Font = Nothing
        Me.pnlView.Name = "pnlView"
        '
        'FunctionTab2
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.pnlView)
        Me.Controls.Add(Me.pnlEdit)
        Me.Font = Nothing
        Me.Name = "FunctionTab2"
        Me.pnlEdit.ResumeLayout(False)
        CType(Me.nudA157, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudA156, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlEdit As System.Windows.Forms.Panel
    Friend WithEvents nudA157 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents nudA156 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents lblMsg1 As System.Windows.Forms.Label
    Friend WithEvents lblA157Unit As System.Windows.Forms.Label
    Friend WithEvents lblb091Name As System.Windows.Forms.Label
    Friend WithEvents lblA156Name As System.Windows.Forms.Label
    Friend WithEvents lblA156Unit As System.Windows.Forms.Label
    Friend WithEvents lblMsg2 As System.Windows.Forms.Label
    Friend WithEvents lblA157Name As System.Windows.Forms.Label
    Friend WithEvents pnlView As System.Windows.Forms.Panel
    Friend WithEvents cmbb091 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
End Class
End Namespace
