Namespace Trace.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TriggerSettingControl
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TriggerSettingControl))
        Me.LabelTriggerSelect = New System.Windows.Forms.Label
        Me.Panel = New System.Windows.Forms.Panel
        Me.ComboBoxActionD = New System.Windows.Forms.ComboBox
        Me.UpDownTriggerLevel = New System.Windows.Forms.NumericUpDown
        Me.LabelPercent = New System.Windows.Forms.Label
        Me.ComboBoxActionA = New System.Windows.Forms.ComboBox
        Me.ComboBoxTriggerSelect = New System.Windows.Forms.ComboBox
        Me.LabelTriggerLevel = New System.Windows.Forms.Label
        Me.LabelActionSelect = New System.Windows.Forms.Label
        Me.LabelTitle = New System.Windows.Forms.Label
        Me.Panel.SuspendLayout()
        CType(Me.UpDownTriggerLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelTriggerSelect
        '
        Me.LabelTriggerSelect.AccessibleDescription = Nothing
        Me.LabelTriggerSelect.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelTriggerSelect, "LabelTriggerSelect")
        Me.LabelTriggerSelect.AutoEllipsis = True
        Me.LabelTriggerSelect.Font = Nothing
        Me.LabelTriggerSelect.Name = "LabelTriggerSelect"
        '
        'Panel
        '
        Me.Panel.AccessibleDescription = Nothing
        Me.Panel.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel, "Panel")
        Me.Panel.BackgroundImage = Nothing
        Me.Panel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel.Controls.Add(Me.ComboBoxActionD)
        Me.Panel.Controls.Add(Me.UpDownTriggerLevel)
        Me.Panel.Controls.Add(Me.LabelTriggerSelect)
        Me.Panel.Controls.Add(Me.LabelPercent)
        Me.Panel.Controls.Add(Me.ComboBoxActionA)
        Me.Panel.Controls.Add(Me.ComboBoxTriggerSelect)
        Me.Panel.Controls.Add(Me.LabelTriggerLevel)
        Me.Panel.Controls.Add(Me.LabelActionSelect)
        Me.Panel.Font = Nothing
        Me.Panel.Name = "Panel"
        '
        'ComboBoxActionD
        '
        Me.ComboBoxActionD.AccessibleDescription = Nothing
        Me.ComboBoxActionD.AccessibleName = Nothing
        resources.ApplyResources(Me.ComboBoxActionD, "ComboBoxActionD")
        Me.ComboBoxActionD.BackgroundImage = Nothing
        Me.ComboBoxActionD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxActionD.Font = Nothing
        Me.ComboBoxActionD.FormattingEnabled = True
        Me.ComboBoxActionD.Name = "ComboBoxActionD"
        '
        'UpDownTriggerLevel
        '
        Me.UpDownTriggerLevel.AccessibleDescription = Nothing
        Me.UpDownTriggerLevel.AccessibleName = Nothing
        resources.ApplyResources(Me.UpDownTriggerLevel, "UpDownTriggerLevel")
        Me.UpDownTriggerLevel.Font = Nothing
        Me.UpDownTriggerLevel.Name = "UpDownTriggerLevel"
        '
        'LabelPercent
        '
        Me.LabelPercent.AccessibleDescription = Nothing
        Me.LabelPercent.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelPercent, "LabelPercent")
        Me.LabelPercent.Font = Nothing
        Me.LabelPercent.Name = "LabelPercent"
        '
        'ComboBoxActionA
        '
        Me.ComboBoxActionA.AccessibleDescription = Nothing
        Me.ComboBoxActionA.AccessibleName = Nothing
        resources.ApplyResources(Me.ComboBoxActionA, "ComboBoxActionA")
        Me.ComboBoxActionA.BackgroundImage = Nothing
        Me.ComboBoxActionA.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxActionA.Font = Nothing
        Me.ComboBoxActionA.FormattingEnabled = True
        Me.ComboBoxActionA.Name = "ComboBoxActionA"
        '
        'ComboBoxTriggerSelect
        '
        Me.ComboBoxTriggerSelect.AccessibleDescription = Nothing
        Me.ComboBoxTriggerSelect.AccessibleName = Nothing
        resources.ApplyResources(Me.ComboBoxTriggerSelect, "ComboBoxTriggerSelect")
        Me.ComboBoxTriggerSelect.BackgroundImage = Nothing
        Me.ComboBoxTriggerSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxTriggerSelect.Font = Nothing
        Me.ComboBoxTriggerSelect.FormattingEnabled = True
        Me.ComboBoxTriggerSelect.Name = "ComboBoxTriggerSelect"
        '
        'LabelTriggerLevel
        '
        Me.LabelTriggerLevel.AccessibleDescription = Nothing
        Me.LabelTriggerLevel.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelTriggerLevel, "LabelTriggerLevel")
        Me.LabelTriggerLevel.AutoEllipsis = True
        Me.LabelTriggerLevel.Font = Nothing
        Me.LabelTriggerLevel.Name = "LabelTriggerLevel"
        '
        'LabelActionSelect
        '
        Me.LabelActionSelect.AccessibleDescription = Nothing
        Me.LabelActionSelect.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelActionSelect, "LabelActionSelect")
        Me.LabelActionSelect.AutoEllipsis = True
        Me.LabelActionSelect.Font = Nothing
        Me.LabelActionSelect.Name = "LabelActionSelect"
        '
        'LabelTitle
        '
        Me.LabelTitle.AccessibleDescription = Nothing
        Me.LabelTitle.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelTitle, "LabelTitle")
        Me.LabelTitle.AutoEllipsis = True
        Me.LabelTitle.Font = Nothing
        Me.LabelTitle.Name = "LabelTitle"
        '
        'TriggerSettingControl
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.LabelTitle)
        Me.Font = Nothing
        Me.Name = "TriggerSettingControl"
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        CType(Me.UpDownTriggerLevel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelTriggerSelect As System.Windows.Forms.Label
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents LabelPercent As System.Windows.Forms.Label
    Friend WithEvents ComboBoxActionA As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxTriggerSelect As System.Windows.Forms.ComboBox
    Friend WithEvents LabelTriggerLevel As System.Windows.Forms.Label
    Friend WithEvents LabelActionSelect As System.Windows.Forms.Label
    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    Friend WithEvents UpDownTriggerLevel As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBoxActionD As System.Windows.Forms.ComboBox

End Class
End Namespace
