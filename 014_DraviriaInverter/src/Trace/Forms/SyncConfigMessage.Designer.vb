Namespace Trace.Forms
<System.Runtime.InteropServices.ComVisible(False)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SyncConfigMessage
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SyncConfigMessage))
        Me.picMessageIcon = New System.Windows.Forms.PictureBox
        Me.lblConfirm = New System.Windows.Forms.Label
        Me.btnApply1 = New System.Windows.Forms.Button
        Me.btnApply2 = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grpDescription1 = New System.Windows.Forms.GroupBox
        Me.lblDescription1 = New System.Windows.Forms.Label
        Me.lblDescription2 = New System.Windows.Forms.Label
        Me.grpDescription2 = New System.Windows.Forms.GroupBox
        CType(Me.picMessageIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picMessageIcon
        '
        Me.picMessageIcon.AccessibleDescription = Nothing
        Me.picMessageIcon.AccessibleName = Nothing
        resources.ApplyResources(Me.picMessageIcon, "picMessageIcon")
        Me.picMessageIcon.BackgroundImage = Nothing
        Me.picMessageIcon.Font = Nothing
        Me.picMessageIcon.ImageLocation = Nothing
        Me.picMessageIcon.Name = "picMessageIcon"
        Me.picMessageIcon.TabStop = False
        '
        'lblConfirm
        '
        Me.lblConfirm.AccessibleDescription = Nothing
        Me.lblConfirm.AccessibleName = Nothing
        resources.ApplyResources(Me.lblConfirm, "lblConfirm")
        Me.lblConfirm.AutoEllipsis = True
        Me.lblConfirm.Font = Nothing
        Me.lblConfirm.Name = "lblConfirm"
        '
        'btnApply1
        '
        Me.btnApply1.AccessibleDescription = Nothing
        Me.btnApply1.AccessibleName = Nothing
        resources.ApplyResources(Me.btnApply1, "btnApply1")
        Me.btnApply1.BackgroundImage = Nothing
        Me.btnApply1.Font = Nothing
        Me.btnApply1.Name = "btnApply1"
        '
        'btnApply2
        '
        Me.btnApply2.AccessibleDescription = Nothing
        Me.btnApply2.AccessibleName = Nothing
        resources.ApplyResources(Me.btnApply2, "btnApply2")
        Me.btnApply2.BackgroundImage = Nothing
        Me.btnApply2.Font = Nothing
        Me.btnApply2.Name = "btnApply2"
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleDescription = Nothing
        Me.btnCancel.AccessibleName = Nothing
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.BackgroundImage = Nothing
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = Nothing
        Me.btnCancel.Name = "btnCancel"
        '
        'grpDescription1
        '
        Me.grpDescription1.AccessibleDescription = Nothing
        Me.grpDescription1.AccessibleName = Nothing
        resources.ApplyResources(Me.grpDescription1, "grpDescription1")
        Me.grpDescription1.BackgroundImage = Nothing
        Me.grpDescription1.Font = Nothing
        Me.grpDescription1.Name = "grpDescription1"
        Me.grpDescription1.TabStop = False
        '
        'lblDescription1
        '
        Me.lblDescription1.AccessibleDescription = Nothing
        Me.lblDescription1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDescription1, "lblDescription1")
        Me.lblDescription1.AutoEllipsis = True
        Me.lblDescription1.Font = Nothing
        Me.lblDescription1.Name = "lblDescription1"
        '
        'lblDescription2
        '
        Me.lblDescription2.AccessibleDescription = Nothing
        Me.lblDescription2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDescription2, "lblDescription2")
        Me.lblDescription2.AutoEllipsis = True
        Me.lblDescription2.Font = Nothing
        Me.lblDescription2.Name = "lblDescription2"
        '
        'grpDescription2
        '
        Me.grpDescription2.AccessibleDescription = Nothing
        Me.grpDescription2.AccessibleName = Nothing
        resources.ApplyResources(Me.grpDescription2, "grpDescription2")
        Me.grpDescription2.BackgroundImage = Nothing
        Me.grpDescription2.Font = Nothing
        Me.grpDescription2.Name = "grpDescription2"
        Me.grpDescription2.TabStop = False
        '
        'SyncConfigMessage
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.lblDescription2)
        Me.Controls.Add(Me.grpDescription2)
        Me.Controls.Add(Me.lblDescription1)
        Me.Controls.Add(Me.grpDescription1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply2)
        Me.Controls.Add(Me.btnApply1)
        Me.Controls.Add(Me.lblConfirm)
        Me.Controls.Add(Me.picMessageIcon)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SyncConfigMessage"
        CType(Me.picMessageIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picMessageIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lblConfirm As System.Windows.Forms.Label
    Friend WithEvents btnApply1 As System.Windows.Forms.Button
    Friend WithEvents btnApply2 As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents grpDescription1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblDescription1 As System.Windows.Forms.Label
    Friend WithEvents lblDescription2 As System.Windows.Forms.Label
    Friend WithEvents grpDescription2 As System.Windows.Forms.GroupBox
End Class
End Namespace
