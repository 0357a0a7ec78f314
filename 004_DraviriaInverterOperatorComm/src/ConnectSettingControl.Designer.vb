<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConnectSettingControl
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConnectSettingControl))
        Me.FlowControlCmb = New System.Windows.Forms.ComboBox
        Me.StopCmb = New System.Windows.Forms.ComboBox
        Me.ParityCmb = New System.Windows.Forms.ComboBox
        Me.SpeedCmb = New System.Windows.Forms.ComboBox
        Me.ComNoCmb = New System.Windows.Forms.ComboBox
        Me.FlowControlLbl = New System.Windows.Forms.Label
        Me.StopLbl = New System.Windows.Forms.Label
        Me.ParityLbl = New System.Windows.Forms.Label
        Me.SpeedLbl = New System.Windows.Forms.Label
        Me.ComNoLbl = New System.Windows.Forms.Label
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.SetBtn = New System.Windows.Forms.Button
        Me.SettingGrp = New System.Windows.Forms.GroupBox
        Me.LabelAttention = New System.Windows.Forms.Label
        Me.PictureBoxMark = New System.Windows.Forms.PictureBox
        Me.SettingGrp.SuspendLayout()
        CType(Me.PictureBoxMark, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FlowControlCmb
        '
        Me.FlowControlCmb.AccessibleDescription = Nothing
        Me.FlowControlCmb.AccessibleName = Nothing
        resources.ApplyResources(Me.FlowControlCmb, "FlowControlCmb")
        Me.FlowControlCmb.BackgroundImage = Nothing
        Me.FlowControlCmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FlowControlCmb.Font = Nothing
        Me.FlowControlCmb.FormattingEnabled = True
        Me.FlowControlCmb.Name = "FlowControlCmb"
        '
        'StopCmb
        '
        Me.StopCmb.AccessibleDescription = Nothing
        Me.StopCmb.AccessibleName = Nothing
        resources.ApplyResources(Me.StopCmb, "StopCmb")
        Me.StopCmb.BackgroundImage = Nothing
        Me.StopCmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StopCmb.Font = Nothing
        Me.StopCmb.FormattingEnabled = True
        Me.StopCmb.Name = "StopCmb"
        '
        'ParityCmb
        '
        Me.ParityCmb.AccessibleDescription = Nothing
        Me.ParityCmb.AccessibleName = Nothing
        resources.ApplyResources(Me.ParityCmb, "ParityCmb")
        Me.ParityCmb.BackgroundImage = Nothing
        Me.ParityCmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ParityCmb.Font = Nothing
        Me.ParityCmb.FormattingEnabled = True
        Me.ParityCmb.Name = "ParityCmb"
        '
        'SpeedCmb
        '
        Me.SpeedCmb.AccessibleDescription = Nothing
        Me.SpeedCmb.AccessibleName = Nothing
        resources.ApplyResources(Me.SpeedCmb, "SpeedCmb")
        Me.SpeedCmb.BackgroundImage = Nothing
        Me.SpeedCmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SpeedCmb.Font = Nothing
        Me.SpeedCmb.FormattingEnabled = True
        Me.SpeedCmb.Name = "SpeedCmb"
        '
        'ComNoCmb
        '
        Me.ComNoCmb.AccessibleDescription = Nothing
        Me.ComNoCmb.AccessibleName = Nothing
        resources.ApplyResources(Me.ComNoCmb, "ComNoCmb")
        Me.ComNoCmb.BackgroundImage = Nothing
        Me.ComNoCmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComNoCmb.Font = Nothing
        Me.ComNoCmb.FormattingEnabled = True
        Me.ComNoCmb.Items.AddRange(New Object() {resources.GetString("ComNoCmb.Items"), resources.GetString("ComNoCmb.Items1"), resources.GetString("ComNoCmb.Items2"), resources.GetString("ComNoCmb.Items3"), resources.GetString("ComNoCmb.Items4"), resources.GetString("ComNoCmb.Items5"), resources.GetString("ComNoCmb.Items6"), resources.GetString("ComNoCmb.Items7"), resources.GetString("ComNoCmb.Items8"), resources.GetString("ComNoCmb.Items9"), resources.GetString("ComNoCmb.Items10"), resources.GetString("ComNoCmb.Items11"), resources.GetString("ComNoCmb.Items12"), resources.GetString("ComNoCmb.Items13"), resources.GetString("ComNoCmb.Items14"), resources.GetString("ComNoCmb.Items15")})
        Me.ComNoCmb.Name = "ComNoCmb"
        '
        'FlowControlLbl
        '
        Me.FlowControlLbl.AccessibleDescription = Nothing
        Me.FlowControlLbl.AccessibleName = Nothing
        resources.ApplyResources(Me.FlowControlLbl, "FlowControlLbl")
        Me.FlowControlLbl.Font = Nothing
        Me.FlowControlLbl.Name = "FlowControlLbl"
        '
        'StopLbl
        '
        Me.StopLbl.AccessibleDescription = Nothing
        Me.StopLbl.AccessibleName = Nothing
        resources.ApplyResources(Me.StopLbl, "StopLbl")
        Me.StopLbl.Font = Nothing
        Me.StopLbl.Name = "StopLbl"
        '
        'ParityLbl
        '
        Me.ParityLbl.AccessibleDescription = Nothing
        Me.ParityLbl.AccessibleName = Nothing
        resources.ApplyResources(Me.ParityLbl, "ParityLbl")
        Me.ParityLbl.Font = Nothing
        Me.ParityLbl.Name = "ParityLbl"
        '
        'SpeedLbl
        '
        Me.SpeedLbl.AccessibleDescription = Nothing
        Me.SpeedLbl.AccessibleName = Nothing
        resources.ApplyResources(Me.SpeedLbl, "SpeedLbl")
        Me.SpeedLbl.Font = Nothing
        Me.SpeedLbl.Name = "SpeedLbl"
        '
        'ComNoLbl
        '
        Me.ComNoLbl.AccessibleDescription = Nothing
        Me.ComNoLbl.AccessibleName = Nothing
        resources.ApplyResources(Me.ComNoLbl, "ComNoLbl")
        Me.ComNoLbl.Font = Nothing
        Me.ComNoLbl.Name = "ComNoLbl"
        '
        'CancelBtn
        '
        Me.CancelBtn.AccessibleDescription = Nothing
        Me.CancelBtn.AccessibleName = Nothing
        resources.ApplyResources(Me.CancelBtn, "CancelBtn")
        Me.CancelBtn.BackgroundImage = Nothing
        Me.CancelBtn.Font = Nothing
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'SetBtn
        '
        Me.SetBtn.AccessibleDescription = Nothing
        Me.SetBtn.AccessibleName = Nothing
        resources.ApplyResources(Me.SetBtn, "SetBtn")
        Me.SetBtn.BackgroundImage = Nothing
        Me.SetBtn.Font = Nothing
        Me.SetBtn.Name = "SetBtn"
        Me.SetBtn.UseVisualStyleBackColor = True
        '
        'SettingGrp
        '
        Me.SettingGrp.AccessibleDescription = Nothing
        Me.SettingGrp.AccessibleName = Nothing
        resources.ApplyResources(Me.SettingGrp, "SettingGrp")
        Me.SettingGrp.BackgroundImage = Nothing
        Me.SettingGrp.Controls.Add(Me.LabelAttention)
        Me.SettingGrp.Controls.Add(Me.PictureBoxMark)
        Me.SettingGrp.Controls.Add(Me.CancelBtn)
        Me.SettingGrp.Controls.Add(Me.SetBtn)
        Me.SettingGrp.Controls.Add(Me.ComNoLbl)
        Me.SettingGrp.Controls.Add(Me.SpeedLbl)
        Me.SettingGrp.Controls.Add(Me.FlowControlCmb)
        Me.SettingGrp.Controls.Add(Me.ParityLbl)
        Me.SettingGrp.Controls.Add(Me.StopCmb)
        Me.SettingGrp.Controls.Add(Me.StopLbl)
        Me.SettingGrp.Controls.Add(Me.ParityCmb)
        Me.SettingGrp.Controls.Add(Me.FlowControlLbl)
        Me.SettingGrp.Controls.Add(Me.SpeedCmb)
        Me.SettingGrp.Controls.Add(Me.ComNoCmb)
        Me.SettingGrp.Font = Nothing
        Me.SettingGrp.Name = "SettingGrp"
        Me.SettingGrp.TabStop = False
        '
        'LabelAttention
        '
        Me.LabelAttention.AccessibleDescription = Nothing
        Me.LabelAttention.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelAttention, "LabelAttention")
        Me.LabelAttention.Font = Nothing
        Me.LabelAttention.Name = "LabelAttention"
        '
        'PictureBoxMark
        '
        Me.PictureBoxMark.AccessibleDescription = Nothing
        Me.PictureBoxMark.AccessibleName = Nothing
        resources.ApplyResources(Me.PictureBoxMark, "PictureBoxMark")
        Me.PictureBoxMark.BackgroundImage = Nothing
        Me.PictureBoxMark.Font = Nothing
        Me.PictureBoxMark.ImageLocation = Nothing
        Me.PictureBoxMark.Name = "PictureBoxMark"
        Me.PictureBoxMark.TabStop = False
        '
        'ConnectSettingControl
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.SettingGrp)
        Me.Font = Nothing
        Me.MinimumSize = New System.Drawing.Size(490, 390)
        Me.Name = "ConnectSettingControl"
        Me.SettingGrp.ResumeLayout(False)
        Me.SettingGrp.PerformLayout()
        CType(Me.PictureBoxMark, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FlowControlCmb As System.Windows.Forms.ComboBox
    Friend WithEvents StopCmb As System.Windows.Forms.ComboBox
    Friend WithEvents ParityCmb As System.Windows.Forms.ComboBox
    Friend WithEvents SpeedCmb As System.Windows.Forms.ComboBox
    Friend WithEvents ComNoCmb As System.Windows.Forms.ComboBox
    Friend WithEvents FlowControlLbl As System.Windows.Forms.Label
    Friend WithEvents StopLbl As System.Windows.Forms.Label
    Friend WithEvents ParityLbl As System.Windows.Forms.Label
    Friend WithEvents SpeedLbl As System.Windows.Forms.Label
    Friend WithEvents ComNoLbl As System.Windows.Forms.Label
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents SetBtn As System.Windows.Forms.Button
    Friend WithEvents SettingGrp As System.Windows.Forms.GroupBox
    Friend WithEvents LabelAttention As System.Windows.Forms.Label
    Friend WithEvents PictureBoxMark As System.Windows.Forms.PictureBox

End Class
