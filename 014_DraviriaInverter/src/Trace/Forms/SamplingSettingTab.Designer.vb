Namespace Trace.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SamplingSettingTab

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SamplingSettingTab))
        Me.ComboBoxInterval = New System.Windows.Forms.ComboBox
        Me.LabelInterval = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ComboBoxInterval
        '
        Me.ComboBoxInterval.AccessibleDescription = Nothing
        Me.ComboBoxInterval.AccessibleName = Nothing
        resources.ApplyResources(Me.ComboBoxInterval, "ComboBoxInterval")
        Me.ComboBoxInterval.BackgroundImage = Nothing
        Me.ComboBoxInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxInterval.Font = Nothing
        Me.ComboBoxInterval.FormattingEnabled = True
        Me.ComboBoxInterval.Items.AddRange(New Object() {resources.GetString("ComboBoxInterval.Items"), resources.GetString("ComboBoxInterval.Items1"), resources.GetString("ComboBoxInterval.Items2"), resources.GetString("ComboBoxInterval.Items3"), resources.GetString("ComboBoxInterval.Items4"), resources.GetString("ComboBoxInterval.Items5"), resources.GetString("ComboBoxInterval.Items6"), resources.GetString("ComboBoxInterval.Items7"), resources.GetString("ComboBoxInterval.Items8"), resources.GetString("ComboBoxInterval.Items9")})
        Me.ComboBoxInterval.Name = "ComboBoxInterval"
        '
        'LabelInterval
        '
        Me.LabelInterval.AccessibleDescription = Nothing
        Me.LabelInterval.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelInterval, "LabelInterval")
        Me.LabelInterval.AutoEllipsis = True
        Me.LabelInterval.Font = Nothing
        Me.LabelInterval.Name = "LabelInterval"
        '
        'SamplingSettingTab
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.ComboBoxInterval)
        Me.Controls.Add(Me.LabelInterval)
        Me.Font = Nothing
        Me.Name = "SamplingSettingTab"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ComboBoxInterval As System.Windows.Forms.ComboBox
    Friend WithEvents LabelInterval As System.Windows.Forms.Label

End Class
End Namespace
