Namespace Wizard.Forms.PID
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InputTab4
    Inherits BaseEditControl

    'Control は dispose をオーバーライドして、コンポーネント一覧をクリーンアップします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InputTab4))
        Me.lblEnd = New System.Windows.Forms.Label
        Me.pnlView = New System.Windows.Forms.Panel
        Me.lblGraphXCaption = New System.Windows.Forms.Label
        Me.nigGraph = New NationalInstruments.UI.WindowsForms.ComplexGraph
        Me.nigPlot = New NationalInstruments.UI.ComplexPlot
        Me.nigXAxis = New NationalInstruments.UI.ComplexXAxis
        Me.nigYAxis = New NationalInstruments.UI.ComplexYAxis
        Me.lblGraphYCaption = New Draviria.Inverter.Wizard.Controls.RotateLabel
        Me.pnlEdit = New System.Windows.Forms.Panel
        Me.cmbA165 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.tlpEdit = New System.Windows.Forms.TableLayoutPanel
        Me.pnlA164 = New System.Windows.Forms.Panel
        Me.nudA164 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblA164 = New System.Windows.Forms.Label
        Me.pnlA162 = New System.Windows.Forms.Panel
        Me.nudA162 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblA162 = New System.Windows.Forms.Label
        Me.lblRange = New System.Windows.Forms.Label
        Me.pnlA161 = New System.Windows.Forms.Panel
        Me.nudA161 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblA161 = New System.Windows.Forms.Label
        Me.lblY = New System.Windows.Forms.Label
        Me.lblX = New System.Windows.Forms.Label
        Me.lblStart = New System.Windows.Forms.Label
        Me.pnlA163 = New System.Windows.Forms.Panel
        Me.nudA163 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx
        Me.lblA163 = New System.Windows.Forms.Label
        Me.lblXRange = New System.Windows.Forms.Label
        Me.lblYRange = New System.Windows.Forms.Label
        Me.lblMsg1 = New System.Windows.Forms.Label
        Me.lblA165Name = New System.Windows.Forms.Label
        Me.pnlView.SuspendLayout()
        CType(Me.nigGraph, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlEdit.SuspendLayout()
        Me.tlpEdit.SuspendLayout()
        Me.pnlA164.SuspendLayout()
        CType(Me.nudA164, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlA162.SuspendLayout()
        CType(Me.nudA162, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlA161.SuspendLayout()
        CType(Me.nudA161, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlA163.SuspendLayout()
        CType(Me.nudA163, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.nigPlot.LineWidth = 2!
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
        Me.nigXAxis.MajorDivisions.TickLength = 4
        Me.nigXAxis.Mode = NationalInstruments.UI.AxisMode.Fixed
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
        Me.nigYAxis.MajorDivisions.TickLength = 4
        Me.nigYAxis.Mode = NationalInstruments.UI.AxisMode.Fixed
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
        'pnlEdit
        '
        Me.pnlEdit.AccessibleDescription = Nothing
        Me.pnlEdit.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEdit, "pnlEdit")
        Me.pnlEdit.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEdit.BackgroundImage = Nothing
        Me.pnlEdit.Controls.Add(Me.cmbA165)
        Me.pnlEdit.Controls.Add(Me.tlpEdit)
        Me.pnlEdit.Controls.Add(Me.lblMsg1)
        Me.pnlEdit.Controls.Add(Me.lblA165Name)
        Me.pnlEdit.Font = Nothing
        Me.pnlEdit.Name = "pnlEdit"
        '
        'cmbA165
        '
        Me.cmbA165.AccessibleDescription = Nothing
        Me.cmbA165.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbA165, "cmbA165")
        Me.cmbA165.BackColor = System.Drawing.Color.Gold
        Me.cmbA165.BackgroundImage = Nothing
        Me.cmbA165.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbA165.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbA165.ErrorColor = System.Drawing.Color.Gold
        Me.cmbA165.Font = Nothing
        Me.cmbA165.FormattingEnabled = True
        Me.cmbA165.Name = "cmbA165"
        Me.cmbA165.SelectedValue = -1
        '
        'tlpEdit
        '
        Me.tlpEdit.AccessibleDescription = Nothing
        Me.tlpEdit.AccessibleName = Nothing
        resources.ApplyResources(Me.tlpEdit, "tlpEdit")
        Me.tlpEdit.BackgroundImage = Nothing
        Me.tlpEdit.Controls.Add(Me.pnlA164, 2, 1)
        Me.tlpEdit.Controls.Add(Me.pnlA162, 2, 2)
        Me.tlpEdit.Controls.Add(Me.lblRange, 3, 0)
        Me.tlpEdit.Controls.Add(Me.pnlA161, 1, 2)
        Me.tlpEdit.Controls.Add(Me.lblY, 0, 2)
        Me.tlpEdit.Controls.Add(Me.lblEnd, 2, 0)
        Me.tlpEdit.Controls.Add(Me.lblX, 0, 1)
        Me.tlpEdit.Controls.Add(Me.lblStart, 1, 0)
        Me.tlpEdit.Controls.Add(Me.pnlA163, 1, 1)
        Me.tlpEdit.Controls.Add(Me.lblXRange, 3, 1)
        Me.tlpEdit.Controls.Add(Me.lblYRange, 3, 2)
        Me.tlpEdit.Font = Nothing
        Me.tlpEdit.Name = "tlpEdit"
        '
        'pnlA164
        '
        Me.pnlA164.AccessibleDescription = Nothing
        Me.pnlA164.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlA164, "pnlA164")
        Me.pnlA164.BackgroundImage = Nothing
        Me.pnlA164.Controls.Add(Me.nudA164)
        Me.pnlA164.Controls.Add(Me.lblA164)
        Me.pnlA164.Font = Nothing
        Me.pnlA164.Name = "pnlA164"
        '
        'nudA164
        '
        Me.nudA164.AccessibleDescription = Nothing
        Me.nudA164.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA164, "nudA164")
        Me.nudA164.DecimalPlaces = 1
        Me.nudA164.ErrorColor = System.Drawing.Color.Empty
        Me.nudA164.Font = Nothing
        Me.nudA164.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA164.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA164.Name = "nudA164"
        Me.nudA164.PermissionValues = Nothing
        Me.nudA164.ValueText = "0.0"
        '
        'lblA164
        '
        Me.lblA164.AccessibleDescription = Nothing
        Me.lblA164.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA164, "lblA164")
        Me.lblA164.Font = Nothing
        Me.lblA164.Name = "lblA164"
        '
        'pnlA162
        '
        Me.pnlA162.AccessibleDescription = Nothing
        Me.pnlA162.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlA162, "pnlA162")
        Me.pnlA162.BackgroundImage = Nothing
        Me.pnlA162.Controls.Add(Me.nudA162)
        Me.pnlA162.Controls.Add(Me.lblA162)
        Me.pnlA162.Font = Nothing
        Me.pnlA162.Name = "pnlA162"
        '
        'nudA162
        '
        Me.nudA162.AccessibleDescription = Nothing
        Me.nudA162.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA162, "nudA162")
        Me.nudA162.DecimalPlaces = 1
        Me.nudA162.ErrorColor = System.Drawing.Color.Empty
        Me.nudA162.Font = Nothing
        Me.nudA162.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA162.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA162.Name = "nudA162"
        Me.nudA162.PermissionValues = Nothing
        Me.nudA162.ValueText = "0.0"
        '
        'lblA162
        '
        Me.lblA162.AccessibleDescription = Nothing
        Me.lblA162.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA162, "lblA162")
        Me.lblA162.Font = Nothing
        Me.lblA162.Name = "lblA162"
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
        'pnlA161
        '
        Me.pnlA161.AccessibleDescription = Nothing
        Me.pnlA161.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlA161, "pnlA161")
        Me.pnlA161.BackgroundImage = Nothing
        Me.pnlA161.Controls.Add(Me.nudA161)
        Me.pnlA161.Controls.Add(Me.lblA161)
        Me.pnlA161.Font = Nothing
        Me.pnlA161.Name = "pnlA161"
        '
        'nudA161
        '
        Me.nudA161.AccessibleDescription = Nothing
        Me.nudA161.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA161, "nudA161")
        Me.nudA161.DecimalPlaces = 1
        Me.nudA161.ErrorColor = System.Drawing.Color.Empty
        Me.nudA161.Font = Nothing
        Me.nudA161.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA161.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA161.Name = "nudA161"
        Me.nudA161.PermissionValues = Nothing
        Me.nudA161.ValueText = "0.0"
        '
        'lblA161
        '
        Me.lblA161.AccessibleDescription = Nothing
        Me.lblA161.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA161, "lblA161")
        Me.lblA161.Font = Nothing
        Me.lblA161.Name = "lblA161"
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
        'pnlA163
        '
        Me.pnlA163.AccessibleDescription = Nothing
        Me.pnlA163.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlA163, "pnlA163")
        Me.pnlA163.BackgroundImage = Nothing
        Me.pnlA163.Controls.Add(Me.nudA163)
        Me.pnlA163.Controls.Add(Me.lblA163)
        Me.pnlA163.Font = Nothing
        Me.pnlA163.Name = "pnlA163"
        '
        'nudA163
        '
        Me.nudA163.AccessibleDescription = Nothing
        Me.nudA163.AccessibleName = Nothing
        resources.ApplyResources(Me.nudA163, "nudA163")
        Me.nudA163.DecimalPlaces = 1
        Me.nudA163.ErrorColor = System.Drawing.Color.Empty
        Me.nudA163.Font = Nothing
        Me.nudA163.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudA163.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudA163.Name = "nudA163"
        Me.nudA163.PermissionValues = Nothing
        Me.nudA163.ValueText = "0.0"
        '
        'lblA163
        '
        Me.lblA163.AccessibleDescription = Nothing
        Me.lblA163.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA163, "lblA163")
        Me.lblA163.Font = Nothing
        Me.lblA163.Name = "lblA163"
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
        'lblA165Name
        '
        Me.lblA165Name.AccessibleDescription = Nothing
        Me.lblA165Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA165Name, "lblA165Name")
        Me.lblA165Name.AutoEllipsis = True
        Me.lblA165Name.Font = Nothing
        Me.lblA165Name.Name = "lblA165Name"
        Me.lblA165Name.UseMnemonic = False
        '
        'InputTab4
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.pnlView)
        Me.Controls.Add(Me.pnlEdit)
        Me.Font = Nothing
        Me.Name = "InputTab4"
        Me.pnlView.ResumeLayout(False)
        Me.pnlView.PerformLayout()
        CType(Me.nigGraph, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEdit.ResumeLayout(False)
        Me.tlpEdit.ResumeLayout(False)
        Me.tlpEdit.PerformLayout()
        Me.pnlA164.ResumeLayout(False)
        Me.pnlA164.PerformLayout()
        CType(Me.nudA164, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlA162.ResumeLayout(False)
        Me.pnlA162.PerformLayout()
        CType(Me.nudA162, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlA161.ResumeLayout(False)
        Me.pnlA161.PerformLayout()
        CType(Me.nudA161, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlA163.ResumeLayout(False)
        Me.pnlA163.PerformLayout()
        CType(Me.nudA163, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblEnd As System.Windows.Forms.Label
    Friend WithEvents pnlView As System.Windows.Forms.Panel
    Friend WithEvents pnlEdit As System.Windows.Forms.Panel
    Friend WithEvents cmbA165 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents tlpEdit As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlA164 As System.Windows.Forms.Panel
    Friend WithEvents nudA164 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents lblA164 As System.Windows.Forms.Label
    Friend WithEvents pnlA162 As System.Windows.Forms.Panel
    Friend WithEvents nudA162 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents lblA162 As System.Windows.Forms.Label
    Friend WithEvents lblRange As System.Windows.Forms.Label
    Friend WithEvents pnlA161 As System.Windows.Forms.Panel
    Friend WithEvents nudA161 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents lblA161 As System.Windows.Forms.Label
    Friend WithEvents lblY As System.Windows.Forms.Label
    Friend WithEvents lblX As System.Windows.Forms.Label
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents pnlA163 As System.Windows.Forms.Panel
    Friend WithEvents nudA163 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents lblA163 As System.Windows.Forms.Label
    Friend WithEvents lblXRange As System.Windows.Forms.Label
    Friend WithEvents lblYRange As System.Windows.Forms.Label
    Friend WithEvents lblMsg1 As System.Windows.Forms.Label
    Friend WithEvents lblA165Name As System.Windows.Forms.Label
    Friend WithEvents lblGraphYCaption As Draviria.Inverter.Wizard.Controls.RotateLabel
    Friend WithEvents nigGraph As NationalInstruments.UI.WindowsForms.ComplexGraph
    Friend WithEvents nigPlot As NationalInstruments.UI.ComplexPlot
    Friend WithEvents nigXAxis As NationalInstruments.UI.ComplexXAxis
    Friend WithEvents nigYAxis As NationalInstruments.UI.ComplexYAxis
    Friend WithEvents lblGraphXCaption As System.Windows.Forms.Label

End Class
End Namespace
