Namespace Wizard.Forms.PID
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FunctionTab1
    Inherits BaseEditControl

    'Control はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FunctionTab1))
        Me.pnlEdit = New System.Windows.Forms.Panel
        Me.nudA078 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.nudA062 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.nudA061 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblMsg2 = New System.Windows.Forms.Label
        Me.lblMsg1 = New System.Windows.Forms.Label
        Me.lblA062Unit = New System.Windows.Forms.Label
        Me.lblMsg3 = New System.Windows.Forms.Label
        Me.lblA078Unit = New System.Windows.Forms.Label
        Me.lblA061Unit = New System.Windows.Forms.Label
        Me.lblA061Name = New System.Windows.Forms.Label
        Me.lblA062Name = New System.Windows.Forms.Label
        Me.lblA078Name = New System.Windows.Forms.Label
        Me.pnlView = New System.Windows.Forms.Panel
        Me.nilLegend = New NationalInstruments.UI.WindowsForms.Legend
        Me.nigLegendSample = New NationalInstruments.UI.LegendItem
        Me.nigPlotSample = New NationalInstruments.UI.ComplexPlot
        Me.nigXAxis = New NationalInstruments.UI.ComplexXAxis
        Me.nigYAxis = New NationalInstruments.UI.ComplexYAxis
        Me.nigLegendRange = New NationalInstruments.UI.LegendItem
        Me.nigPlotLower = New NationalInstruments.UI.ComplexPlot
        Me.lblGraphXCaption = New System.Windows.Forms.Label
        Me.nigGraph = New NationalInstruments.UI.WindowsForms.ComplexGraph
        Me.nigPlotUpper = New NationalInstruments.UI.ComplexPlot
        Me.lblGraphYCaption = New Draviria.Inverter.Wizard.Controls.RotateLabel
        Me.lblOutput = New System.Windows.Forms.Label
        Me.lblExample = New System.Windows.Forms.Label
        Me.pnlEdit.SuspendLayout()
        CType(Me.nudA078, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudA062, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudA061, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlView.SuspendLayout()
        CType(Me.nilLegend, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nigGraph, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.AccessibleDescription = Nothing
        Me.pnlEdit.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEdit, "pnlEdit")
        Me.pnlEdit.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEdit.BackgroundImage = Nothing
        Me.pnlEdit.Controls.Add(Me.nudA078)
        Me.pnlEdit.Controls.Add(Me.nudA062)
        Me.pnlEdit.Controls.Add(Me.nudA061)
        Me.pnlEdit.Controls.Add(Me.lblMsg2)
        Me.pnlEdit.Controls.Add(Me.lblMsg1)
        Me.pnlEdit.Controls.Add(Me.lblA062Unit)
        Me.pnlEdit.Controls.Add(Me.lblMsg3)
        Me.pnlEdit.Controls.Add(Me.lblA078Unit)
        Me.pnlEdit.Controls.Add(Me.lblA061Unit)
        Me.pnlEdit.Controls.Add(Me.lblA061Name)
        Me.pnlEdit.Controls.Add(Me.lblA062Name)
        Me.pnlEdit.Controls.Add(Me.lblA078Name)
        Me.pnlEdit.Font = Nothing
        Me.pnlEdit.Name = "pnlEdit"
        '
        'nudA078
        '
        Me.nudA078.AccessibleDescription = Nothing
        Me.nudA078.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA078, "nudA078")
        Me.nudA078.DecimalPlaces = 1
        Me.nudA078.ErrorColor = System.Drawing.Color.Empty
        Me.nudA078.Font = Nothing
        Me.nudA078.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA078.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA078.Name = "nudA078"
        Me.nudA078.PermissionValues = Nothing
        Me.nudA078.ValueText = "0.0"
        '
        'nudA062
        '
        Me.nudA062.AccessibleDescription = Nothing
        Me.nudA062.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA062, "nudA062")
        Me.nudA062.DecimalPlaces = 1
        Me.nudA062.ErrorColor = System.Drawing.Color.Empty
        Me.nudA062.Font = Nothing
        Me.nudA062.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA062.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA062.Name = "nudA062"
        Me.nudA062.PermissionValues = Nothing
        Me.nudA062.ValueText = "0.0"
        '
        'nudA061
        '
        Me.nudA061.AccessibleDescription = Nothing
        Me.nudA061.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA061, "nudA061")
        Me.nudA061.DecimalPlaces = 1
        Me.nudA061.ErrorColor = System.Drawing.Color.Empty
        Me.nudA061.Font = Nothing
        Me.nudA061.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA061.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA061.Name = "nudA061"
        Me.nudA061.PermissionValues = Nothing
        Me.nudA061.ValueText = "0.0"
        '
        'lblMsg2
        '
        Me.lblMsg2.AccessibleDescription = Nothing
        Me.lblMsg2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsg2, "lblMsg2")
        Me.lblMsg2.AutoEllipsis = True
        Me.lblMsg2.Font = Nothing
        Me.lblMsg2.Name = "lblMsg2"
        '
        'lblMsg1
        '
        Me.lblMsg1.AccessibleDescription = Nothing
        Me.lblMsg1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsg1, "lblMsg1")
        Me.lblMsg1.AutoEllipsis = True
        Me.lblMsg1.Font = Nothing
        Me.lblMsg1.Name = "lblMsg1"
        '
        'lblA062Unit
        '
        Me.lblA062Unit.AccessibleDescription = Nothing
        Me.lblA062Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA062Unit, "lblA062Unit")
        Me.lblA062Unit.AutoEllipsis = True
        Me.lblA062Unit.Font = Nothing
        Me.lblA062Unit.Name = "lblA062Unit"
        '
        'lblMsg3
        '
        Me.lblMsg3.AccessibleDescription = Nothing
        Me.lblMsg3.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsg3, "lblMsg3")
        Me.lblMsg3.AutoEllipsis = True
        Me.lblMsg3.Font = Nothing
        Me.lblMsg3.Name = "lblMsg3"
        '
        'lblA078Unit
        '
        Me.lblA078Unit.AccessibleDescription = Nothing
        Me.lblA078Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA078Unit, "lblA078Unit")
        Me.lblA078Unit.AutoEllipsis = True
        Me.lblA078Unit.Font = Nothing
        Me.lblA078Unit.Name = "lblA078Unit"
        '
        'lblA061Unit
        '
        Me.lblA061Unit.AccessibleDescription = Nothing
        Me.lblA061Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA061Unit, "lblA061Unit")
        Me.lblA061Unit.AutoEllipsis = True
        Me.lblA061Unit.Font = Nothing
        Me.lblA061Unit.Name = "lblA061Unit"
        '
        'lblA061Name
        '
        Me.lblA061Name.AccessibleDescription = Nothing
        Me.lblA061Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA061Name, "lblA061Name")
        Me.lblA061Name.AutoEllipsis = True
        Me.lblA061Name.Font = Nothing
        Me.lblA061Name.Name = "lblA061Name"
        Me.lblA061Name.UseMnemonic = False
        '
        'lblA062Name
        '
        Me.lblA062Name.AccessibleDescription = Nothing
        Me.lblA062Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA062Name, "lblA062Name")
        Me.lblA062Name.AutoEllipsis = True
        Me.lblA062Name.Font = Nothing
        Me.lblA062Name.Name = "lblA062Name"
        Me.lblA062Name.UseMnemonic = False
        '
        'lblA078Name
        '
        Me.lblA078Name.AccessibleDescription = Nothing
        Me.lblA078Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA078Name, "lblA078Name")
        Me.lblA078Name.AutoEllipsis = True
        Me.lblA078Name.Font = Nothing
        Me.lblA078Name.Name = "lblA078Name"
        Me.lblA078Name.UseMnemonic = False
        '
        'pnlView
        '
        Me.pnlView.AccessibleDescription = Nothing
        Me.pnlView.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlView, "pnlView")
        Me.pnlView.BackColor = System.Drawing.Color.White
        Me.pnlView.BackgroundImage = Nothing
        Me.pnlView.Controls.Add(Me.nilLegend)
        Me.pnlView.Controls.Add(Me.lblGraphXCaption)
        Me.pnlView.Controls.Add(Me.nigGraph)
        Me.pnlView.Controls.Add(Me.lblGraphYCaption)
        Me.pnlView.Controls.Add(Me.lblOutput)
        Me.pnlView.Controls.Add(Me.lblExample)
        Me.pnlView.Font = Nothing
        Me.pnlView.Name = "pnlView"
        '
        'nilLegend
        '
        Me.nilLegend.AccessibleDescription = Nothing
        Me.nilLegend.AccessibleName = Nothing
        resources.ApplyResources(Me.nilLegend, "nilLegend")
        Me.nilLegend.BackgroundImage = Nothing
        Me.nilLegend.Font = Nothing
        Me.nilLegend.Items.AddRange(New NationalInstruments.UI.LegendItem() {Me.nigLegendSample, Me.nigLegendRange})
        Me.nilLegend.Name = "nilLegend"
        Me.nilLegend.TabStop = False
        '
        'nigLegendSample
        '
        Me.nigLegendSample.Source = Me.nigPlotSample
        '
        'nigPlotSample
        '
        Me.nigPlotSample.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.nigPlotSample.LineStyle = NationalInstruments.UI.LineStyle.Dash
        Me.nigPlotSample.LineWidth = 2.0!
        Me.nigPlotSample.XAxis = Me.nigXAxis
        Me.nigPlotSample.YAxis = Me.nigYAxis
        '
        'nigXAxis
        '
        Me.nigXAxis.AutoSpacing = False
        Me.nigXAxis.CaptionVisible = False
        Me.nigXAxis.MajorDivisions.GridColor = System.Drawing.Color.DodgerBlue
        Me.nigXAxis.MajorDivisions.GridLineStyle = NationalInstruments.UI.LineStyle.Dot
        Me.nigXAxis.MajorDivisions.GridVisible = True
        Me.nigXAxis.MajorDivisions.Interval = 10
        Me.nigXAxis.MajorDivisions.LineWidth = 1.5!
        Me.nigXAxis.MajorDivisions.TickLength = 4.0!
        Me.nigXAxis.Mode = NationalInstruments.UI.AxisMode.Fixed
        Me.nigXAxis.OriginLineColor = System.Drawing.Color.DodgerBlue
        Me.nigXAxis.OriginLineVisible = False
        Me.nigXAxis.Range = New NationalInstruments.UI.Range(0, 60)
        '
        'nigYAxis
        '
        Me.nigYAxis.AutoSpacing = False
        Me.nigYAxis.CaptionFont = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte), True)
        Me.nigYAxis.CaptionVisible = False
        Me.nigYAxis.MajorDivisions.GridColor = System.Drawing.Color.DodgerBlue
        Me.nigYAxis.MajorDivisions.GridLineStyle = NationalInstruments.UI.LineStyle.Dot
        Me.nigYAxis.MajorDivisions.GridVisible = True
        Me.nigYAxis.MajorDivisions.Interval = 20
        Me.nigYAxis.MajorDivisions.TickLength = 4.0!
        Me.nigYAxis.Mode = NationalInstruments.UI.AxisMode.Fixed
        Me.nigYAxis.OriginLineColor = System.Drawing.Color.DodgerBlue
        Me.nigYAxis.OriginLineVisible = False
        Me.nigYAxis.Range = New NationalInstruments.UI.Range(0, 100)
        '
        'nigLegendRange
        '
        Me.nigLegendRange.Source = Me.nigPlotLower
        '
        'nigPlotLower
        '
        Me.nigPlotLower.LineWidth = 2.0!
        Me.nigPlotLower.XAxis = Me.nigXAxis
        Me.nigPlotLower.YAxis = Me.nigYAxis
        '
        'lblGraphXCaption
        '
        Me.lblGraphXCaption.AccessibleDescription = Nothing
        Me.lblGraphXCaption.AccessibleName = Nothing
        resources.ApplyResources(Me.lblGraphXCaption, "lblGraphXCaption")
        Me.lblGraphXCaption.AutoEllipsis = True
        Me.lblGraphXCaption.Font = Nothing
        Me.lblGraphXCaption.Name = "lblGraphXCaption"
        '
        'nigGraph
        '
        Me.nigGraph.AccessibleDescription = Nothing
        Me.nigGraph.AccessibleName = Nothing
        resources.ApplyResources(Me.nigGraph, "nigGraph")
        Me.nigGraph.BackgroundImage = Nothing
        Me.nigGraph.Font = Nothing
        Me.nigGraph.InteractionMode = NationalInstruments.UI.ComplexGraphInteractionModes.None
        Me.nigGraph.Name = "nigGraph"
        Me.nigGraph.Plots.AddRange(New NationalInstruments.UI.ComplexPlot() {Me.nigPlotSample, Me.nigPlotLower, Me.nigPlotUpper})
        Me.nigGraph.TabStop = False
        Me.nigGraph.XAxes.AddRange(New NationalInstruments.UI.ComplexXAxis() {Me.nigXAxis})
        Me.nigGraph.YAxes.AddRange(New NationalInstruments.UI.ComplexYAxis() {Me.nigYAxis})
        Me.nigGraph.ZoomAnimation = False
        '
        'nigPlotUpper
        '
        Me.nigPlotUpper.LineWidth = 2.0!
        Me.nigPlotUpper.XAxis = Me.nigXAxis
        Me.nigPlotUpper.YAxis = Me.nigYAxis
        '
        'lblGraphYCaption
        '
        Me.lblGraphYCaption.AccessibleDescription = Nothing
        Me.lblGraphYCaption.AccessibleName = Nothing
        resources.ApplyResources(Me.lblGraphYCaption, "lblGraphYCaption")
        Me.lblGraphYCaption.BackgroundImage = Nothing
        Me.lblGraphYCaption.Font = Nothing
        Me.lblGraphYCaption.Name = "lblGraphYCaption"
        Me.lblGraphYCaption.TabStop = False
        Me.lblGraphYCaption.TextAngle = 270.0!
        '
        'lblOutput
        '
        Me.lblOutput.AccessibleDescription = Nothing
        Me.lblOutput.AccessibleName = Nothing
        resources.ApplyResources(Me.lblOutput, "lblOutput")
        Me.lblOutput.AutoEllipsis = True
        Me.lblOutput.Font = Nothing
        Me.lblOutput.Name = "lblOutput"
        '
        'lblExample
        '
        Me.lblExample.AccessibleDescription = Nothing
        Me.lblExample.AccessibleName = Nothing
        resources.ApplyResources(Me.lblExample, "lblExample")
        Me.lblExample.AutoEllipsis = True
        Me.lblExample.Font = Nothing
        Me.lblExample.Name = "lblExample"
        '
        'FunctionTab1
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.pnlView)
        Me.Controls.Add(Me.pnlEdit)
        Me.Font = Nothing
        Me.Name = "FunctionTab1"
        Me.pnlEdit.ResumeLayout(False)
        CType(Me.nudA078, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudA062, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudA061, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlView.ResumeLayout(False)
        Me.pnlView.PerformLayout()
        CType(Me.nilLegend, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nigGraph, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlEdit As System.Windows.Forms.Panel
    Friend WithEvents nudA078 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents nudA062 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents nudA061 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents lblMsg2 As System.Windows.Forms.Label
    Friend WithEvents lblMsg1 As System.Windows.Forms.Label
    Friend WithEvents lblA062Unit As System.Windows.Forms.Label
    Friend WithEvents lblMsg3 As System.Windows.Forms.Label
    Friend WithEvents lblA078Unit As System.Windows.Forms.Label
    Friend WithEvents lblA061Name As System.Windows.Forms.Label
    Friend WithEvents lblA061Unit As System.Windows.Forms.Label
    Friend WithEvents lblA062Name As System.Windows.Forms.Label
    Friend WithEvents lblA078Name As System.Windows.Forms.Label
    Friend WithEvents pnlView As System.Windows.Forms.Panel
    Friend WithEvents lblGraphYCaption As Draviria.Inverter.Wizard.Controls.RotateLabel
    Friend WithEvents nigGraph As NationalInstruments.UI.WindowsForms.ComplexGraph
    Friend WithEvents nigPlotSample As NationalInstruments.UI.ComplexPlot
    Friend WithEvents nigXAxis As NationalInstruments.UI.ComplexXAxis
    Friend WithEvents nigYAxis As NationalInstruments.UI.ComplexYAxis
    Friend WithEvents nilLegend As NationalInstruments.UI.WindowsForms.Legend
    Friend WithEvents nigLegendSample As NationalInstruments.UI.LegendItem
    Friend WithEvents lblGraphXCaption As System.Windows.Forms.Label
    Friend WithEvents nigPlotLower As NationalInstruments.UI.ComplexPlot
    Friend WithEvents nigPlotUpper As NationalInstruments.UI.ComplexPlot
    Friend WithEvents nigLegendRange As NationalInstruments.UI.LegendItem
    Friend WithEvents lblOutput As System.Windows.Forms.Label
    Friend WithEvents lblExample As System.Windows.Forms.Label

End Class
End Namespace
