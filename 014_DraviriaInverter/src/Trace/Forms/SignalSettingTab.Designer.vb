Namespace Trace.Forms
<System.Runtime.InteropServices.ComVisible(False)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SignalSettingTab
    Inherits Draviria.Inverter.Trace.Forms.BaseSettingTab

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SignalSettingTab))
        Me.UpDownSigCount = New System.Windows.Forms.NumericUpDown
        Me.FlowLayoutPanelSig = New System.Windows.Forms.FlowLayoutPanel
        Me.LabelSigCount = New System.Windows.Forms.Label
        CType(Me.UpDownSigCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UpDownSigCount
        '
        Me.UpDownSigCount.AccessibleDescription = Nothing
        Me.UpDownSigCount.AccessibleName = Nothing
        resources.ApplyResources(Me.UpDownSigCount, "UpDownSigCount")
        Me.UpDownSigCount.Font = Nothing
        Me.UpDownSigCount.Name = "UpDownSigCount"
        '
        'FlowLayoutPanelSig
        '
        Me.FlowLayoutPanelSig.AccessibleDescription = Nothing
        Me.FlowLayoutPanelSig.AccessibleName = Nothing
        resources.ApplyResources(Me.FlowLayoutPanelSig, "FlowLayoutPanelSig")
        Me.FlowLayoutPanelSig.BackgroundImage = Nothing
        Me.FlowLayoutPanelSig.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FlowLayoutPanelSig.Font = Nothing
        Me.FlowLayoutPanelSig.Name = "FlowLayoutPanelSig"
        '
        'LabelSigCount
        '
        Me.LabelSigCount.AccessibleDescription = Nothing
        Me.LabelSigCount.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelSigCount, "LabelSigCount")
        Me.LabelSigCount.AutoEllipsis = True
        Me.LabelSigCount.Font = Nothing
        Me.LabelSigCount.Name = "LabelSigCount"
        '
        'SignalSettingTab
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.UpDownSigCount)
        Me.Controls.Add(Me.FlowLayoutPanelSig)
        Me.Controls.Add(Me.LabelSigCount)
        Me.Font = Nothing
        Me.Name = "SignalSettingTab"
        CType(Me.UpDownSigCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UpDownSigCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents FlowLayoutPanelSig As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents LabelSigCount As System.Windows.Forms.Label

End Class
End Namespace
