Namespace Wizard.Forms.AutoTuning
Partial Class PMMotor2
    Inherits BaseEditControl

    '此表單會覆寫 Dispose 以清除元件清單。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not components Is Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer = Nothing

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PMMotor2))
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lblText1 = New System.Windows.Forms.Label()
        Me.grpMotor = New System.Windows.Forms.GroupBox()
        Me.rdbNotRotate = New System.Windows.Forms.RadioButton()
        Me.lblText2 = New System.Windows.Forms.Label()
        Me.lblTuningDescription = New System.Windows.Forms.Label()
        Me.lblNotice = New System.Windows.Forms.Label()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.pnlEdit = New System.Windows.Forms.Panel()
        Me.pgbTuning = New System.Windows.Forms.ProgressBar()
        Me.pnlView = New System.Windows.Forms.Panel()
        Me.lblStateError = New System.Windows.Forms.Label()
        Me.lblStateNormal = New System.Windows.Forms.Label()
        Me.pctOpeError = New System.Windows.Forms.PictureBox()
        Me.pctOpeNormal = New System.Windows.Forms.PictureBox()
        Me.pnlTuningResult = New System.Windows.Forms.Panel()
        Me.nudH110 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx()
        Me.nudH109 = New Draviria.Inverter.Wizard.Controls.NumericUpDownEx()
        Me.lblTuningResult = New System.Windows.Forms.Label()
        Me.lblGuide = New System.Windows.Forms.Label()
        Me.dgvData = New System.Windows.Forms.DataGridView()
        Me.dgcDataId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcDataName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcStandardValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcMeasuredValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblH109Unit = New System.Windows.Forms.Label()
        Me.lblH109Name = New System.Windows.Forms.Label()
        Me.lblH110Unit = New System.Windows.Forms.Label()
        Me.lblH110Name = New System.Windows.Forms.Label()
        Me.lblTuningState = New System.Windows.Forms.Label()
        Me.bgwTuning = New System.ComponentModel.BackgroundWorker()
        Me.grpMotor.SuspendLayout()
        Me.pnlEdit.SuspendLayout()
        Me.pnlView.SuspendLayout()
        CType(Me.pctOpeError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctOpeNormal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTuningResult.SuspendLayout()
        CType(Me.nudH110, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudH109, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblText1
        '
        Me.lblText1.AccessibleDescription = Nothing
        Me.lblText1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblText1, "lblText1")
        Me.lblText1.AutoEllipsis = True
        Me.lblText1.Font = Nothing
        Me.lblText1.Name = "lblText1"
        '
        'grpMotor
        '
        Me.grpMotor.AccessibleDescription = Nothing
        Me.grpMotor.AccessibleName = Nothing
        resources.ApplyResources(Me.grpMotor, "grpMotor")
        Me.grpMotor.BackgroundImage = Nothing
        Me.grpMotor.Controls.Add(Me.rdbNotRotate)
        Me.grpMotor.Controls.Add(Me.lblText2)
        Me.grpMotor.Font = Nothing
        Me.grpMotor.Name = "grpMotor"
        Me.grpMotor.TabStop = False
        '
        'rdbNotRotate
        '
        Me.rdbNotRotate.AccessibleDescription = Nothing
        Me.rdbNotRotate.AccessibleName = Nothing
        resources.ApplyResources(Me.rdbNotRotate, "rdbNotRotate")
        Me.rdbNotRotate.BackgroundImage = Nothing
        Me.rdbNotRotate.Checked = True
        Me.rdbNotRotate.Font = Nothing
        Me.rdbNotRotate.Name = "rdbNotRotate"
        Me.rdbNotRotate.TabStop = True
        Me.rdbNotRotate.UseVisualStyleBackColor = True
        '
        'lblText2
        '
        Me.lblText2.AccessibleDescription = Nothing
        Me.lblText2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblText2, "lblText2")
        Me.lblText2.AutoEllipsis = True
        Me.lblText2.Font = Nothing
        Me.lblText2.Name = "lblText2"
        '
        'lblTuningDescription
        '
        Me.lblTuningDescription.AccessibleDescription = Nothing
        Me.lblTuningDescription.AccessibleName = Nothing
        resources.ApplyResources(Me.lblTuningDescription, "lblTuningDescription")
        Me.lblTuningDescription.AutoEllipsis = True
        Me.lblTuningDescription.Font = Nothing
        Me.lblTuningDescription.Name = "lblTuningDescription"
        '
        'lblNotice
        '
        Me.lblNotice.AccessibleDescription = Nothing
        Me.lblNotice.AccessibleName = Nothing
        resources.ApplyResources(Me.lblNotice, "lblNotice")
        Me.lblNotice.AutoEllipsis = True
        Me.lblNotice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNotice.Font = Nothing
        Me.lblNotice.Name = "lblNotice"
        '
        'btnStart
        '
        Me.btnStart.AccessibleDescription = Nothing
        Me.btnStart.AccessibleName = Nothing
        resources.ApplyResources(Me.btnStart, "btnStart")
        Me.btnStart.AutoEllipsis = True
        Me.btnStart.BackgroundImage = Nothing
        Me.btnStart.Font = Nothing
        Me.btnStart.Name = "btnStart"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'pnlEdit
        '
        Me.pnlEdit.AccessibleDescription = Nothing
        Me.pnlEdit.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEdit, "pnlEdit")
        Me.pnlEdit.BackgroundImage = Nothing
        Me.pnlEdit.Controls.Add(Me.lblNotice)
        Me.pnlEdit.Controls.Add(Me.btnStart)
        Me.pnlEdit.Controls.Add(Me.pgbTuning)
        Me.pnlEdit.Controls.Add(Me.lblText1)
        Me.pnlEdit.Controls.Add(Me.grpMotor)
        Me.pnlEdit.Font = Nothing
        Me.pnlEdit.Name = "pnlEdit"
        '
        'pgbTuning
        '
        Me.pgbTuning.AccessibleDescription = Nothing
        Me.pgbTuning.AccessibleName = Nothing
        resources.ApplyResources(Me.pgbTuning, "pgbTuning")
        Me.pgbTuning.BackgroundImage = Nothing
        Me.pgbTuning.Font = Nothing
        Me.pgbTuning.MarqueeAnimationSpeed = 10
        Me.pgbTuning.Name = "pgbTuning"
        Me.pgbTuning.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        '
        'pnlView
        '
        Me.pnlView.AccessibleDescription = Nothing
        Me.pnlView.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlView, "pnlView")
        Me.pnlView.BackColor = System.Drawing.Color.White
        Me.pnlView.BackgroundImage = Nothing
        Me.pnlView.Controls.Add(Me.lblStateError)
        Me.pnlView.Controls.Add(Me.lblTuningDescription)
        Me.pnlView.Controls.Add(Me.lblStateNormal)
        Me.pnlView.Controls.Add(Me.pctOpeError)
        Me.pnlView.Controls.Add(Me.pctOpeNormal)
        Me.pnlView.Controls.Add(Me.pnlTuningResult)
        Me.pnlView.Controls.Add(Me.lblTuningState)
        Me.pnlView.Font = Nothing
        Me.pnlView.Name = "pnlView"
        '
        'lblStateError
        '
        Me.lblStateError.AccessibleDescription = Nothing
        Me.lblStateError.AccessibleName = Nothing
        resources.ApplyResources(Me.lblStateError, "lblStateError")
        Me.lblStateError.AutoEllipsis = True
        Me.lblStateError.Font = Nothing
        Me.lblStateError.Name = "lblStateError"
        '
        'lblStateNormal
        '
        Me.lblStateNormal.AccessibleDescription = Nothing
        Me.lblStateNormal.AccessibleName = Nothing
        resources.ApplyResources(Me.lblStateNormal, "lblStateNormal")
        Me.lblStateNormal.AutoEllipsis = True
        Me.lblStateNormal.Font = Nothing
        Me.lblStateNormal.Name = "lblStateNormal"
        '
        'pctOpeError
        '
        Me.pctOpeError.AccessibleDescription = Nothing
        Me.pctOpeError.AccessibleName = Nothing
        resources.ApplyResources(Me.pctOpeError, "pctOpeError")
        Me.pctOpeError.BackgroundImage = Nothing
        Me.pctOpeError.Font = Nothing
        Me.pctOpeError.ImageLocation = Nothing
        Me.pctOpeError.Name = "pctOpeError"
        Me.pctOpeError.TabStop = False
        '
        'pctOpeNormal
        '
        Me.pctOpeNormal.AccessibleDescription = Nothing
        Me.pctOpeNormal.AccessibleName = Nothing
        resources.ApplyResources(Me.pctOpeNormal, "pctOpeNormal")
        Me.pctOpeNormal.BackgroundImage = Nothing
        Me.pctOpeNormal.Font = Nothing
        Me.pctOpeNormal.ImageLocation = Nothing
        Me.pctOpeNormal.Name = "pctOpeNormal"
        Me.pctOpeNormal.TabStop = False
        '
        'pnlTuningResult
        '
        Me.pnlTuningResult.AccessibleDescription = Nothing
        Me.pnlTuningResult.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlTuningResult, "pnlTuningResult")
        Me.pnlTuningResult.BackgroundImage = Nothing
        Me.pnlTuningResult.Controls.Add(Me.nudH110)
        Me.pnlTuningResult.Controls.Add(Me.nudH109)
        Me.pnlTuningResult.Controls.Add(Me.lblTuningResult)
        Me.pnlTuningResult.Controls.Add(Me.lblGuide)
        Me.pnlTuningResult.Controls.Add(Me.dgvData)
        Me.pnlTuningResult.Controls.Add(Me.lblH109Unit)
        Me.pnlTuningResult.Controls.Add(Me.lblH109Name)
        Me.pnlTuningResult.Controls.Add(Me.lblH110Unit)
        Me.pnlTuningResult.Controls.Add(Me.lblH110Name)
        Me.pnlTuningResult.Font = Nothing
        Me.pnlTuningResult.Name = "pnlTuningResult"
        '
        'nudH110
        '
        Me.nudH110.AccessibleDescription = Nothing
        Me.nudH110.AccessibleName = Nothing
        resources.ApplyResources(Me.nudH110, "nudH110")
        Me.nudH110.DecimalPlaces = 1
        Me.nudH110.ErrorColor = System.Drawing.Color.Empty
        Me.nudH110.Font = Nothing
        Me.nudH110.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudH110.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudH110.Name = "nudH110"
        Me.nudH110.PermissionValues = Nothing
        Me.nudH110.ValueText = "0.0"
        '
        'nudH109
        '
        Me.nudH109.AccessibleDescription = Nothing
        Me.nudH109.AccessibleName = Nothing
        resources.ApplyResources(Me.nudH109, "nudH109")
        Me.nudH109.DecimalPlaces = 1
        Me.nudH109.ErrorColor = System.Drawing.Color.Empty
        Me.nudH109.Font = Nothing
        Me.nudH109.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudH109.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudH109.Name = "nudH109"
        Me.nudH109.PermissionValues = Nothing
        Me.nudH109.ValueText = "0.0"
        '
        'lblTuningResult
        '
        Me.lblTuningResult.AccessibleDescription = Nothing
        Me.lblTuningResult.AccessibleName = Nothing
        resources.ApplyResources(Me.lblTuningResult, "lblTuningResult")
        Me.lblTuningResult.AutoEllipsis = True
        Me.lblTuningResult.Font = Nothing
        Me.lblTuningResult.Name = "lblTuningResult"
        '
        'lblGuide
        '
        Me.lblGuide.AccessibleDescription = Nothing
        Me.lblGuide.AccessibleName = Nothing
        resources.ApplyResources(Me.lblGuide, "lblGuide")
        Me.lblGuide.AutoEllipsis = True
        Me.lblGuide.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGuide.Font = Nothing
        Me.lblGuide.Name = "lblGuide"
        '
        'dgvData
        '
        Me.dgvData.AccessibleDescription = Nothing
        Me.dgvData.AccessibleName = Nothing
        Me.dgvData.AllowUserToAddRows = False
        Me.dgvData.AllowUserToDeleteRows = False
        Me.dgvData.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvData, "dgvData")
        Me.dgvData.BackgroundImage = Nothing
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvData.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgcDataId, Me.dgcDataName, Me.dgcStandardValue, Me.dgcMeasuredValue})
        Me.dgvData.Font = Nothing
        Me.dgvData.Name = "dgvData"
        Me.dgvData.ReadOnly = True
        Me.dgvData.RowHeadersVisible = False
        Me.dgvData.RowTemplate.Height = 21
        '
        'dgcDataId
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.dgcDataId.DefaultCellStyle = DataGridViewCellStyle6
        resources.ApplyResources(Me.dgcDataId, "dgcDataId")
        Me.dgcDataId.Name = "dgcDataId"
        Me.dgcDataId.ReadOnly = True
        Me.dgcDataId.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgcDataName
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.dgcDataName.DefaultCellStyle = DataGridViewCellStyle7
        resources.ApplyResources(Me.dgcDataName, "dgcDataName")
        Me.dgcDataName.Name = "dgcDataName"
        Me.dgcDataName.ReadOnly = True
        Me.dgcDataName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgcStandardValue
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.dgcStandardValue.DefaultCellStyle = DataGridViewCellStyle8
        resources.ApplyResources(Me.dgcStandardValue, "dgcStandardValue")
        Me.dgcStandardValue.Name = "dgcStandardValue"
        Me.dgcStandardValue.ReadOnly = True
        Me.dgcStandardValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgcMeasuredValue
        '
        Me.dgcMeasuredValue.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.dgcMeasuredValue.DefaultCellStyle = DataGridViewCellStyle1
        resources.ApplyResources(Me.dgcMeasuredValue, "dgcMeasuredValue")
        Me.dgcMeasuredValue.Name = "dgcMeasuredValue"
        Me.dgcMeasuredValue.ReadOnly = True
        Me.dgcMeasuredValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'lblH109Unit
        '
        Me.lblH109Unit.AccessibleDescription = Nothing
        Me.lblH109Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblH109Unit, "lblH109Unit")
        Me.lblH109Unit.AutoEllipsis = True
        Me.lblH109Unit.Font = Nothing
        Me.lblH109Unit.Name = "lblH109Unit"
        Me.lblH109Unit.UseMnemonic = False
        '
        'lblH109Name
        '
        Me.lblH109Name.AccessibleDescription = Nothing
        Me.lblH109Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblH109Name, "lblH109Name")
        Me.lblH109Name.AutoEllipsis = True
        Me.lblH109Name.Font = Nothing
        Me.lblH109Name.Name = "lblH109Name"
        Me.lblH109Name.UseMnemonic = False
        '
        'lblH110Unit
        '
        Me.lblH110Unit.AccessibleDescription = Nothing
        Me.lblH110Unit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblH110Unit, "lblH110Unit")
        Me.lblH110Unit.AutoEllipsis = True
        Me.lblH110Unit.Font = Nothing
        Me.lblH110Unit.Name = "lblH110Unit"
        Me.lblH110Unit.UseMnemonic = False
        '
        'lblH110Name
        '
        Me.lblH110Name.AccessibleDescription = Nothing
        Me.lblH110Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblH110Name, "lblH110Name")
        Me.lblH110Name.AutoEllipsis = True
        Me.lblH110Name.Font = Nothing
        Me.lblH110Name.Name = "lblH110Name"
        Me.lblH110Name.UseMnemonic = False
        '
        'lblTuningState
        '
        Me.lblTuningState.AccessibleDescription = Nothing
        Me.lblTuningState.AccessibleName = Nothing
        resources.ApplyResources(Me.lblTuningState, "lblTuningState")
        Me.lblTuningState.AutoEllipsis = True
        Me.lblTuningState.Font = Nothing
        Me.lblTuningState.Name = "lblTuningState"
        '
        'bgwTuning
        '
        '
        'PMMotor2
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.pnlView)
        Me.Controls.Add(Me.pnlEdit)
        Me.Font = Nothing
        Me.Name = "PMMotor2"
        Me.grpMotor.ResumeLayout(False)
        Me.grpMotor.PerformLayout()
        Me.pnlEdit.ResumeLayout(False)
        Me.pnlView.ResumeLayout(False)
        CType(Me.pctOpeError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctOpeNormal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTuningResult.ResumeLayout(False)
        Me.pnlTuningResult.PerformLayout()
        CType(Me.nudH110, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudH109, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblText1 As System.Windows.Forms.Label
    Friend WithEvents grpMotor As System.Windows.Forms.GroupBox
    Friend WithEvents lblText2 As System.Windows.Forms.Label
    Friend WithEvents lblTuningDescription As System.Windows.Forms.Label
    Friend WithEvents lblNotice As System.Windows.Forms.Label
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents pnlEdit As System.Windows.Forms.Panel
    Friend WithEvents pgbTuning As System.Windows.Forms.ProgressBar
    Friend WithEvents pnlView As System.Windows.Forms.Panel
    Friend WithEvents lblTuningState As System.Windows.Forms.Label
    Friend WithEvents dgvData As System.Windows.Forms.DataGridView
    Friend WithEvents lblH109Unit As System.Windows.Forms.Label
    Friend WithEvents lblH110Unit As System.Windows.Forms.Label
    Friend WithEvents lblH109Name As System.Windows.Forms.Label
    Friend WithEvents lblH110Name As System.Windows.Forms.Label
    Friend WithEvents lblGuide As System.Windows.Forms.Label
    Friend WithEvents rdbNotRotate As System.Windows.Forms.RadioButton
    Friend WithEvents pnlTuningResult As System.Windows.Forms.Panel
    Friend WithEvents lblTuningResult As System.Windows.Forms.Label
    Friend WithEvents nudH110 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents nudH109 As Draviria.Inverter.Wizard.Controls.NumericUpDownEx
    Friend WithEvents bgwTuning As System.ComponentModel.BackgroundWorker
    Friend WithEvents pctOpeNormal As System.Windows.Forms.PictureBox
    Friend WithEvents lblStateNormal As System.Windows.Forms.Label
    Friend WithEvents pctOpeError As System.Windows.Forms.PictureBox
    Friend WithEvents lblStateError As System.Windows.Forms.Label
    Friend WithEvents dgcDataId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcDataName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcStandardValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcMeasuredValue As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
End Namespace
