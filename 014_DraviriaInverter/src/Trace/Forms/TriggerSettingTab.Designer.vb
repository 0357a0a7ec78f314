Namespace Trace.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TriggerSettingTab
    Inherits BaseSettingTab

    'Form は、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TriggerSettingTab))
        Me.FlowLayoutPanelTrigger = New System.Windows.Forms.FlowLayoutPanel
        Me.LabelTriggerGeneral = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.UpDownTriggerPoint = New System.Windows.Forms.NumericUpDown
        Me.LabelPercent = New System.Windows.Forms.Label
        Me.LabelTriggerCondition = New System.Windows.Forms.Label
        Me.ComboBoxTriggerCondition = New System.Windows.Forms.ComboBox
        Me.LabelTriggerPoint = New System.Windows.Forms.Label
        Me.Panel4.SuspendLayout()
        CType(Me.UpDownTriggerPoint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FlowLayoutPanelTrigger
        '
        Me.FlowLayoutPanelTrigger.AccessibleDescription = Nothing
        Me.FlowLayoutPanelTrigger.AccessibleName = Nothing
        resources.ApplyResources(Me.FlowLayoutPanelTrigger, "FlowLayoutPanelTrigger")
        Me.FlowLayoutPanelTrigger.BackgroundImage = Nothing
        Me.FlowLayoutPanelTrigger.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FlowLayoutPanelTrigger.Font = Nothing
        Me.FlowLayoutPanelTrigger.Name = "FlowLayoutPanelTrigger"
        '
        'LabelTriggerGeneral
        '
        Me.LabelTriggerGeneral.AccessibleDescription = Nothing
        Me.LabelTriggerGeneral.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelTriggerGeneral, "LabelTriggerGeneral")
        Me.LabelTriggerGeneral.AutoEllipsis = True
        Me.LabelTriggerGeneral.Font = Nothing
        Me.LabelTriggerGeneral.Name = "LabelTriggerGeneral"
        '
        'Panel4
        '
        Me.Panel4.AccessibleDescription = Nothing
        Me.Panel4.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.BackgroundImage = Nothing
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.UpDownTriggerPoint)
        Me.Panel4.Controls.Add(Me.LabelPercent)
        Me.Panel4.Controls.Add(Me.LabelTriggerCondition)
        Me.Panel4.Controls.Add(Me.ComboBoxTriggerCondition)
        Me.Panel4.Controls.Add(Me.LabelTriggerPoint)
        Me.Panel4.Font = Nothing
        Me.Panel4.Name = "Panel4"
        '
        'UpDownTriggerPoint
        '
        Me.UpDownTriggerPoint.AccessibleDescription = Nothing
        Me.UpDownTriggerPoint.AccessibleName = Nothing
        resources.ApplyResources(Me.UpDownTriggerPoint, "UpDownTriggerPoint")
        Me.UpDownTriggerPoint.Font = Nothing
        Me.UpDownTriggerPoint.Name = "UpDownTriggerPoint"
        '
        'LabelPercent
        '
        Me.LabelPercent.AccessibleDescription = Nothing
        Me.LabelPercent.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelPercent, "LabelPercent")
        Me.LabelPercent.Font = Nothing
        Me.LabelPercent.Name = "LabelPercent"
        '
        'LabelTriggerCondition
        '
        Me.LabelTriggerCondition.AccessibleDescription = Nothing
        Me.LabelTriggerCondition.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelTriggerCondition, "LabelTriggerCondition")
        Me.LabelTriggerCondition.AutoEllipsis = True
        Me.LabelTriggerCondition.Font = Nothing
        Me.LabelTriggerCondition.Name = "LabelTriggerCondition"
        '
        'ComboBoxTriggerCondition
        '
        Me.ComboBoxTriggerCondition.AccessibleDescription = Nothing
        Me.ComboBoxTriggerCondition.AccessibleName = Nothing
        resources.ApplyResources(Me.ComboBoxTriggerCondition, "ComboBoxTriggerCondition")
        Me.ComboBoxTriggerCondition.BackgroundImage = Nothing
        Me.ComboBoxTriggerCondition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxTriggerCondition.Font = Nothing
        Me.ComboBoxTriggerCondition.FormattingEnabled = True
        Me.ComboBoxTriggerCondition.Name = "ComboBoxTriggerCondition"
        '
        'LabelTriggerPoint
        '
        Me.LabelTriggerPoint.AccessibleDescription = Nothing
        Me.LabelTriggerPoint.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelTriggerPoint, "LabelTriggerPoint")
        Me.LabelTriggerPoint.AutoEllipsis = True
        Me.LabelTriggerPoint.Font = Nothing
        Me.LabelTriggerPoint.Name = "LabelTriggerPoint"
        '
        'TriggerSettingTab
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.FlowLayoutPanelTrigger)
        Me.Controls.Add(Me.LabelTriggerGeneral)
        Me.Controls.Add(Me.Panel4)
        Me.Font = Nothing
        Me.Name = "TriggerSettingTab"
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.UpDownTriggerPoint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FlowLayoutPanelTrigger As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents LabelTriggerGeneral As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents LabelPercent As System.Windows.Forms.Label
    Friend WithEvents LabelTriggerCondition As System.Windows.Forms.Label
    Friend WithEvents ComboBoxTriggerCondition As System.Windows.Forms.ComboBox
    Friend WithEvents LabelTriggerPoint As System.Windows.Forms.Label
    Friend WithEvents UpDownTriggerPoint As System.Windows.Forms.NumericUpDown

End Class
End Namespace
