Namespace Trace.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), Global.System.Runtime.InteropServices.ComVisible(False)> _
Partial Class SignalControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SignalControl))
        Me.CheckBoxEnable = New System.Windows.Forms.CheckBox
        Me.LabelName = New System.Windows.Forms.Label
        Me.PictureBoxColor = New System.Windows.Forms.PictureBox
        Me.Panel = New System.Windows.Forms.Panel
        CType(Me.PictureBoxColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBoxEnable
        '
        Me.CheckBoxEnable.AutoEllipsis = True
        Me.CheckBoxEnable.Checked = True
        Me.CheckBoxEnable.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.CheckBoxEnable, "CheckBoxEnable")
        Me.CheckBoxEnable.Name = "CheckBoxEnable"
        Me.CheckBoxEnable.UseVisualStyleBackColor = True
        '
        'LabelName
        '
        Me.LabelName.AutoEllipsis = True
        resources.ApplyResources(Me.LabelName, "LabelName")
        Me.LabelName.Name = "LabelName"
        '
        'PictureBoxColor
        '
        Me.PictureBoxColor.BackColor = System.Drawing.Color.Red
        Me.PictureBoxColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.PictureBoxColor, "PictureBoxColor")
        Me.PictureBoxColor.Name = "PictureBoxColor"
        Me.PictureBoxColor.TabStop = False
        '
        'Panel
        '
        Me.Panel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel.Controls.Add(Me.PictureBoxColor)
        Me.Panel.Controls.Add(Me.LabelName)
        resources.ApplyResources(Me.Panel, "Panel")
        Me.Panel.Name = "Panel"
        '
        'SignalControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.CheckBoxEnable)
        Me.Name = "SignalControl"
        CType(Me.PictureBoxColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CheckBoxEnable As CheckBox
    Friend WithEvents LabelName As Label
    Friend WithEvents PictureBoxColor As PictureBox
    Friend WithEvents Panel As System.Windows.Forms.Panel
End Class
End Namespace
