Namespace Wizard.Forms.PID
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InputTab3
    Inherits BaseEditControl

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InputTab3))
        Me.nudA103 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.pnlA102 = New System.Windows.Forms.Panel
        Me.nudA102 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblA102 = New System.Windows.Forms.Label
        Me.lblMsg1 = New System.Windows.Forms.Label
        Me.lblRange = New System.Windows.Forms.Label
        Me.pnlA101 = New System.Windows.Forms.Panel
        Me.nudA101 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblA101 = New System.Windows.Forms.Label
        Me.lblA103 = New System.Windows.Forms.Label
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblY = New System.Windows.Forms.Label
        Me.pnlView = New System.Windows.Forms.Panel
        Me.lblGraphXCaption = New System.Windows.Forms.Label
        Me.nigGraph = New NationalInstruments.UI.WindowsForms.ComplexGraph
        Me.nigPlot = New NationalInstruments.UI.ComplexPlot
        Me.nigXAxis = New NationalInstruments.UI.ComplexXAxis
        Me.nigYAxis = New NationalInstruments.UI.ComplexYAxis
        Me.lblGraphYCaption = New Draviria.Inverter.Wizard.Controls.RotateLabel
        Me.pnlA104 = New System.Windows.Forms.Panel
        Me.nudA104 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblA104 = New System.Windows.Forms.Label
        Me.lblA105Name = New System.Windows.Forms.Label
        Me.lblEnd = New System.Windows.Forms.Label
        Me.lblX = New System.Windows.Forms.Label
        Me.cmbA105 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.pnlEdit = New System.Windows.Forms.Panel
        Me.nudA016 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblA016Name = New System.Windows.Forms.Label
        Me.lblA016Unit = New System.Windows.Forms.Label
        Me.tlpEdit = New System.Windows.Forms.TableLayoutPanel
        Me.lblStart = New System.Windows.Forms.Label
        Me.pnlA103 = New System.Windows.Forms.Panel
        Me.lblXRange = New System.Windows.Forms.Label
        Me.lblYRange = New System.Windows.Forms.Label
        CType(Me.nudA103, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlA102.SuspendLayout()
        CType(Me.nudA102, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlA101.SuspendLayout()
        CType(Me.nudA101, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlView.SuspendLayout()
        CType(Me.nigGraph, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlA104.SuspendLayout()
        CType(Me.nudA104, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlEdit.SuspendLayout()
        CType(Me.nudA016, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpEdit.SuspendLayout()
        Me.pnlA103.SuspendLayout()
        Me.SuspendLayout()
        '
        'nudA103
        '
        Me.nudA103.AccessibleDescription = Nothing
        Me.nudA103.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA103, "nudA103")
        Me.nudA103.ErrorColor = System.Drawing.Color.Empty
        Me.nudA103.Font = Nothing
        Me.nudA103.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA103.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA103.Name = "nudA103"
        Me.nudA103.PermissionValues = Nothing
        Me.nudA103.ValueText = "0"
        '
        'pnlA102
        '
        Me.pnlA102.AccessibleDescription = Nothing
        Me.pnlA102.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlA102, "pnlA102")
        Me.pnlA102.BackgroundImage = Nothing
        Me.pnlA102.Controls.Add(Me.nudA102)
        Me.pnlA102.Controls.Add(Me.lblA102)
        Me.pnlA102.Font = Nothing
        Me.pnlA102.Name = "pnlA102"
        '
        'nudA102
        '
        Me.nudA102.AccessibleDescription = Nothing
        Me.nudA102.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA102, "nudA102")
        Me.nudA102.DecimalPlaces = 2
        Me.nudA102.ErrorColor = System.Drawing.Color.Empty
        Me.nudA102.Font = Nothing
        Me.nudA102.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA102.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA102.Name = "nudA102"
        Me.nudA102.PermissionValues = Nothing
        Me.nudA102.ValueText = "0.00"
        '
        'lblA102
        '
        Me.lblA102.AccessibleDescription = Nothing
        Me.lblA102.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA102, "lblA102")
        Me.lblA102.Font = Nothing
        Me.lblA102.Name = "lblA102"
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
        'lblRange
        '
        Me.lblRange.AccessibleDescription = Nothing
        Me.lblRange.AccessibleName = Nothing
        resources.ApplyResources(Me.lblRange, "lblRange")
        Me.lblRange.AutoEllipsis = True
        Me.lblRange.Font = Nothing
        Me.lblRange.Name = "lblRange"
        '
        'pnlA101
        '
        Me.pnlA101.AccessibleDescription = Nothing
        Me.pnlA101.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlA101, "pnlA101")
        Me.pnlA101.BackgroundImage = Nothing
        Me.pnlA101.Controls.Add(Me.nudA101)
        Me.pnlA101.Controls.Add(Me.lblA101)
        Me.pnlA101.Font = Nothing
        Me.pnlA101.Name = "pnlA101"
        '
        'nudA101
        '
        Me.nudA101.AccessibleDescription = Nothing
        Me.nudA101.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA101, "nudA101")
        Me.nudA101.DecimalPlaces = 2
        Me.nudA101.ErrorColor = System.Drawing.Color.Empty
        Me.nudA101.Font = Nothing
        Me.nudA101.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA101.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA101.Name = "nudA101"
        Me.nudA101.PermissionValues = Nothing
        Me.nudA101.ValueText = "0.00"
        '
        'lblA101
        '
        Me.lblA101.AccessibleDescription = Nothing
        Me.lblA101.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA101, "lblA101")
        Me.lblA101.Font = Nothing
        Me.lblA101.Name = "lblA101"
        '
        'lblA103
        '
        Me.lblA103.AccessibleDescription = Nothing
        Me.lblA103.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA103, "lblA103")
        Me.lblA103.Font = Nothing
        Me.lblA103.Name = "lblA103"
        '
        'lblDescription
        '
        Me.lblDescription.AccessibleDescription = Nothing
        Me.lblDescription.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.AutoEllipsis = True
        Me.lblDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDescription.Font = Nothing
        Me.lblDescription.Name = "lblDescription"
        '
        'lblY
        '
        Me.lblY.AccessibleDescription = Nothing
        Me.lblY.AccessibleName = Nothing
        resources.ApplyResources(Me.lblY, "lblY")
        Me.lblY.AutoEllipsis = True
        Me.lblY.Font = Nothing
        Me.lblY.Name = "lblY"
        '
        'pnlView
        '
        Me.pnlView.AccessibleDescription = Nothing
        Me.pnlView.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlView, "pnlView")
        Me.pnlView.BackColor = System.Drawing.Color.White
        Me.pnlView.BackgroundImage = Nothing
        Me.pnlView.Controls.Add(Me.lblGraphXCaption)
        Me.pnlView.Controls.Add(Me.nigGraph)
        Me.pnlView.Controls.Add(Me.lblGraphYCaption)
        Me.pnlView.Font = Nothing
        Me.pnlView.Name = "pnlView"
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
        Me.nigGraph.InteractionMode = CType(0, NationalInstruments.UI.ComplexGraphInteractionModes)
        Me.nigGraph.Name = "nigGraph"
        Me.nigGraph.Plots.AddRange(New NationalInstruments.UI.ComplexPlot() {Me.nigPlot})
        Me.nigGraph.TabStop = False
        Me.nigGraph.XAxes.AddRange(New NationalInstruments.UI.ComplexXAxis() {Me.nigXAxis})
        Me.nigGraph.YAxes.AddRange(New NationalInstruments.UI.ComplexYAxis() {Me.nigYAxis})
        Me.nigGraph.ZoomAnimation = False
        '
        'nigPlot
        '
        Me.nigPlot.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.nigPlot.LineWidth = 2.0!
        Me.nigPlot.XAxis = Me.nigXAxis
        Me.nigPlot.YAxis = Me.nigYAxis
        '
        'nigXAxis
        '
        Me.nigXAxis.AutoSpacing = False
        Me.nigXAxis.CaptionVisible = False
        Me.nigXAxis.MajorDivisions.GridColor = System.Drawing.Color.DodgerBlue
        Me.nigXAxis.MajorDivisions.GridLineStyle = NationalInstruments.UI.LineStyle.Dot
        Me.nigXAxis.MajorDivisions.GridVisible = True
        Me.nigXAxis.MajorDivisions.Interval = 20
        Me.nigXAxis.MajorDivisions.LineWidth = 1.5!
        Me.nigXAxis.MajorDivisions.TickLength = 4.0!
        Me.nigXAxis.Mode = CType(0, NationalInstruments.UI.AxisMode)
        Me.nigXAxis.OriginLineColor = System.Drawing.Color.DodgerBlue
        Me.nigXAxis.OriginLineVisible = False
        Me.nigXAxis.Range = New NationalInstruments.UI.Range(0, 100)
        '
        'nigYAxis
        '
        Me.nigYAxis.AutoSpacing = False
        Me.nigYAxis.CaptionFont = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte), True)
        Me.nigYAxis.CaptionVisible = False
        Me.nigYAxis.MajorDivisions.GridColor = System.Drawing.Color.DodgerBlue
        Me.nigYAxis.MajorDivisions.GridLineStyle = NationalInstruments.UI.LineStyle.Dot
        Me.nigYAxis.MajorDivisions.GridVisible = True
        Me.nigYAxis.MajorDivisions.Interval = 80
        Me.nigYAxis.MajorDivisions.TickLength = 4.0!
        Me.nigYAxis.Mode = CType(0, NationalInstruments.UI.AxisMode)
        Me.nigYAxis.OriginLineColor = System.Drawing.Color.DodgerBlue
        Me.nigYAxis.OriginLineVisible = False
        Me.nigYAxis.Range = New NationalInstruments.UI.Range(0, 400)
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
        'pnlA104
        '
        Me.pnlA104.AccessibleDescription = Nothing
        Me.pnlA104.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlA104, "pnlA104")
        Me.pnlA104.BackgroundImage = Nothing
        Me.pnlA104.Controls.Add(Me.nudA104)
        Me.pnlA104.Controls.Add(Me.lblA104)
        Me.pnlA104.Font = Nothing
        Me.pnlA104.Name = "pnlA104"
        '
        'nudA104
        '
        Me.nudA104.AccessibleDescription = Nothing
        Me.nudA104.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA104, "nudA104")
        Me.nudA104.ErrorColor = System.Drawing.Color.Empty
        Me.nudA104.Font = Nothing
        Me.nudA104.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA104.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA104.Name = "nudA104"
        Me.nudA104.PermissionValues = Nothing
        Me.nudA104.ValueText = "0"
        '
        'lblA104
        '
        Me.lblA104.AccessibleDescription = Nothing
        Me.lblA104.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA104, "lblA104")
        Me.lblA104.Font = Nothing
        Me.lblA104.Name = "lblA104"
        '
        'lblA105Name
        '
        Me.lblA105Name.AccessibleDescription = Nothing
        Me.lblA105Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA105Name, "lblA105Name")
        Me.lblA105Name.AutoEllipsis = True
        Me.lblA105Name.Font = Nothing
        Me.lblA105Name.Name = "lblA105Name"
        Me.lblA105Name.UseMnemonic = False
        '
        'lblEnd
        '
        Me.lblEnd.AccessibleDescription = Nothing
        Me.lblEnd.AccessibleName = Nothing
        resources.ApplyResources(Me.lblEnd, "lblEnd")
        Me.lblEnd.AutoEllipsis = True
        Me.lblEnd.Font = Nothing
        Me.lblEnd.Name = "lblEnd"
        '
        'lblX
        '
        Me.lblX.AccessibleDescription = Nothing
        Me.lblX.AccessibleName = Nothing
        resources.ApplyResources(Me.lblX, "lblX")
        Me.lblX.AutoEllipsis = True
        Me.lblX.Font = Nothing
        Me.lblX.Name = "lblX"
        '
        'cmbA105
        '
        Me.cmbA105.AccessibleDescription = Nothing
        Me.cmbA105.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbA105, "cmbA105")
        Me.cmbA105.BackColor = System.Drawing.Color.Gold
        Me.cmbA105.BackgroundImage = Nothing
        Me.cmbA105.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbA105.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbA105.ErrorColor = System.Drawing.Color.Gold
        Me.cmbA105.Font = Nothing
        Me.cmbA105.FormattingEnabled = True
        Me.cmbA105.Name = "cmbA105"
        Me.cmbA105.SelectedValue = -1
        '
        'pnlEdit
        '
        Me.pnlEdit.AccessibleDescription = Nothing
        Me.pnlEdit.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEdit, "pnlEdit")
        Me.pnlEdit.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEdit.BackgroundImage = Nothing
        Me.pnlEdit.Controls.Add(Me.nudA016)
        Me.pnlEdit.Controls.Add(Me.lblA016Name)
        Me.pnlEdit.Controls.Add(Me.lblA016Unit)
        Me.pnlEdit.Controls.Add(Me.cmbA105)
        Me.pnlEdit.Controls.Add(Me.tlpEdit)
        Me.pnlEdit.Controls.Add(Me.lblMsg1)
        Me.pnlEdit.Controls.Add(Me.lblDescription)
        Me.pnlEdit.Controls.Add(Me.lblA105Name)
        Me.pnlEdit.Font = Nothing
        Me.pnlEdit.Name = "pnlEdit"
        '
        'nudA016
        '
        Me.nudA016.AccessibleDescription = Nothing
        Me.nudA016.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA016, "nudA016")
        Me.nudA016.ErrorColor = System.Drawing.Color.Empty
        Me.nudA016.Font = Nothing
        Me.nudA016.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA016.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA016.Name = "nudA016"
        Me.nudA016.PermissionValues = Nothing
        Me.nudA016.ValueText = "0"
        '
        'lblA016Name
        '
        Me.lblA016Name.AccessibleDescription = Nothing
        Me.lblA016Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA016Name, "lblA016Name")
        Me.lblA016Name.AutoEllipsis = True
        Me.lblA016Name.Font = Nothing
        Me.lblA016Name.Name = "lblA016Name"
        Me.lblA016Name.UseMnemonic = False
        '
        'lblA016Unit
        '
        Me.lblA016Unit.AccessibleDescription = Nothing
        Me.lblA016Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA016Unit, "lblA016Unit")
        Me.lblA016Unit.AutoEllipsis = True
        Me.lblA016Unit.Font = Nothing
        Me.lblA016Unit.Name = "lblA016Unit"
        '
        'tlpEdit
        '
        Me.tlpEdit.AccessibleDescription = Nothing
        Me.tlpEdit.AccessibleName = Nothing
        resources.ApplyResources(Me.tlpEdit, "tlpEdit")
        Me.tlpEdit.BackgroundImage = Nothing
        Me.tlpEdit.Controls.Add(Me.pnlA104, 2, 1)
        Me.tlpEdit.Controls.Add(Me.pnlA102, 2, 2)
        Me.tlpEdit.Controls.Add(Me.lblRange, 3, 0)
        Me.tlpEdit.Controls.Add(Me.pnlA101, 1, 2)
        Me.tlpEdit.Controls.Add(Me.lblY, 0, 2)
        Me.tlpEdit.Controls.Add(Me.lblEnd, 2, 0)
        Me.tlpEdit.Controls.Add(Me.lblX, 0, 1)
        Me.tlpEdit.Controls.Add(Me.lblStart, 1, 0)
        Me.tlpEdit.Controls.Add(Me.pnlA103, 1, 1)
        Me.tlpEdit.Controls.Add(Me.lblXRange, 3, 1)
        Me.tlpEdit.Controls.Add(Me.lblYRange, 3, 2)
        Me.tlpEdit.Font = Nothing
        Me.tlpEdit.Name = "tlpEdit"
        '
        'lblStart
        '
        Me.lblStart.AccessibleDescription = Nothing
        Me.lblStart.AccessibleName = Nothing
        resources.ApplyResources(Me.lblStart, "lblStart")
        Me.lblStart.AutoEllipsis = True
        Me.lblStart.Font = Nothing
        Me.lblStart.Name = "lblStart"
        '
        'pnlA103
        '
        Me.pnlA103.AccessibleDescription = Nothing
        Me.pnlA103.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlA103, "pnlA103")
        Me.pnlA103.BackgroundImage = Nothing
        Me.pnlA103.Controls.Add(Me.nudA103)
        Me.pnlA103.Controls.Add(Me.lblA103)
        Me.pnlA103.Font = Nothing
        Me.pnlA103.Name = "pnlA103"
        '
        'lblXRange
        '
        Me.lblXRange.AccessibleDescription = Nothing
        Me.lblXRange.AccessibleName = Nothing
        resources.ApplyResources(Me.lblXRange, "lblXRange")
        Me.lblXRange.AutoEllipsis = True
        Me.lblXRange.Font = Nothing
        Me.lblXRange.Name = "lblXRange"
        '
        'lblYRange
        '
        Me.lblYRange.AccessibleDescription = Nothing
        Me.lblYRange.AccessibleName = Nothing
        resources.ApplyResources(Me.lblYRange, "lblYRange")
        Me.lblYRange.AutoEllipsis = True
        Me.lblYRange.Font = Nothing
        Me.lblYRange.Name = "lblYRange"
        '
        'InputTab3
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.pnlView)
        Me.Controls.Add(Me.pnlEdit)
        Me.Font = Nothing
        Me.Name = "InputTab3"
        CType(Me.nudA103, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlA102.ResumeLayout(False)
        Me.pnlA102.PerformLayout()
        CType(Me.nudA102, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlA101.ResumeLayout(False)
        Me.pnlA101.PerformLayout()
        CType(Me.nudA101, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlView.ResumeLayout(False)
        Me.pnlView.PerformLayout()
        CType(Me.nigGraph, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlA104.ResumeLayout(False)
        Me.pnlA104.PerformLayout()
        CType(Me.nudA104, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEdit.ResumeLayout(False)
        CType(Me.nudA016, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpEdit.ResumeLayout(False)
        Me.tlpEdit.PerformLayout()
        Me.pnlA103.ResumeLayout(False)
        Me.pnlA103.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents nudA103 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents pnlA102 As System.Windows.Forms.Panel
    Friend WithEvents nudA102 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents lblA102 As System.Windows.Forms.Label
    Friend WithEvents lblMsg1 As System.Windows.Forms.Label
    Friend WithEvents lblRange As System.Windows.Forms.Label
    Friend WithEvents pnlA101 As System.Windows.Forms.Panel
    Friend WithEvents nudA101 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents lblA101 As System.Windows.Forms.Label
    Friend WithEvents lblA103 As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblY As System.Windows.Forms.Label
    Friend WithEvents pnlView As System.Windows.Forms.Panel
    Friend WithEvents pnlA104 As System.Windows.Forms.Panel
    Friend WithEvents nudA104 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents lblA104 As System.Windows.Forms.Label
    Friend WithEvents lblA105Name As System.Windows.Forms.Label
    Friend WithEvents lblEnd As System.Windows.Forms.Label
    Friend WithEvents lblX As System.Windows.Forms.Label
    Friend WithEvents cmbA105 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents pnlEdit As System.Windows.Forms.Panel
    Friend WithEvents tlpEdit As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents pnlA103 As System.Windows.Forms.Panel
    Friend WithEvents lblXRange As System.Windows.Forms.Label
    Friend WithEvents lblYRange As System.Windows.Forms.Label
    Friend WithEvents lblGraphYCaption As Draviria.Inverter.Wizard.Controls.RotateLabel
    Friend WithEvents lblA016Unit As System.Windows.Forms.Label
    Friend WithEvents lblA016Name As System.Windows.Forms.Label
    Friend WithEvents nigGraph As NationalInstruments.UI.WindowsForms.ComplexGraph
    Friend WithEvents nigPlot As NationalInstruments.UI.ComplexPlot
    Friend WithEvents nigXAxis As NationalInstruments.UI.ComplexXAxis
    Friend WithEvents nigYAxis As NationalInstruments.UI.ComplexYAxis
    Friend WithEvents lblGraphXCaption As System.Windows.Forms.Label
    Friend WithEvents nudA016 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx

End Class
End Namespace
