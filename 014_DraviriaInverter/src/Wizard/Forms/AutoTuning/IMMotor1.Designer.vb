Namespace Wizard.Forms.AutoTuning
Partial Class IMMotor1
    Inherits BaseEditControl

    'UserControl overrides dispose to clean up the component list.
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
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IMMotor1))
        Me.lblText4 = New System.Windows.Forms.Label()
        Me.lblText7 = New System.Windows.Forms.Label()
        Me.lblText5 = New System.Windows.Forms.Label()
        Me.lblText3 = New System.Windows.Forms.Label()
        Me.lblText2 = New System.Windows.Forms.Label()
        Me.lblText1 = New System.Windows.Forms.Label()
        Me.lblH003Unit = New System.Windows.Forms.Label()
        Me.lblH003Name = New System.Windows.Forms.Label()
        Me.lblH004Name = New System.Windows.Forms.Label()
        Me.lblA003Name = New System.Windows.Forms.Label()
        Me.lblA003Unit = New System.Windows.Forms.Label()
        Me.lblA082Name = New System.Windows.Forms.Label()
        Me.lblA082Unit = New System.Windows.Forms.Label()
        Me.lblA004Name = New System.Windows.Forms.Label()
        Me.lblA004Unit = New System.Windows.Forms.Label()
        Me.lblA045Name = New System.Windows.Forms.Label()
        Me.lblA045Unit = New System.Windows.Forms.Label()
        Me.lblb134Name = New System.Windows.Forms.Label()
        Me.lblb134Unit = New System.Windows.Forms.Label()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.nudA003 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx()
        Me.nudA004 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx()
        Me.cmbH003 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList()
        Me.cmbH004 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList()
        Me.cmbA082 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList()
        Me.nudA045 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx()
        Me.nudb134 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx()
        CType(Me.nudA003, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudA004, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudA045, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudb134, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblText4
        '
        Me.lblText4.AccessibleDescription = Nothing
        Me.lblText4.AccessibleName = Nothing
        resources.ApplyResources(Me.lblText4, "lblText4")
        Me.lblText4.AutoEllipsis = True
        Me.lblText4.Font = Nothing
        Me.lblText4.Name = "lblText4"
        '
        'lblText7
        '
        Me.lblText7.AccessibleDescription = Nothing
        Me.lblText7.AccessibleName = Nothing
        resources.ApplyResources(Me.lblText7, "lblText7")
        Me.lblText7.AutoEllipsis = True
        Me.lblText7.Font = Nothing
        Me.lblText7.Name = "lblText7"
        '
        'lblText5
        '
        Me.lblText5.AccessibleDescription = Nothing
        Me.lblText5.AccessibleName = Nothing
        resources.ApplyResources(Me.lblText5, "lblText5")
        Me.lblText5.AutoEllipsis = True
        Me.lblText5.Font = Nothing
        Me.lblText5.Name = "lblText5"
        '
        'lblText3
        '
        Me.lblText3.AccessibleDescription = Nothing
        Me.lblText3.AccessibleName = Nothing
        resources.ApplyResources(Me.lblText3, "lblText3")
        Me.lblText3.AutoEllipsis = True
        Me.lblText3.Font = Nothing
        Me.lblText3.Name = "lblText3"
        '
        'lblText2
        '
        Me.lblText2.AccessibleDescription = Nothing
        Me.lblText2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblText2, "lblText2")
        Me.lblText2.AutoEllipsis = True
        Me.lblText2.Font = Nothing
        Me.lblText2.Name = "lblText2"
        '
        'lblText1
        '
        Me.lblText1.AccessibleDescription = Nothing
        Me.lblText1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblText1, "lblText1")
        Me.lblText1.AutoEllipsis = True
        Me.lblText1.Font = Nothing
        Me.lblText1.Name = "lblText1"
        '
        'lblH003Unit
        '
        Me.lblH003Unit.AccessibleDescription = Nothing
        Me.lblH003Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblH003Unit, "lblH003Unit")
        Me.lblH003Unit.AutoEllipsis = True
        Me.lblH003Unit.Font = Nothing
        Me.lblH003Unit.Name = "lblH003Unit"
        '
        'lblH003Name
        '
        Me.lblH003Name.AccessibleDescription = Nothing
        Me.lblH003Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblH003Name, "lblH003Name")
        Me.lblH003Name.AutoEllipsis = True
        Me.lblH003Name.Font = Nothing
        Me.lblH003Name.Name = "lblH003Name"
        Me.lblH003Name.UseMnemonic = False
        '
        'lblH004Name
        '
        Me.lblH004Name.AccessibleDescription = Nothing
        Me.lblH004Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblH004Name, "lblH004Name")
        Me.lblH004Name.AutoEllipsis = True
        Me.lblH004Name.Font = Nothing
        Me.lblH004Name.Name = "lblH004Name"
        Me.lblH004Name.UseMnemonic = False
        '
        'lblA003Name
        '
        Me.lblA003Name.AccessibleDescription = Nothing
        Me.lblA003Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA003Name, "lblA003Name")
        Me.lblA003Name.AutoEllipsis = True
        Me.lblA003Name.Font = Nothing
        Me.lblA003Name.Name = "lblA003Name"
        Me.lblA003Name.UseMnemonic = False
        '
        'lblA003Unit
        '
        Me.lblA003Unit.AccessibleDescription = Nothing
        Me.lblA003Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA003Unit, "lblA003Unit")
        Me.lblA003Unit.AutoEllipsis = True
        Me.lblA003Unit.Font = Nothing
        Me.lblA003Unit.Name = "lblA003Unit"
        '
        'lblA082Name
        '
        Me.lblA082Name.AccessibleDescription = Nothing
        Me.lblA082Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA082Name, "lblA082Name")
        Me.lblA082Name.AutoEllipsis = True
        Me.lblA082Name.Font = Nothing
        Me.lblA082Name.Name = "lblA082Name"
        Me.lblA082Name.UseMnemonic = False
        '
        'lblA082Unit
        '
        Me.lblA082Unit.AccessibleDescription = Nothing
        Me.lblA082Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA082Unit, "lblA082Unit")
        Me.lblA082Unit.AutoEllipsis = True
        Me.lblA082Unit.Font = Nothing
        Me.lblA082Unit.Name = "lblA082Unit"
        '
        'lblA004Name
        '
        Me.lblA004Name.AccessibleDescription = Nothing
        Me.lblA004Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA004Name, "lblA004Name")
        Me.lblA004Name.AutoEllipsis = True
        Me.lblA004Name.Font = Nothing
        Me.lblA004Name.Name = "lblA004Name"
        Me.lblA004Name.UseMnemonic = False
        '
        'lblA004Unit
        '
        Me.lblA004Unit.AccessibleDescription = Nothing
        Me.lblA004Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA004Unit, "lblA004Unit")
        Me.lblA004Unit.AutoEllipsis = True
        Me.lblA004Unit.Font = Nothing
        Me.lblA004Unit.Name = "lblA004Unit"
        '
        'lblA045Name
        '
        Me.lblA045Name.AccessibleDescription = Nothing
        Me.lblA045Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA045Name, "lblA045Name")
        Me.lblA045Name.AutoEllipsis = True
        Me.lblA045Name.Font = Nothing
        Me.lblA045Name.Name = "lblA045Name"
        Me.lblA045Name.UseMnemonic = False
        '
        'lblA045Unit
        '
        Me.lblA045Unit.AccessibleDescription = Nothing
        Me.lblA045Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA045Unit, "lblA045Unit")
        Me.lblA045Unit.AutoEllipsis = True
        Me.lblA045Unit.Font = Nothing
        Me.lblA045Unit.Name = "lblA045Unit"
        '
        'lblb134Name
        '
        Me.lblb134Name.AccessibleDescription = Nothing
        Me.lblb134Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblb134Name, "lblb134Name")
        Me.lblb134Name.AutoEllipsis = True
        Me.lblb134Name.Font = Nothing
        Me.lblb134Name.Name = "lblb134Name"
        Me.lblb134Name.UseMnemonic = False
        '
        'lblb134Unit
        '
        Me.lblb134Unit.AccessibleDescription = Nothing
        Me.lblb134Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblb134Unit, "lblb134Unit")
        Me.lblb134Unit.AutoEllipsis = True
        Me.lblb134Unit.Font = Nothing
        Me.lblb134Unit.Name = "lblb134Unit"
        '
        'lblDescription
        '
        Me.lblDescription.AccessibleDescription = Nothing
        Me.lblDescription.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.AutoEllipsis = True
        Me.lblDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDescription.Font = Nothing
        Me.lblDescription.Name = "lblDescription"
        '
        'nudA003
        '
        Me.nudA003.AccessibleDescription = Nothing
        Me.nudA003.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA003, "nudA003")
        Me.nudA003.DecimalPlaces = 1
        Me.nudA003.ErrorColor = System.Drawing.Color.Empty
        Me.nudA003.Font = Nothing
        Me.nudA003.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA003.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA003.Name = "nudA003"
        Me.nudA003.PermissionValues = Nothing
        Me.nudA003.ValueText = "0.0"
        '
        'nudA004
        '
        Me.nudA004.AccessibleDescription = Nothing
        Me.nudA004.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA004, "nudA004")
        Me.nudA004.DecimalPlaces = 1
        Me.nudA004.ErrorColor = System.Drawing.Color.Empty
        Me.nudA004.Font = Nothing
        Me.nudA004.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA004.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA004.Name = "nudA004"
        Me.nudA004.PermissionValues = Nothing
        Me.nudA004.ValueText = "0.0"
        '
        'cmbH003
        '
        Me.cmbH003.AccessibleDescription = Nothing
        Me.cmbH003.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbH003, "cmbH003")
        Me.cmbH003.BackColor = System.Drawing.Color.Gold
        Me.cmbH003.BackgroundImage = Nothing
        Me.cmbH003.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbH003.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbH003.ErrorColor = System.Drawing.Color.Gold
        Me.cmbH003.Font = Nothing
        Me.cmbH003.FormattingEnabled = True
        Me.cmbH003.Name = "cmbH003"
        Me.cmbH003.SelectedValue = -1
        '
        'cmbH004
        '
        Me.cmbH004.AccessibleDescription = Nothing
        Me.cmbH004.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbH004, "cmbH004")
        Me.cmbH004.BackColor = System.Drawing.Color.Gold
        Me.cmbH004.BackgroundImage = Nothing
        Me.cmbH004.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbH004.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbH004.ErrorColor = System.Drawing.Color.Gold
        Me.cmbH004.Font = Nothing
        Me.cmbH004.FormattingEnabled = True
        Me.cmbH004.Name = "cmbH004"
        Me.cmbH004.SelectedValue = -1
        '
        'cmbA082
        '
        Me.cmbA082.AccessibleDescription = Nothing
        Me.cmbA082.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbA082, "cmbA082")
        Me.cmbA082.BackColor = System.Drawing.Color.Gold
        Me.cmbA082.BackgroundImage = Nothing
        Me.cmbA082.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbA082.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbA082.ErrorColor = System.Drawing.Color.Gold
        Me.cmbA082.Font = Nothing
        Me.cmbA082.FormattingEnabled = True
        Me.cmbA082.Name = "cmbA082"
        Me.cmbA082.SelectedValue = -1
        '
        'nudA045
        '
        Me.nudA045.AccessibleDescription = Nothing
        Me.nudA045.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA045, "nudA045")
        Me.nudA045.DecimalPlaces = 1
        Me.nudA045.ErrorColor = System.Drawing.Color.Empty
        Me.nudA045.Font = Nothing
        Me.nudA045.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA045.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA045.Name = "nudA045"
        Me.nudA045.PermissionValues = Nothing
        Me.nudA045.ValueText = "0.0"
        '
        'nudb134
        '
        Me.nudb134.AccessibleDescription = Nothing
        Me.nudb134.AccessibleName = Nothing
        resources.ApplyResources(Me.nudb134, "nudb134")
        Me.nudb134.DecimalPlaces = 1
        Me.nudb134.ErrorColor = System.Drawing.Color.Empty
        Me.nudb134.Font = Nothing
        Me.nudb134.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudb134.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudb134.Name = "nudb134"
        Me.nudb134.PermissionValues = Nothing
        Me.nudb134.ValueText = "0.0"
        '
        'IMMotor1
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.nudb134)
        Me.Controls.Add(Me.nudA045)
        Me.Controls.Add(Me.cmbA082)
        Me.Controls.Add(Me.cmbH004)
        Me.Controls.Add(Me.cmbH003)
        Me.Controls.Add(Me.nudA004)
        Me.Controls.Add(Me.nudA003)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.lblA082Unit)
        Me.Controls.Add(Me.lblA004Unit)
        Me.Controls.Add(Me.lblb134Unit)
        Me.Controls.Add(Me.lblA045Unit)
        Me.Controls.Add(Me.lblA003Unit)
        Me.Controls.Add(Me.lblH003Unit)
        Me.Controls.Add(Me.lblText4)
        Me.Controls.Add(Me.lblText7)
        Me.Controls.Add(Me.lblText5)
        Me.Controls.Add(Me.lblText3)
        Me.Controls.Add(Me.lblText2)
        Me.Controls.Add(Me.lblText1)
        Me.Controls.Add(Me.lblH004Name)
        Me.Controls.Add(Me.lblA082Name)
        Me.Controls.Add(Me.lblA004Name)
        Me.Controls.Add(Me.lblb134Name)
        Me.Controls.Add(Me.lblA045Name)
        Me.Controls.Add(Me.lblA003Name)
        Me.Controls.Add(Me.lblH003Name)
        Me.Font = Nothing
        Me.Name = "IMMotor1"
        CType(Me.nudA003, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudA004, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudA045, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudb134, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblText4 As System.Windows.Forms.Label
    Friend WithEvents lblText7 As System.Windows.Forms.Label
    Friend WithEvents lblText5 As System.Windows.Forms.Label
    Friend WithEvents lblText3 As System.Windows.Forms.Label
    Friend WithEvents lblText2 As System.Windows.Forms.Label
    Friend WithEvents lblText1 As System.Windows.Forms.Label
    Friend WithEvents lblH003Unit As System.Windows.Forms.Label
    Friend WithEvents lblH003Name As System.Windows.Forms.Label
    Friend WithEvents lblH004Name As System.Windows.Forms.Label
    Friend WithEvents lblA003Name As System.Windows.Forms.Label
    Friend WithEvents lblA003Unit As System.Windows.Forms.Label
    Friend WithEvents lblA082Name As System.Windows.Forms.Label
    Friend WithEvents lblA082Unit As System.Windows.Forms.Label
    Friend WithEvents lblA004Name As System.Windows.Forms.Label
    Friend WithEvents lblA004Unit As System.Windows.Forms.Label
    Friend WithEvents lblA045Name As System.Windows.Forms.Label
    Friend WithEvents lblA045Unit As System.Windows.Forms.Label
    Friend WithEvents lblb134Name As System.Windows.Forms.Label
    Friend WithEvents lblb134Unit As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents nudA003 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents nudA004 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents cmbH003 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents cmbH004 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents cmbA082 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents nudA045 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents nudb134 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
End Class
End Namespace
