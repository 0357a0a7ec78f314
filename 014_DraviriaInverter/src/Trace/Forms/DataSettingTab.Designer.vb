Namespace Trace.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataSettingTab
    Inherits Draviria.Inverter.Trace.Forms.BaseSettingTab

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataSettingTab))
        Me.UpDownDataCount = New System.Windows.Forms.NumericUpDown()
        Me.FlowLayoutPanelData = New System.Windows.Forms.FlowLayoutPanel()
        Me.LabelTraceDataNum = New System.Windows.Forms.Label()
        CType(Me.UpDownDataCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UpDownDataCount
        '
        Me.UpDownDataCount.AccessibleDescription = Nothing
        Me.UpDownDataCount.AccessibleName = Nothing
        resources.ApplyResources(Me.UpDownDataCount, "UpDownDataCount")
        Me.UpDownDataCount.Font = Nothing
        Me.UpDownDataCount.Name = "UpDownDataCount"
        '
        'FlowLayoutPanelData
        '
        Me.FlowLayoutPanelData.AccessibleDescription = Nothing
        Me.FlowLayoutPanelData.AccessibleName = Nothing
        resources.ApplyResources(Me.FlowLayoutPanelData, "FlowLayoutPanelData")
        Me.FlowLayoutPanelData.BackgroundImage = Nothing
        Me.FlowLayoutPanelData.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FlowLayoutPanelData.Font = Nothing
        Me.FlowLayoutPanelData.Name = "FlowLayoutPanelData"
        '
        'LabelTraceDataNum
        '
        Me.LabelTraceDataNum.AccessibleDescription = Nothing
        Me.LabelTraceDataNum.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelTraceDataNum, "LabelTraceDataNum")
        Me.LabelTraceDataNum.AutoEllipsis = True
        Me.LabelTraceDataNum.Font = Nothing
        Me.LabelTraceDataNum.Name = "LabelTraceDataNum"
        '
        'DataSettingTab
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.UpDownDataCount)
        Me.Controls.Add(Me.FlowLayoutPanelData)
        Me.Controls.Add(Me.LabelTraceDataNum)
        Me.Font = Nothing
        Me.Name = "DataSettingTab"
        CType(Me.UpDownDataCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UpDownDataCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents FlowLayoutPanelData As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents LabelTraceDataNum As System.Windows.Forms.Label

End Class
End Namespace
