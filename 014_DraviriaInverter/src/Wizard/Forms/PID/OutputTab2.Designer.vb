Namespace Wizard.Forms.PID
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OutputTab2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OutputTab2))
        Me.pnlEdit = New System.Windows.Forms.Panel
        Me.nudA075 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblMsg6 = New System.Windows.Forms.Label
        Me.lblA075Unit = New System.Windows.Forms.Label
        Me.lblMsg5 = New System.Windows.Forms.Label
        Me.lblMsg4 = New System.Windows.Forms.Label
        Me.lblMsg3 = New System.Windows.Forms.Label
        Me.lblMsg2 = New System.Windows.Forms.Label
        Me.lblMsg1 = New System.Windows.Forms.Label
        Me.lblA075Name = New System.Windows.Forms.Label
        Me.pnlView = New System.Windows.Forms.Panel
        Me.pnlEdit.SuspendLayout()
        CType(Me.nudA075, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.AccessibleDescription = Nothing
        Me.pnlEdit.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEdit, "pnlEdit")
        Me.pnlEdit.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEdit.BackgroundImage = Nothing
        Me.pnlEdit.Controls.Add(Me.nudA075)
        Me.pnlEdit.Controls.Add(Me.lblMsg6)
        Me.pnlEdit.Controls.Add(Me.lblA075Unit)
        Me.pnlEdit.Controls.Add(Me.lblMsg5)
        Me.pnlEdit.Controls.Add(Me.lblMsg4)
        Me.pnlEdit.Controls.Add(Me.lblMsg3)
        Me.pnlEdit.Controls.Add(Me.lblMsg2)
        Me.pnlEdit.Controls.Add(Me.lblMsg1)
        Me.pnlEdit.Controls.Add(Me.lblA075Name)
        Me.pnlEdit.Font = Nothing
        Me.pnlEdit.Name = "pnlEdit"
        '
        'nudA075
        '
        Me.nudA075.AccessibleDescription = Nothing
        Me.nudA075.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA075, "nudA075")
        Me.nudA075.DecimalPlaces = 1
        Me.nudA075.ErrorColor = System.Drawing.Color.Empty
        Me.nudA075.Font = Nothing
        Me.nudA075.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA075.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA075.Name = "nudA075"
        Me.nudA075.PermissionValues = Nothing
        Me.nudA075.ValueText = "0.0"
        '
        'lblMsg6
        '
        Me.lblMsg6.AccessibleDescription = Nothing
        Me.lblMsg6.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsg6, "lblMsg6")
        Me.lblMsg6.AutoEllipsis = True
        Me.lblMsg6.Font = Nothing
        Me.lblMsg6.Name = "lblMsg6"
        '
        'lblA075Unit
        '
        Me.lblA075Unit.AccessibleDescription = Nothing
        Me.lblA075Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA075Unit, "lblA075Unit")
        Me.lblA075Unit.AutoEllipsis = True
        Me.lblA075Unit.Font = Nothing
        Me.lblA075Unit.Name = "lblA075Unit"
        '
        'lblMsg5
        '
        Me.lblMsg5.AccessibleDescription = Nothing
        Me.lblMsg5.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsg5, "lblMsg5")
        Me.lblMsg5.AutoEllipsis = True
        Me.lblMsg5.Font = Nothing
        Me.lblMsg5.Name = "lblMsg5"
        '
        'lblMsg4
        '
        Me.lblMsg4.AccessibleDescription = Nothing
        Me.lblMsg4.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsg4, "lblMsg4")
        Me.lblMsg4.AutoEllipsis = True
        Me.lblMsg4.Font = Nothing
        Me.lblMsg4.Name = "lblMsg4"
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
        'lblMsg2
        '
        Me.lblMsg2.AccessibleDescription = Nothing
        Me.lblMsg2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsg2, "lblMsg2")
        Me.lblMsg2.AutoEllipsis = True
        Me.lblMsg2.Font = Nothing
        Me.lblMsg2.Name = "lblMsg2"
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
        'lblA075Name
        '
        Me.lblA075Name.AccessibleDescription = Nothing
        Me.lblA075Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA075Name, "lblA075Name")
        Me.lblA075Name.AutoEllipsis = True
        Me.lblA075Name.Font = Nothing
        Me.lblA075Name.Name = "lblA075Name"
        Me.lblA075Name.UseMnemonic = False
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
        'OutputTab2
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.pnlView)
        Me.Controls.Add(Me.pnlEdit)
        Me.Font = Nothing
        Me.Name = "OutputTab2"
        Me.pnlEdit.ResumeLayout(False)
        Me.pnlEdit.PerformLayout()
        CType(Me.nudA075, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlEdit As System.Windows.Forms.Panel
    Friend WithEvents nudA075 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents lblMsg6 As System.Windows.Forms.Label
    Friend WithEvents lblA075Unit As System.Windows.Forms.Label
    Friend WithEvents lblMsg5 As System.Windows.Forms.Label
    Friend WithEvents lblMsg4 As System.Windows.Forms.Label
    Friend WithEvents lblMsg3 As System.Windows.Forms.Label
    Friend WithEvents lblMsg2 As System.Windows.Forms.Label
    Friend WithEvents lblMsg1 As System.Windows.Forms.Label
    Friend WithEvents lblA075Name As System.Windows.Forms.Label
    Friend WithEvents pnlView As System.Windows.Forms.Panel

End Class
End Namespace
