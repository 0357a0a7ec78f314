Namespace ControlSetting.Forms.CtrlSettingOpe
Partial Class CtrlSettingOpeForm

#Region "画面項目設定"
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CtrlSettingOpeForm))
        Me.CheckBoxFastAccess = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'CheckBoxFastAccess
        '
        resources.ApplyResources(Me.CheckBoxFastAccess, "CheckBoxFastAccess")
        Me.CheckBoxFastAccess.Name = "CheckBoxFastAccess"
        Me.CheckBoxFastAccess.UseVisualStyleBackColor = True
        '
        'CtrlSettingOpeForm
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.CheckBoxFastAccess)
        Me.Name = "CtrlSettingOpeForm"
        Me.Controls.SetChildIndex(Me.CheckBoxFastAccess, 0)
        Me.Controls.SetChildIndex(Me.LabelTitleModelName, 0)
        Me.Controls.SetChildIndex(Me.LabelModelName, 0)
        Me.Controls.SetChildIndex(Me.ButtonEditUpdate, 0)
        Me.Controls.SetChildIndex(Me.ButtonEditCancel, 0)
        Me.Controls.SetChildIndex(Me.ButtonSetDefault, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents CheckBoxFastAccess As System.Windows.Forms.CheckBox
#End Region

End Class
End Namespace
