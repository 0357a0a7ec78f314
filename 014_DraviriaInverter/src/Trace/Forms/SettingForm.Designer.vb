Namespace Trace.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), Global.System.Runtime.InteropServices.ComVisible(False)> _
Partial Class SettingForm
    Inherits System.Windows.Forms.Form

    'Form は dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingForm))
        Me.tabSetting = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.ModeSettingTab = New Draviria.Inverter.Trace.Forms.ModeSettingTab
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.DataSettingTab = New Draviria.Inverter.Trace.Forms.DataSettingTab
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.SignalSettingTab = New Draviria.Inverter.Trace.Forms.SignalSettingTab
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.SamplingSettingTab = New Draviria.Inverter.Trace.Forms.SamplingSettingTab
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.TriggerSettingTab = New Draviria.Inverter.Trace.Forms.TriggerSettingTab
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.GraphSettingTab = New Draviria.Inverter.Trace.Forms.GraphSettingTab
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.tabSetting.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabSetting
        '
        Me.tabSetting.Controls.Add(Me.TabPage1)
        Me.tabSetting.Controls.Add(Me.TabPage2)
        Me.tabSetting.Controls.Add(Me.TabPage3)
        Me.tabSetting.Controls.Add(Me.TabPage4)
        Me.tabSetting.Controls.Add(Me.TabPage5)
        Me.tabSetting.Controls.Add(Me.TabPage6)
        resources.ApplyResources(Me.tabSetting, "tabSetting")
        Me.tabSetting.Name = "tabSetting"
        Me.tabSetting.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ModeSettingTab)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'ModeSettingTab
        '
        resources.ApplyResources(Me.ModeSettingTab, "ModeSettingTab")
        Me.ModeSettingTab.Name = "ModeSettingTab"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.DataSettingTab)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'DataSettingTab
        '
        resources.ApplyResources(Me.DataSettingTab, "DataSettingTab")
        Me.DataSettingTab.Name = "DataSettingTab"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.SignalSettingTab)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'SignalSettingTab
        '
        resources.ApplyResources(Me.SignalSettingTab, "SignalSettingTab")
        Me.SignalSettingTab.Name = "SignalSettingTab"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.SamplingSettingTab)
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'SamplingSettingTab
        '
        resources.ApplyResources(Me.SamplingSettingTab, "SamplingSettingTab")
        Me.SamplingSettingTab.Name = "SamplingSettingTab"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.TriggerSettingTab)
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'TriggerSettingTab
        '
        resources.ApplyResources(Me.TriggerSettingTab, "TriggerSettingTab")
        Me.TriggerSettingTab.Name = "TriggerSettingTab"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.GraphSettingTab)
        resources.ApplyResources(Me.TabPage6, "TabPage6")
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'GraphSettingTab
        '
        resources.ApplyResources(Me.GraphSettingTab, "GraphSettingTab")
        Me.GraphSettingTab.Name = "GraphSettingTab"
        '
        'ButtonOK
        '
        resources.ApplyResources(Me.ButtonOK, "ButtonOK")
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'SettingForm
        '
        Me.AcceptButton = Me.ButtonOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.tabSetting)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SettingForm"
        Me.tabSetting.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabSetting As System.Windows.Forms.TabControl
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ModeSettingTab1 As ModeSettingTab
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents ModeSettingTab As ModeSettingTab
    Friend WithEvents DataSettingTab As DataSettingTab
    Friend WithEvents SignalSettingTab As SignalSettingTab
    Friend WithEvents GraphSettingTab As GraphSettingTab
    Friend WithEvents SamplingSettingTab As SamplingSettingTab
    Friend WithEvents TriggerSettingTab As TriggerSettingTab
End Class
End Namespace
