Namespace Wizard.Forms.PID
<Global.System.Runtime.InteropServices.ComVisible(False)> _
Partial Class SelPIDType
    Inherits BaseEditControl

    Friend WithEvents pnlEditPIDType As System.Windows.Forms.Panel
    Friend WithEvents pnlViewPIDType As System.Windows.Forms.Panel
    Friend WithEvents pctImage As System.Windows.Forms.PictureBox
    Friend WithEvents lblHead As System.Windows.Forms.Label
    Friend WithEvents grpMethod As System.Windows.Forms.GroupBox
    Friend WithEvents rdbReverse As System.Windows.Forms.RadioButton
    Friend WithEvents rdbNormal As System.Windows.Forms.RadioButton
    Friend WithEvents lblReverse As System.Windows.Forms.Label
    Friend WithEvents lblNormal As System.Windows.Forms.Label
    Friend WithEvents chkPid As System.Windows.Forms.CheckBox
    Friend WithEvents lblPid As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Control overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelPIDType))
        Me.tabPIDType = New System.Windows.Forms.TabControl
        Me.tabPagePIDType = New System.Windows.Forms.TabPage
        Me.pnlViewPIDType = New System.Windows.Forms.Panel
        Me.pnlEditPIDType = New System.Windows.Forms.Panel
        Me.pctImage = New System.Windows.Forms.PictureBox
        Me.grpMethod = New System.Windows.Forms.GroupBox
        Me.rdbReverse = New System.Windows.Forms.RadioButton
        Me.rdbNormal = New System.Windows.Forms.RadioButton
        Me.lblReverse = New System.Windows.Forms.Label
        Me.lblNormal = New System.Windows.Forms.Label
        Me.chkPid = New System.Windows.Forms.CheckBox
        Me.lblPid = New System.Windows.Forms.Label
        Me.lblHead = New System.Windows.Forms.Label
        Me.tabPIDType.SuspendLayout()
        Me.tabPagePIDType.SuspendLayout()
        Me.pnlEditPIDType.SuspendLayout()
        CType(Me.pctImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMethod.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabPIDType
        '
        Me.tabPIDType.AccessibleDescription = Nothing
        Me.tabPIDType.AccessibleName = Nothing
        resources.ApplyResources(Me.tabPIDType, "tabPIDType")
        Me.tabPIDType.BackgroundImage = Nothing
        Me.tabPIDType.Controls.Add(Me.tabPagePIDType)
        Me.tabPIDType.Font = Nothing
        Me.tabPIDType.Name = "tabPIDType"
        Me.tabPIDType.SelectedIndex = 0
        '
        'tabPagePIDType
        '
        Me.tabPagePIDType.AccessibleDescription = Nothing
        Me.tabPagePIDType.AccessibleName = Nothing
        resources.ApplyResources(Me.tabPagePIDType, "tabPagePIDType")
        Me.tabPagePIDType.BackgroundImage = Nothing
        Me.tabPagePIDType.Controls.Add(Me.pnlViewPIDType)
        Me.tabPagePIDType.Controls.Add(Me.pnlEditPIDType)
        Me.tabPagePIDType.Font = Nothing
        Me.tabPagePIDType.Name = "tabPagePIDType"
        Me.tabPagePIDType.UseVisualStyleBackColor = True
        '
        'pnlViewPIDType
        '
        Me.pnlViewPIDType.AccessibleDescription = Nothing
        Me.pnlViewPIDType.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlViewPIDType, "pnlViewPIDType")
        Me.pnlViewPIDType.BackColor = System.Drawing.Color.White
        Me.pnlViewPIDType.BackgroundImage = Nothing
        Me.pnlViewPIDType.Font = Nothing
        Me.pnlViewPIDType.Name = "pnlViewPIDType"
        '
        'pnlEditPIDType
        '
        Me.pnlEditPIDType.AccessibleDescription = Nothing
        Me.pnlEditPIDType.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEditPIDType, "pnlEditPIDType")
        Me.pnlEditPIDType.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEditPIDType.BackgroundImage = Nothing
        Me.pnlEditPIDType.Controls.Add(Me.pctImage)
        Me.pnlEditPIDType.Controls.Add(Me.grpMethod)
        Me.pnlEditPIDType.Controls.Add(Me.chkPid)
        Me.pnlEditPIDType.Controls.Add(Me.lblPid)
        Me.pnlEditPIDType.Controls.Add(Me.lblHead)
        Me.pnlEditPIDType.Font = Nothing
        Me.pnlEditPIDType.Name = "pnlEditPIDType"
        '
        'pctImage
        '
        Me.pctImage.AccessibleDescription = Nothing
        Me.pctImage.AccessibleName = Nothing
        resources.ApplyResources(Me.pctImage, "pctImage")
        Me.pctImage.BackColor = System.Drawing.Color.White
        Me.pctImage.BackgroundImage = Nothing
        Me.pctImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pctImage.Font = Nothing
        Me.pctImage.ImageLocation = Nothing
        Me.pctImage.Name = "pctImage"
        Me.pctImage.TabStop = False
        '
        'grpMethod
        '
        Me.grpMethod.AccessibleDescription = Nothing
        Me.grpMethod.AccessibleName = Nothing
        resources.ApplyResources(Me.grpMethod, "grpMethod")
        Me.grpMethod.BackgroundImage = Nothing
        Me.grpMethod.Controls.Add(Me.rdbReverse)
        Me.grpMethod.Controls.Add(Me.rdbNormal)
        Me.grpMethod.Controls.Add(Me.lblReverse)
        Me.grpMethod.Controls.Add(Me.lblNormal)
        Me.grpMethod.Font = Nothing
        Me.grpMethod.Name = "grpMethod"
        Me.grpMethod.TabStop = False
        '
        'rdbReverse
        '
        Me.rdbReverse.AccessibleDescription = Nothing
        Me.rdbReverse.AccessibleName = Nothing
        resources.ApplyResources(Me.rdbReverse, "rdbReverse")
        Me.rdbReverse.BackgroundImage = Nothing
        Me.rdbReverse.Font = Nothing
        Me.rdbReverse.Name = "rdbReverse"
        Me.rdbReverse.TabStop = True
        Me.rdbReverse.UseVisualStyleBackColor = True
        '
        'rdbNormal
        '
        Me.rdbNormal.AccessibleDescription = Nothing
        Me.rdbNormal.AccessibleName = Nothing
        resources.ApplyResources(Me.rdbNormal, "rdbNormal")
        Me.rdbNormal.BackgroundImage = Nothing
        Me.rdbNormal.Font = Nothing
        Me.rdbNormal.Name = "rdbNormal"
        Me.rdbNormal.TabStop = True
        Me.rdbNormal.UseVisualStyleBackColor = True
        '
        'lblReverse
        '
        Me.lblReverse.AccessibleDescription = Nothing
        Me.lblReverse.AccessibleName = Nothing
        resources.ApplyResources(Me.lblReverse, "lblReverse")
        Me.lblReverse.AutoEllipsis = True
        Me.lblReverse.Font = Nothing
        Me.lblReverse.Name = "lblReverse"
        '
        'lblNormal
        '
        Me.lblNormal.AccessibleDescription = Nothing
        Me.lblNormal.AccessibleName = Nothing
        resources.ApplyResources(Me.lblNormal, "lblNormal")
        Me.lblNormal.AutoEllipsis = True
        Me.lblNormal.Font = Nothing
        Me.lblNormal.Name = "lblNormal"
        '
        'chkPid
        '
        Me.chkPid.AccessibleDescription = Nothing
        Me.chkPid.AccessibleName = Nothing
        resources.ApplyResources(Me.chkPid, "chkPid")
        Me.chkPid.BackgroundImage = Nothing
        Me.chkPid.Checked = True
        Me.chkPid.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPid.Font = Nothing
        Me.chkPid.Name = "chkPid"
        Me.chkPid.UseVisualStyleBackColor = True
        '
        'lblPid
        '
        Me.lblPid.AccessibleDescription = Nothing
        Me.lblPid.AccessibleName = Nothing
        resources.ApplyResources(Me.lblPid, "lblPid")
        Me.lblPid.AutoEllipsis = True
        Me.lblPid.Font = Nothing
        Me.lblPid.Name = "lblPid"
        '
        'lblHead
        '
        Me.lblHead.AccessibleDescription = Nothing
        Me.lblHead.AccessibleName = Nothing
        resources.ApplyResources(Me.lblHead, "lblHead")
        Me.lblHead.AutoEllipsis = True
        Me.lblHead.Font = Nothing
        Me.lblHead.Name = "lblHead"
        '
        'SelPIDType
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.tabPIDType)
        Me.Font = Nothing
        Me.Name = "SelPIDType"
        Me.tabPIDType.ResumeLayout(False)
        Me.tabPagePIDType.ResumeLayout(False)
        Me.pnlEditPIDType.ResumeLayout(False)
        Me.pnlEditPIDType.PerformLayout()
        CType(Me.pctImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMethod.ResumeLayout(False)
        Me.grpMethod.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents tabPIDType As System.Windows.Forms.TabControl
    Private WithEvents tabPagePIDType As System.Windows.Forms.TabPage

End Class
End Namespace
