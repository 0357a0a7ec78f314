Namespace Trace.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ModeSettingTab

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ : 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ModeSettingTab))
        Me.ComboBoxTraceMode = New System.Windows.Forms.ComboBox
        Me.LabelTraceMode = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ComboBoxTraceMode
        '
        Me.ComboBoxTraceMode.AccessibleDescription = Nothing
        Me.ComboBoxTraceMode.AccessibleName = Nothing
        resources.ApplyResources(Me.ComboBoxTraceMode, "ComboBoxTraceMode")
        Me.ComboBoxTraceMode.BackgroundImage = Nothing
        Me.ComboBoxTraceMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxTraceMode.Font = Nothing
        Me.ComboBoxTraceMode.FormattingEnabled = True
        Me.ComboBoxTraceMode.Items.AddRange(New Object() {resources.GetString("ComboBoxTraceMode.Items"), resources.GetString("ComboBoxTraceMode.Items1"), resources.GetString("ComboBoxTraceMode.Items2")})
        Me.ComboBoxTraceMode.Name = "ComboBoxTraceMode"
        '
        'LabelTraceMode
        '
        Me.LabelTraceMode.AccessibleDescription = Nothing
        Me.LabelTraceMode.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelTraceMode, "LabelTraceMode")
        Me.LabelTraceMode.AutoEllipsis = True
        Me.LabelTraceMode.Font = Nothing
        Me.LabelTraceMode.Name = "LabelTraceMode"
        '
        'ModeSettingTab
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.ComboBoxTraceMode)
        Me.Controls.Add(Me.LabelTraceMode)
        Me.Font = Nothing
        Me.Name = "ModeSettingTab"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ComboBoxTraceMode As System.Windows.Forms.ComboBox
    Friend WithEvents LabelTraceMode As System.Windows.Forms.Label

End Class
End Namespace
