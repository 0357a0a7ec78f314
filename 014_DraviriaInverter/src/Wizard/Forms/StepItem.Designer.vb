Namespace Wizard.Forms
<Global.System.Runtime.InteropServices.ComVisible(False)> _
Partial Class StepItem
    Inherits System.Windows.Forms.UserControl

    'Control overrides dispose to clean up the component list.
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
        Me.lblExStep = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.SuspendLayout()
        '
        'lblExStep
        '
        Me.lblExStep.AutoEllipsis = True
        Me.lblExStep.BackColor = System.Drawing.Color.NavajoWhite
        Me.lblExStep.BorderColor = System.Drawing.Color.Orange
        Me.lblExStep.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.Solid
        Me.lblExStep.BorderWidth = 0
        Me.lblExStep.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblExStep.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblExStep.Location = New System.Drawing.Point(0, 0)
        Me.lblExStep.Name = "lblExStep"
        Me.lblExStep.Size = New System.Drawing.Size(116, 22)
        Me.lblExStep.TabIndex = 3
        Me.lblExStep.Text = "lblExStep"
        Me.lblExStep.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'StepItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.lblExStep)
        Me.Name = "StepItem"
        Me.Size = New System.Drawing.Size(116, 22)
        Me.ResumeLayout(False)

    End Sub
    Protected Friend WithEvents lblExStep As Controls.LabelEx

End Class
End Namespace
