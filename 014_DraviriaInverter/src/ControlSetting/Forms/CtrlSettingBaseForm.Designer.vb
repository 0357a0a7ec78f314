Namespace ControlSetting.Forms
Partial Class CtrlSettingBaseForm

#Region "画面項目設定"
    '''-----------------------------------------------------------------------
    '''<summary>
    '''画面項目設定
    '''</summary>
    '''-----------------------------------------------------------------------
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CtrlSettingBaseForm))
        Me.LabelTitleModelName = New System.Windows.Forms.Label()
        Me.LabelModelName = New System.Windows.Forms.Label()
        Me.ButtonEditUpdate = New System.Windows.Forms.Button()
        Me.ButtonEditCancel = New System.Windows.Forms.Button()
        Me.ButtonSetDefault = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelTitleModelName
        '
        resources.ApplyResources(Me.LabelTitleModelName, "LabelTitleModelName")
        Me.LabelTitleModelName.Name = "LabelTitleModelName"
        '
        'LabelModelName
        '
        Me.LabelModelName.BackColor = System.Drawing.SystemColors.ControlLight
        resources.ApplyResources(Me.LabelModelName, "LabelModelName")
        Me.LabelModelName.Name = "LabelModelName"
        '
        'ButtonEditUpdate
        '
        resources.ApplyResources(Me.ButtonEditUpdate, "ButtonEditUpdate")
        Me.ButtonEditUpdate.Name = "ButtonEditUpdate"
        Me.ButtonEditUpdate.UseVisualStyleBackColor = True
        '
        'ButtonEditCancel
        '
        resources.ApplyResources(Me.ButtonEditCancel, "ButtonEditCancel")
        Me.ButtonEditCancel.Name = "ButtonEditCancel"
        Me.ButtonEditCancel.UseVisualStyleBackColor = True
        '
        'ButtonSetDefault
        '
        resources.ApplyResources(Me.ButtonSetDefault, "ButtonSetDefault")
        Me.ButtonSetDefault.Name = "ButtonSetDefault"
        Me.ButtonSetDefault.UseVisualStyleBackColor = True
        '
        'CtrlSettingBaseForm
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.ButtonSetDefault)
        Me.Controls.Add(Me.ButtonEditCancel)
        Me.Controls.Add(Me.ButtonEditUpdate)
        Me.Controls.Add(Me.LabelModelName)
        Me.Controls.Add(Me.LabelTitleModelName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CtrlSettingBaseForm"
        Me.ShowIcon = False
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

    Protected WithEvents ButtonEditUpdate As Windows.Forms.Button
    Protected WithEvents ButtonEditCancel As Windows.Forms.Button
    Protected WithEvents ButtonSetDefault As Windows.Forms.Button
    Protected WithEvents LabelTitleModelName As System.Windows.Forms.Label
    Protected WithEvents LabelModelName As System.Windows.Forms.Label
#End Region
End Class
End Namespace
