Imports Draviria.Inverter.Wizard.Controls

Namespace Wizard.Forms.AutoTuning
Partial Class PMMotor1
    Inherits BaseEditControl

    'Control はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer = Nothing

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PMMotor1))
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblA082Unit = New System.Windows.Forms.Label
        Me.lblA004Unit = New System.Windows.Forms.Label
        Me.lblA003Unit = New System.Windows.Forms.Label
        Me.lblH103Unit = New System.Windows.Forms.Label
        Me.lblH104Name = New System.Windows.Forms.Label
        Me.lblA082Name = New System.Windows.Forms.Label
        Me.lblA004Name = New System.Windows.Forms.Label
        Me.lblA003Name = New System.Windows.Forms.Label
        Me.lblH103Name = New System.Windows.Forms.Label
        Me.label5 = New System.Windows.Forms.Label
        Me.label6 = New System.Windows.Forms.Label
        Me.label4 = New System.Windows.Forms.Label
        Me.lblHead2 = New System.Windows.Forms.Label
        Me.lblHead1 = New System.Windows.Forms.Label
        Me.lblH105Name = New System.Windows.Forms.Label
        Me.lblH105Unit = New System.Windows.Forms.Label
        Me.lblb033Name = New System.Windows.Forms.Label
        Me.lblb033Unit = New System.Windows.Forms.Label
        Me.nudH105 = New NumericUpDownEx
        Me.nudA003 = New NumericUpDownEx
        Me.nudA004 = New NumericUpDownEx
        Me.cmbH103 = New ParamDropDownList
        Me.cmbH104 = New ParamDropDownList
        Me.cmbA082 = New ParamDropDownList
        Me.nudb033 = New NumericUpDownEx
        Me.lblH105Unit2 = New System.Windows.Forms.Label
        CType(Me.nudH105, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudA003, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudA004, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudb033, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        'lblA082Unit
        '
        Me.lblA082Unit.AccessibleDescription = Nothing
        Me.lblA082Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA082Unit, "lblA082Unit")
        Me.lblA082Unit.AutoEllipsis = True
        Me.lblA082Unit.Font = Nothing
        Me.lblA082Unit.Name = "lblA082Unit"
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
        'lblA003Unit
        '
        Me.lblA003Unit.AccessibleDescription = Nothing
        Me.lblA003Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA003Unit, "lblA003Unit")
        Me.lblA003Unit.AutoEllipsis = True
        Me.lblA003Unit.Font = Nothing
        Me.lblA003Unit.Name = "lblA003Unit"
        '
        'lblH103Unit
        '
        Me.lblH103Unit.AccessibleDescription = Nothing
        Me.lblH103Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblH103Unit, "lblH103Unit")
        Me.lblH103Unit.AutoEllipsis = True
        Me.lblH103Unit.Font = Nothing
        Me.lblH103Unit.Name = "lblH103Unit"
        '
        'lblH104Name
        '
        Me.lblH104Name.AccessibleDescription = Nothing
        Me.lblH104Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblH104Name, "lblH104Name")
        Me.lblH104Name.AutoEllipsis = True
        Me.lblH104Name.Font = Nothing
        Me.lblH104Name.Name = "lblH104Name"
        Me.lblH104Name.UseMnemonic = False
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
        'lblH103Name
        '
        Me.lblH103Name.AccessibleDescription = Nothing
        Me.lblH103Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblH103Name, "lblH103Name")
        Me.lblH103Name.AutoEllipsis = True
        Me.lblH103Name.Font = Nothing
        Me.lblH103Name.Name = "lblH103Name"
        Me.lblH103Name.UseMnemonic = False
        '
        'label5
        '
        Me.label5.AccessibleDescription = Nothing
        Me.label5.AccessibleName = Nothing
        resources.ApplyResources(Me.label5, "label5")
        Me.label5.AutoEllipsis = True
        Me.label5.Font = Nothing
        Me.label5.Name = "label5"
        '
        'label6
        '
        Me.label6.AccessibleDescription = Nothing
        Me.label6.AccessibleName = Nothing
        resources.ApplyResources(Me.label6, "label6")
        Me.label6.AutoEllipsis = True
        Me.label6.Font = Nothing
        Me.label6.Name = "label6"
        '
        'label4
        '
        Me.label4.AccessibleDescription = Nothing
        Me.label4.AccessibleName = Nothing
        resources.ApplyResources(Me.label4, "label4")
        Me.label4.AutoEllipsis = True
        Me.label4.Font = Nothing
        Me.label4.Name = "label4"
        '
        'lblHead2
        '
        Me.lblHead2.AccessibleDescription = Nothing
        Me.lblHead2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblHead2, "lblHead2")
        Me.lblHead2.AutoEllipsis = True
        Me.lblHead2.Font = Nothing
        Me.lblHead2.Name = "lblHead2"
        '
        'lblHead1
        '
        Me.lblHead1.AccessibleDescription = Nothing
        Me.lblHead1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblHead1, "lblHead1")
        Me.lblHead1.AutoEllipsis = True
        Me.lblHead1.Font = Nothing
        Me.lblHead1.Name = "lblHead1"
        '
        'lblH105Name
        '
        Me.lblH105Name.AccessibleDescription = Nothing
        Me.lblH105Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblH105Name, "lblH105Name")
        Me.lblH105Name.AutoEllipsis = True
        Me.lblH105Name.Font = Nothing
        Me.lblH105Name.Name = "lblH105Name"
        Me.lblH105Name.UseMnemonic = False
        '
        'lblH105Unit
        '
        Me.lblH105Unit.AccessibleDescription = Nothing
        Me.lblH105Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblH105Unit, "lblH105Unit")
        Me.lblH105Unit.AutoEllipsis = True
        Me.lblH105Unit.Font = Nothing
        Me.lblH105Unit.Name = "lblH105Unit"
        '
        'lblb033Name
        '
        Me.lblb033Name.AccessibleDescription = Nothing
        Me.lblb033Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblb033Name, "lblb033Name")
        Me.lblb033Name.AutoEllipsis = True
        Me.lblb033Name.Font = Nothing
        Me.lblb033Name.Name = "lblb033Name"
        Me.lblb033Name.UseMnemonic = False
        '
        'lblb033Unit
        '
        Me.lblb033Unit.AccessibleDescription = Nothing
        Me.lblb033Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblb033Unit, "lblb033Unit")
        Me.lblb033Unit.AutoEllipsis = True
        Me.lblb033Unit.Font = Nothing
        Me.lblb033Unit.Name = "lblb033Unit"
        '
        'nudH105
        '
        Me.nudH105.AccessibleDescription = Nothing
        Me.nudH105.AccessibleName = Nothing
        resources.ApplyResources(Me.nudH105, "nudH105")
        Me.nudH105.DecimalPlaces = 1
        Me.nudH105.ErrorColor = System.Drawing.Color.Empty
        Me.nudH105.Font = Nothing
        Me.nudH105.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudH105.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudH105.Name = "nudH105"
        Me.nudH105.PermissionValues = Nothing
        Me.nudH105.ValueText = "0.0"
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
        'cmbH103
        '
        Me.cmbH103.AccessibleDescription = Nothing
        Me.cmbH103.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbH103, "cmbH103")
        Me.cmbH103.BackColor = System.Drawing.Color.Gold
        Me.cmbH103.BackgroundImage = Nothing
        Me.cmbH103.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbH103.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbH103.ErrorColor = System.Drawing.Color.Gold
        Me.cmbH103.Font = Nothing
        Me.cmbH103.FormattingEnabled = True
        Me.cmbH103.Name = "cmbH103"
        Me.cmbH103.SelectedValue = -1
        '
        'cmbH104
        '
        Me.cmbH104.AccessibleDescription = Nothing
        Me.cmbH104.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbH104, "cmbH104")
        Me.cmbH104.BackColor = System.Drawing.Color.Gold
        Me.cmbH104.BackgroundImage = Nothing
        Me.cmbH104.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbH104.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbH104.ErrorColor = System.Drawing.Color.Gold
        Me.cmbH104.Font = Nothing
        Me.cmbH104.FormattingEnabled = True
        Me.cmbH104.Name = "cmbH104"
        Me.cmbH104.SelectedValue = -1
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
        'nudb033
        '
        Me.nudb033.AccessibleDescription = Nothing
        Me.nudb033.AccessibleName = Nothing
        resources.ApplyResources(Me.nudb033, "nudb033")
        Me.nudb033.DecimalPlaces = 1
        Me.nudb033.ErrorColor = System.Drawing.Color.Empty
        Me.nudb033.Font = Nothing
        Me.nudb033.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudb033.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudb033.Name = "nudb033"
        Me.nudb033.PermissionValues = Nothing
        Me.nudb033.ValueText = "0.0"
        '
        'lblH105Unit2
        '
        Me.lblH105Unit2.AccessibleDescription = Nothing
        Me.lblH105Unit2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblH105Unit2, "lblH105Unit2")
        Me.lblH105Unit2.AutoEllipsis = True
        Me.lblH105Unit2.Font = Nothing
        Me.lblH105Unit2.Name = "lblH105Unit2"
        '
        'PMMotor1
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.lblH105Unit)
        Me.Controls.Add(Me.lblH105Unit2)
        Me.Controls.Add(Me.nudb033)
        Me.Controls.Add(Me.cmbA082)
        Me.Controls.Add(Me.cmbH104)
        Me.Controls.Add(Me.cmbH103)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.nudA004)
        Me.Controls.Add(Me.nudA003)
        Me.Controls.Add(Me.nudH105)
        Me.Controls.Add(Me.lblb033Unit)
        Me.Controls.Add(Me.lblA082Unit)
        Me.Controls.Add(Me.lblA004Unit)
        Me.Controls.Add(Me.lblA003Unit)
        Me.Controls.Add(Me.lblH103Unit)
        Me.Controls.Add(Me.lblH104Name)
        Me.Controls.Add(Me.lblb033Name)
        Me.Controls.Add(Me.lblA082Name)
        Me.Controls.Add(Me.lblA004Name)
        Me.Controls.Add(Me.lblH105Name)
        Me.Controls.Add(Me.lblA003Name)
        Me.Controls.Add(Me.lblH103Name)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.label6)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.lblHead2)
        Me.Controls.Add(Me.lblHead1)
        Me.Font = Nothing
        Me.Name = "PMMotor1"
        CType(Me.nudH105, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudA003, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudA004, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudb033, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblA082Unit As System.Windows.Forms.Label
    Friend WithEvents lblA004Unit As System.Windows.Forms.Label
    Friend WithEvents lblA003Unit As System.Windows.Forms.Label
    Friend WithEvents lblH103Unit As System.Windows.Forms.Label
    Friend WithEvents lblH104Name As System.Windows.Forms.Label
    Friend WithEvents lblA082Name As System.Windows.Forms.Label
    Friend WithEvents lblA004Name As System.Windows.Forms.Label
    Friend WithEvents lblA003Name As System.Windows.Forms.Label
    Friend WithEvents lblH103Name As System.Windows.Forms.Label
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents label6 As System.Windows.Forms.Label
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents lblHead2 As System.Windows.Forms.Label
    Friend WithEvents lblHead1 As System.Windows.Forms.Label
    Friend WithEvents lblH105Name As System.Windows.Forms.Label
    Friend WithEvents lblH105Unit As System.Windows.Forms.Label
    Friend WithEvents lblb033Name As System.Windows.Forms.Label
    Friend WithEvents lblb033Unit As System.Windows.Forms.Label
    Friend WithEvents nudH105 As NumericUpDownEx
    Friend WithEvents nudA003 As NumericUpDownEx
    Friend WithEvents nudA004 As NumericUpDownEx
    Friend WithEvents cmbH103 As ParamDropDownList
    Friend WithEvents cmbH104 As ParamDropDownList
    Friend WithEvents cmbA082 As ParamDropDownList
    Friend WithEvents nudb033 As NumericUpDownEx
    Friend WithEvents lblH105Unit2 As System.Windows.Forms.Label
End Class
End Namespace
