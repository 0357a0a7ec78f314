Namespace Wizard.Forms.PID
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class InputTab2
    Inherits BaseEditControl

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InputTab2))
        Me.pnlEdit = New System.Windows.Forms.Panel()
        Me.nudA016 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx()
        Me.cmbA015 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList()
        Me.tlpEdit = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlA014 = New System.Windows.Forms.Panel()
        Me.nudA014 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx()
        Me.lblA014 = New System.Windows.Forms.Label()
        Me.pnlA012 = New System.Windows.Forms.Panel()
        Me.nudA012 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx()
        Me.lblA012 = New System.Windows.Forms.Label()
        Me.lblRange = New System.Windows.Forms.Label()
        Me.pnlA011 = New System.Windows.Forms.Panel()
        Me.nudA011 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx()
        Me.lblA011 = New System.Windows.Forms.Label()
        Me.lblY = New System.Windows.Forms.Label()
        Me.lblEnd = New System.Windows.Forms.Label()
        Me.lblX = New System.Windows.Forms.Label()
        Me.lblStart = New System.Windows.Forms.Label()
        Me.pnlA013 = New System.Windows.Forms.Panel()
        Me.nudA013 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx()
        Me.lblA013 = New System.Windows.Forms.Label()
        Me.lblXRange = New System.Windows.Forms.Label()
        Me.lblYRange = New System.Windows.Forms.Label()
        Me.lblMsg1 = New System.Windows.Forms.Label()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblA016Name = New System.Windows.Forms.Label()
        Me.lblA015Name = New System.Windows.Forms.Label()
        Me.lblA016Unit = New System.Windows.Forms.Label()
        Me.pnlView = New System.Windows.Forms.Panel()
        Me.lblGraphXCaption = New System.Windows.Forms.Label()
        Me.lblGraphYCaption = New Draviria.Inverter.Wizard.Controls.RotateLabel()
        Me.nigGraph = New NationalInstruments.UI.WindowsForms.ComplexGraph()
        Me.nigPlot = New NationalInstruments.UI.ComplexPlot()
        Me.nigXAxis = New NationalInstruments.UI.ComplexXAxis()
        Me.nigYAxis = New NationalInstruments.UI.ComplexYAxis()
        Me.WaveformPlot1 = New NationalInstruments.UI.WaveformPlot()
        Me.XAxis1 = New NationalInstruments.UI.XAxis()
        Me.YAxis1 = New NationalInstruments.UI.YAxis()
        Me.pnlEdit.SuspendLayout()
        CType(Me.nudA016, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpEdit.SuspendLayout()
        Me.pnlA014.SuspendLayout()
        CType(Me.nudA014, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlA012.SuspendLayout()
        CType(Me.nudA012, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlA011.SuspendLayout()
        CType(Me.nudA011, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlA013.SuspendLayout()
        CType(Me.nudA013, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlView.SuspendLayout()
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
        Me.pnlEdit.Controls.Add(Me.nudA016)
        Me.pnlEdit.Controls.Add(Me.cmbA015)
        Me.pnlEdit.Controls.Add(Me.tlpEdit)
        Me.pnlEdit.Controls.Add(Me.lblMsg1)
        Me.pnlEdit.Controls.Add(Me.lblDescription)
        Me.pnlEdit.Controls.Add(Me.lblA016Name)
        Me.pnlEdit.Controls.Add(Me.lblA015Name)
        Me.pnlEdit.Controls.Add(Me.lblA016Unit)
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
        'cmbA015
        '
        Me.cmbA015.AccessibleDescription = Nothing
        Me.cmbA015.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbA015, "cmbA015")
        Me.cmbA015.BackColor = System.Drawing.Color.Gold
        Me.cmbA015.BackgroundImage = Nothing
        Me.cmbA015.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbA015.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbA015.ErrorColor = System.Drawing.Color.Gold
        Me.cmbA015.Font = Nothing
        Me.cmbA015.FormattingEnabled = True
        Me.cmbA015.Name = "cmbA015"
        Me.cmbA015.SelectedValue = -1
        '
        'tlpEdit
        '
        Me.tlpEdit.AccessibleDescription = Nothing
        Me.tlpEdit.AccessibleName = Nothing
        resources.ApplyResources(Me.tlpEdit, "tlpEdit")
        Me.tlpEdit.BackgroundImage = Nothing
        Me.tlpEdit.Controls.Add(Me.pnlA014, 2, 1)
        Me.tlpEdit.Controls.Add(Me.pnlA012, 2, 2)
        Me.tlpEdit.Controls.Add(Me.lblRange, 3, 0)
        Me.tlpEdit.Controls.Add(Me.pnlA011, 1, 2)
        Me.tlpEdit.Controls.Add(Me.lblY, 0, 2)
        Me.tlpEdit.Controls.Add(Me.lblEnd, 2, 0)
        Me.tlpEdit.Controls.Add(Me.lblX, 0, 1)
        Me.tlpEdit.Controls.Add(Me.lblStart, 1, 0)
        Me.tlpEdit.Controls.Add(Me.pnlA013, 1, 1)
        Me.tlpEdit.Controls.Add(Me.lblXRange, 3, 1)
        Me.tlpEdit.Controls.Add(Me.lblYRange, 3, 2)
        Me.tlpEdit.Font = Nothing
        Me.tlpEdit.Name = "tlpEdit"
        '
        'pnlA014
        '
        Me.pnlA014.AccessibleDescription = Nothing
        Me.pnlA014.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlA014, "pnlA014")
        Me.pnlA014.BackgroundImage = Nothing
        Me.pnlA014.Controls.Add(Me.nudA014)
        Me.pnlA014.Controls.Add(Me.lblA014)
        Me.pnlA014.Font = Nothing
        Me.pnlA014.Name = "pnlA014"
        '
        'nudA014
        '
        Me.nudA014.AccessibleDescription = Nothing
        Me.nudA014.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA014, "nudA014")
        Me.nudA014.DecimalPlaces = 1
        Me.nudA014.ErrorColor = System.Drawing.Color.Gold
        Me.nudA014.Font = Nothing
        Me.nudA014.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA014.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA014.Name = "nudA014"
        Me.nudA014.PermissionValues = Nothing
        Me.nudA014.ValueText = "0.0"
        '
        'lblA014
        '
        Me.lblA014.AccessibleDescription = Nothing
        Me.lblA014.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA014, "lblA014")
        Me.lblA014.Font = Nothing
        Me.lblA014.Name = "lblA014"
        '
        'pnlA012
        '
        Me.pnlA012.AccessibleDescription = Nothing
        Me.pnlA012.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlA012, "pnlA012")
        Me.pnlA012.BackgroundImage = Nothing
        Me.pnlA012.Controls.Add(Me.nudA012)
        Me.pnlA012.Controls.Add(Me.lblA012)
        Me.pnlA012.Font = Nothing
        Me.pnlA012.Name = "pnlA012"
        '
        'nudA012
        '
        Me.nudA012.AccessibleDescription = Nothing
        Me.nudA012.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA012, "nudA012")
        Me.nudA012.DecimalPlaces = 1
        Me.nudA012.ErrorColor = System.Drawing.Color.Empty
        Me.nudA012.Font = Nothing
        Me.nudA012.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA012.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA012.Name = "nudA012"
        Me.nudA012.PermissionValues = Nothing
        Me.nudA012.ValueText = "0.0"
        '
        'lblA012
        '
        Me.lblA012.AccessibleDescription = Nothing
        Me.lblA012.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA012, "lblA012")
        Me.lblA012.Font = Nothing
        Me.lblA012.Name = "lblA012"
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
        'pnlA011
        '
        Me.pnlA011.AccessibleDescription = Nothing
        Me.pnlA011.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlA011, "pnlA011")
        Me.pnlA011.BackgroundImage = Nothing
        Me.pnlA011.Controls.Add(Me.nudA011)
        Me.pnlA011.Controls.Add(Me.lblA011)
        Me.pnlA011.Font = Nothing
        Me.pnlA011.Name = "pnlA011"
        '
        'nudA011
        '
        Me.nudA011.AccessibleDescription = Nothing
        Me.nudA011.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA011, "nudA011")
        Me.nudA011.DecimalPlaces = 1
        Me.nudA011.ErrorColor = System.Drawing.Color.Gold
        Me.nudA011.Font = Nothing
        Me.nudA011.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA011.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA011.Name = "nudA011"
        Me.nudA011.PermissionValues = Nothing
        Me.nudA011.ValueText = "0.0"
        '
        'lblA011
        '
        Me.lblA011.AccessibleDescription = Nothing
        Me.lblA011.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA011, "lblA011")
        Me.lblA011.Font = Nothing
        Me.lblA011.Name = "lblA011"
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
        'lblStart
        '
        Me.lblStart.AccessibleDescription = Nothing
        Me.lblStart.AccessibleName = Nothing
        resources.ApplyResources(Me.lblStart, "lblStart")
        Me.lblStart.AutoEllipsis = True
        Me.lblStart.Font = Nothing
        Me.lblStart.Name = "lblStart"
        '
        'pnlA013
        '
        Me.pnlA013.AccessibleDescription = Nothing
        Me.pnlA013.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlA013, "pnlA013")
        Me.pnlA013.BackgroundImage = Nothing
        Me.pnlA013.Controls.Add(Me.nudA013)
        Me.pnlA013.Controls.Add(Me.lblA013)
        Me.pnlA013.Font = Nothing
        Me.pnlA013.Name = "pnlA013"
        '
        'nudA013
        '
        Me.nudA013.AccessibleDescription = Nothing
        Me.nudA013.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA013, "nudA013")
        Me.nudA013.DecimalPlaces = 1
        Me.nudA013.ErrorColor = System.Drawing.Color.Empty
        Me.nudA013.Font = Nothing
        Me.nudA013.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA013.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA013.Name = "nudA013"
        Me.nudA013.PermissionValues = Nothing
        Me.nudA013.ValueText = "0.0"
        '
        'lblA013
        '
        Me.lblA013.AccessibleDescription = Nothing
        Me.lblA013.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA013, "lblA013")
        Me.lblA013.Font = Nothing
        Me.lblA013.Name = "lblA013"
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
        'lblMsg1
        '
        Me.lblMsg1.AccessibleDescription = Nothing
        Me.lblMsg1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsg1, "lblMsg1")
        Me.lblMsg1.AutoEllipsis = True
        Me.lblMsg1.Font = Nothing
        Me.lblMsg1.Name = "lblMsg1"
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
        'lblA015Name
        '
        Me.lblA015Name.AccessibleDescription = Nothing
        Me.lblA015Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA015Name, "lblA015Name")
        Me.lblA015Name.AutoEllipsis = True
        Me.lblA015Name.Font = Nothing
        Me.lblA015Name.Name = "lblA015Name"
        Me.lblA015Name.UseMnemonic = False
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
        'pnlView
        '
        Me.pnlView.AccessibleDescription = Nothing
        Me.pnlView.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlView, "pnlView")
        Me.pnlView.BackColor = System.Drawing.Color.White
        Me.pnlView.BackgroundImage = Nothing
        Me.pnlView.Controls.Add(Me.lblGraphXCaption)
        Me.pnlView.Controls.Add(Me.lblGraphYCaption)
        Me.pnlView.Controls.Add(Me.nigGraph)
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
        'nigGraph
        '
        Me.nigGraph.AccessibleDescription = Nothing
        Me.nigGraph.AccessibleName = Nothing
        resources.ApplyResources(Me.nigGraph, "nigGraph")
        Me.nigGraph.BackgroundImage = Nothing
        Me.nigGraph.Font = Nothing
        Me.nigGraph.InteractionMode = NationalInstruments.UI.ComplexGraphInteractionModes.None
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
        Me.nigXAxis.MajorDivisions.Interval = 20.0R
        Me.nigXAxis.MajorDivisions.LineWidth = 1.5!
        Me.nigXAxis.MajorDivisions.TickLength = 4.0!
        Me.nigXAxis.Mode = NationalInstruments.UI.AxisMode.Fixed
        Me.nigXAxis.OriginLineColor = System.Drawing.Color.DodgerBlue
        Me.nigXAxis.OriginLineVisible = False
        Me.nigXAxis.Range = New NationalInstruments.UI.Range(0.0R, 100.0R)
        '
        'nigYAxis
        '
        Me.nigYAxis.AutoSpacing = False
        Me.nigYAxis.CaptionFont = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte), True)
        Me.nigYAxis.CaptionVisible = False
        Me.nigYAxis.MajorDivisions.GridColor = System.Drawing.Color.DodgerBlue
        Me.nigYAxis.MajorDivisions.GridLineStyle = NationalInstruments.UI.LineStyle.Dot
        Me.nigYAxis.MajorDivisions.GridVisible = True
        Me.nigYAxis.MajorDivisions.Interval = 80.0R
        Me.nigYAxis.MajorDivisions.TickLength = 4.0!
        Me.nigYAxis.Mode = NationalInstruments.UI.AxisMode.Fixed
        Me.nigYAxis.OriginLineColor = System.Drawing.Color.DodgerBlue
        Me.nigYAxis.OriginLineVisible = False
        Me.nigYAxis.Range = New NationalInstruments.UI.Range(0.0R, 400.0R)
        '
        'WaveformPlot1
        '
        Me.WaveformPlot1.XAxis = Me.XAxis1
        Me.WaveformPlot1.YAxis = Me.YAxis1
        '
        'XAxis1
        '
        Me.XAxis1.Caption = "アナログ入力(%)"
        Me.XAxis1.CaptionBackColor = System.Drawing.Color.White
        Me.XAxis1.CaptionPosition = NationalInstruments.UI.XAxisPosition.CenterTop
        Me.XAxis1.Range = New NationalInstruments.UI.Range(0.0R, 100.0R)
        '
        'YAxis1
        '
        Me.YAxis1.OriginLineVisible = True
        Me.YAxis1.Range = New NationalInstruments.UI.Range(0.0R, 400.0R)
        '
        'InputTab2
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.pnlView)
        Me.Controls.Add(Me.pnlEdit)
        Me.Font = Nothing
        Me.Name = "InputTab2"
        Me.pnlEdit.ResumeLayout(False)
        CType(Me.nudA016, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpEdit.ResumeLayout(False)
        Me.tlpEdit.PerformLayout()
        Me.pnlA014.ResumeLayout(False)
        Me.pnlA014.PerformLayout()
        CType(Me.nudA014, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlA012.ResumeLayout(False)
        Me.pnlA012.PerformLayout()
        CType(Me.nudA012, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlA011.ResumeLayout(False)
        Me.pnlA011.PerformLayout()
        CType(Me.nudA011, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlA013.ResumeLayout(False)
        Me.pnlA013.PerformLayout()
        CType(Me.nudA013, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlView.ResumeLayout(False)
        Me.pnlView.PerformLayout()
        CType(Me.nigGraph, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlA014 As System.Windows.Forms.Panel
    Friend WithEvents nudA014 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents lblA014 As System.Windows.Forms.Label
    Friend WithEvents pnlA012 As System.Windows.Forms.Panel
    Friend WithEvents nudA012 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents lblA012 As System.Windows.Forms.Label
    Friend WithEvents lblRange As System.Windows.Forms.Label
    Friend WithEvents pnlA011 As System.Windows.Forms.Panel
    Friend WithEvents lblA011 As System.Windows.Forms.Label
    Friend WithEvents lblY As System.Windows.Forms.Label
    Friend WithEvents lblEnd As System.Windows.Forms.Label
    Friend WithEvents lblX As System.Windows.Forms.Label
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents pnlA013 As System.Windows.Forms.Panel
    Friend WithEvents lblA013 As System.Windows.Forms.Label
    Friend WithEvents lblXRange As System.Windows.Forms.Label
    Friend WithEvents lblYRange As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblA016Name As System.Windows.Forms.Label
    Friend WithEvents lblA015Name As System.Windows.Forms.Label
    Friend WithEvents cmbA015 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents pnlView As System.Windows.Forms.Panel
    Friend WithEvents nigGraph As NationalInstruments.UI.WindowsForms.ComplexGraph
    Friend WithEvents nigPlot As NationalInstruments.UI.ComplexPlot
    Friend WithEvents nigXAxis As NationalInstruments.UI.ComplexXAxis
    Friend WithEvents nigYAxis As NationalInstruments.UI.ComplexYAxis
    Friend WithEvents WaveformPlot1 As NationalInstruments.UI.WaveformPlot
    Friend WithEvents XAxis1 As NationalInstruments.UI.XAxis
    Friend WithEvents YAxis1 As NationalInstruments.UI.YAxis
    Friend WithEvents lblGraphYCaption As Draviria.Inverter.Wizard.Controls.RotateLabel
    Friend WithEvents lblGraphXCaption As System.Windows.Forms.Label
    Private WithEvents pnlEdit As System.Windows.Forms.Panel
    Private WithEvents tlpEdit As System.Windows.Forms.TableLayoutPanel
    Private WithEvents nudA013 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Private WithEvents lblMsg1 As System.Windows.Forms.Label
    Private WithEvents lblA016Unit As System.Windows.Forms.Label
    Private WithEvents nudA011 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Private WithEvents nudA016 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
End Class
End Namespace
