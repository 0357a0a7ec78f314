<System.Runtime.InteropServices.ComVisible(False)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PcModeChangeCheckDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PcModeChangeCheckDialog))
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox
        Me.PCPictureBox = New System.Windows.Forms.PictureBox
        Me.InvPictureBox = New System.Windows.Forms.PictureBox
        Me.PCLbl = New System.Windows.Forms.Label
        Me.InvLbl = New System.Windows.Forms.Label
        Me.NoMsgLbl = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.PCModeLbl = New System.Windows.Forms.Label
        Me.InvModeLbl = New System.Windows.Forms.Label
        Me.No_Button = New System.Windows.Forms.Button
        Me.YesGrp = New System.Windows.Forms.GroupBox
        Me.NoGrp = New System.Windows.Forms.GroupBox
        Me.CancelGrp = New System.Windows.Forms.GroupBox
        Me.CancelMsgLbl = New System.Windows.Forms.Label
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PCPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InvPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.YesGrp.SuspendLayout()
        Me.NoGrp.SuspendLayout()
        Me.CancelGrp.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        resources.ApplyResources(Me.OK_Button, "OK_Button")
        Me.OK_Button.AutoEllipsis = True
        Me.OK_Button.Name = "OK_Button"
        '
        'Cancel_Button
        '
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.AutoEllipsis = True
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'LogoPictureBox
        '
        resources.ApplyResources(Me.LogoPictureBox, "LogoPictureBox")
        Me.LogoPictureBox.Name = "LogoPictureBox"
        Me.LogoPictureBox.TabStop = False
        '
        'PCPictureBox
        '
        resources.ApplyResources(Me.PCPictureBox, "PCPictureBox")
        Me.PCPictureBox.Name = "PCPictureBox"
        Me.PCPictureBox.TabStop = False
        '
        'InvPictureBox
        '
        resources.ApplyResources(Me.InvPictureBox, "InvPictureBox")
        Me.InvPictureBox.Name = "InvPictureBox"
        Me.InvPictureBox.TabStop = False
        '
        'PCLbl
        '
        resources.ApplyResources(Me.PCLbl, "PCLbl")
        Me.PCLbl.Name = "PCLbl"
        '
        'InvLbl
        '
        resources.ApplyResources(Me.InvLbl, "InvLbl")
        Me.InvLbl.Name = "InvLbl"
        '
        'NoMsgLbl
        '
        resources.ApplyResources(Me.NoMsgLbl, "NoMsgLbl")
        Me.NoMsgLbl.MaximumSize = New System.Drawing.Size(320, 0)
        Me.NoMsgLbl.Name = "NoMsgLbl"
        '
        'Label1
        '
        Me.Label1.AutoEllipsis = True
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'PCModeLbl
        '
        Me.PCModeLbl.AutoEllipsis = True
        resources.ApplyResources(Me.PCModeLbl, "PCModeLbl")
        Me.PCModeLbl.Name = "PCModeLbl"
        '
        'InvModeLbl
        '
        Me.InvModeLbl.AutoEllipsis = True
        resources.ApplyResources(Me.InvModeLbl, "InvModeLbl")
        Me.InvModeLbl.Name = "InvModeLbl"
        '
        'No_Button
        '
        resources.ApplyResources(Me.No_Button, "No_Button")
        Me.No_Button.AutoEllipsis = True
        Me.No_Button.Name = "No_Button"
        '
        'YesGrp
        '
        Me.YesGrp.Controls.Add(Me.PCPictureBox)
        Me.YesGrp.Controls.Add(Me.InvPictureBox)
        Me.YesGrp.Controls.Add(Me.PCLbl)
        Me.YesGrp.Controls.Add(Me.InvLbl)
        Me.YesGrp.Controls.Add(Me.PCModeLbl)
        Me.YesGrp.Controls.Add(Me.InvModeLbl)
        resources.ApplyResources(Me.YesGrp, "YesGrp")
        Me.YesGrp.Name = "YesGrp"
        Me.YesGrp.TabStop = False
        '
        'NoGrp
        '
        Me.NoGrp.Controls.Add(Me.NoMsgLbl)
        resources.ApplyResources(Me.NoGrp, "NoGrp")
        Me.NoGrp.Name = "NoGrp"
        Me.NoGrp.TabStop = False
        '
        'CancelGrp
        '
        Me.CancelGrp.Controls.Add(Me.CancelMsgLbl)
        resources.ApplyResources(Me.CancelGrp, "CancelGrp")
        Me.CancelGrp.Name = "CancelGrp"
        Me.CancelGrp.TabStop = False
        '
        'CancelMsgLbl
        '
        resources.ApplyResources(Me.CancelMsgLbl, "CancelMsgLbl")
        Me.CancelMsgLbl.Name = "CancelMsgLbl"
        '
        'PcModeChangeCheckDialog
        '
        Me.AcceptButton = Me.OK_Button
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.CancelGrp)
        Me.Controls.Add(Me.NoGrp)
        Me.Controls.Add(Me.YesGrp)
        Me.Controls.Add(Me.No_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LogoPictureBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PcModeChangeCheckDialog"
        Me.TopMost = True
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PCPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InvPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.YesGrp.ResumeLayout(False)
        Me.YesGrp.PerformLayout()
        Me.NoGrp.ResumeLayout(False)
        Me.NoGrp.PerformLayout()
        Me.CancelGrp.ResumeLayout(False)
        Me.CancelGrp.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents PCPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents InvPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents PCLbl As System.Windows.Forms.Label
    Friend WithEvents InvLbl As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PCModeLbl As System.Windows.Forms.Label
    Friend WithEvents InvModeLbl As System.Windows.Forms.Label
    Friend WithEvents NoMsgLbl As System.Windows.Forms.Label
    Friend WithEvents No_Button As System.Windows.Forms.Button
    Friend WithEvents YesGrp As System.Windows.Forms.GroupBox
    Friend WithEvents NoGrp As System.Windows.Forms.GroupBox
    Friend WithEvents CancelGrp As System.Windows.Forms.GroupBox
    Friend WithEvents CancelMsgLbl As System.Windows.Forms.Label
End Class
