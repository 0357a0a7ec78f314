Imports Draviria.Inverter.Wizard.Controls
Imports System.ComponentModel
Namespace Wizard.Forms.AutoTuning
Partial Class IMMotor2
    Inherits BaseEditControl

    'Control はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IMMotor2))
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.pnlView = New System.Windows.Forms.Panel
        Me.lblTuningDescription = New System.Windows.Forms.Label
        Me.lblStateError = New System.Windows.Forms.Label
        Me.lblStateNormal = New System.Windows.Forms.Label
        Me.pctOpeError = New System.Windows.Forms.PictureBox
        Me.pctOpeNormal = New System.Windows.Forms.PictureBox
        Me.pnlTuningResult = New System.Windows.Forms.Panel
        Me.cmbA044 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.lblA044Name = New System.Windows.Forms.Label
        Me.lblTuningResult = New System.Windows.Forms.Label
        Me.dgvData = New System.Windows.Forms.DataGridView
        Me.dgcDataId = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgcDataName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgcStandardValue = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgcMeasuredValue = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.lblTuningState = New System.Windows.Forms.Label
        Me.pnlEdit = New System.Windows.Forms.Panel
        Me.lblDescription = New System.Windows.Forms.Label
        Me.btnStart = New System.Windows.Forms.Button
        Me.pgbTuning = New System.Windows.Forms.ProgressBar
        Me.lblText1 = New System.Windows.Forms.Label
        Me.grpMotor = New System.Windows.Forms.GroupBox
        Me.lblText4 = New System.Windows.Forms.Label
        Me.lblText5 = New System.Windows.Forms.Label
        Me.lblText3 = New System.Windows.Forms.Label
        Me.lblText2 = New System.Windows.Forms.Label
        Me.rdbRotate = New System.Windows.Forms.RadioButton
        Me.rdbNotRotate = New System.Windows.Forms.RadioButton
        Me.bgwTuning = New System.ComponentModel.BackgroundWorker
        Me.pnlView.SuspendLayout()
        CType(Me.pctOpeError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctOpeNormal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTuningResult.SuspendLayout()
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlEdit.SuspendLayout()
        Me.grpMotor.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlView
        '
        Me.pnlView.AccessibleDescription = Nothing
        Me.pnlView.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlView, "pnlView")
        Me.pnlView.BackColor = System.Drawing.Color.White
        Me.pnlView.BackgroundImage = Nothing
        Me.pnlView.Controls.Add(Me.lblTuningDescription)
        Me.pnlView.Controls.Add(Me.lblStateError)
        Me.pnlView.Controls.Add(Me.lblStateNormal)
        Me.pnlView.Controls.Add(Me.pctOpeError)
        Me.pnlView.Controls.Add(Me.pctOpeNormal)
        Me.pnlView.Controls.Add(Me.pnlTuningResult)
        Me.pnlView.Controls.Add(Me.lblTuningState)
        Me.pnlView.Font = Nothing
        Me.pnlView.Name = "pnlView"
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
        Me.pnlTuningResult.Controls.Add(Me.cmbA044)
        Me.pnlTuningResult.Controls.Add(Me.lblA044Name)
        Me.pnlTuningResult.Controls.Add(Me.lblTuningResult)
        Me.pnlTuningResult.Controls.Add(Me.dgvData)
        Me.pnlTuningResult.Font = Nothing
        Me.pnlTuningResult.Name = "pnlTuningResult"
        '
        'cmbA044
        '
        Me.cmbA044.AccessibleDescription = Nothing
        Me.cmbA044.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbA044, "cmbA044")
        Me.cmbA044.BackColor = System.Drawing.Color.Gold
        Me.cmbA044.BackgroundImage = Nothing
        Me.cmbA044.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbA044.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbA044.ErrorColor = System.Drawing.Color.Gold
        Me.cmbA044.Font = Nothing
        Me.cmbA044.FormattingEnabled = True
        Me.cmbA044.Name = "cmbA044"
        Me.cmbA044.SelectedValue = -1
        '
        'lblA044Name
        '
        Me.lblA044Name.AccessibleDescription = Nothing
        Me.lblA044Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA044Name, "lblA044Name")
        Me.lblA044Name.AutoEllipsis = True
        Me.lblA044Name.Font = Nothing
        Me.lblA044Name.Name = "lblA044Name"
        Me.lblA044Name.UseMnemonic = False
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
        'dgvData
        '
        Me.dgvData.AccessibleDescription = Nothing
        Me.dgvData.AccessibleName = Nothing
        Me.dgvData.AllowUserToAddRows = False
        Me.dgvData.AllowUserToDeleteRows = False
        Me.dgvData.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvData, "dgvData")
        Me.dgvData.BackgroundImage = Nothing
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvData.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgcDataId, Me.dgcDataName, Me.dgcStandardValue, Me.dgcMeasuredValue})
        Me.dgvData.Font = Nothing
        Me.dgvData.Name = "dgvData"
        Me.dgvData.RowHeadersVisible = False
        Me.dgvData.RowTemplate.Height = 21
        '
        'dgcDataId
        '
        resources.ApplyResources(Me.dgcDataId, "dgcDataId")
        Me.dgcDataId.Name = "dgcDataId"
        Me.dgcDataId.ReadOnly = True
        Me.dgcDataId.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgcDataName
        '
        resources.ApplyResources(Me.dgcDataName, "dgcDataName")
        Me.dgcDataName.Name = "dgcDataName"
        Me.dgcDataName.ReadOnly = True
        Me.dgcDataName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgcStandardValue
        '
        resources.ApplyResources(Me.dgcStandardValue, "dgcStandardValue")
        Me.dgcStandardValue.Name = "dgcStandardValue"
        Me.dgcStandardValue.ReadOnly = True
        Me.dgcStandardValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgcMeasuredValue
        '
        Me.dgcMeasuredValue.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        resources.ApplyResources(Me.dgcMeasuredValue, "dgcMeasuredValue")
        Me.dgcMeasuredValue.Name = "dgcMeasuredValue"
        Me.dgcMeasuredValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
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
        'pnlEdit
        '
        Me.pnlEdit.AccessibleDescription = Nothing
        Me.pnlEdit.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEdit, "pnlEdit")
        Me.pnlEdit.BackgroundImage = Nothing
        Me.pnlEdit.Controls.Add(Me.lblDescription)
        Me.pnlEdit.Controls.Add(Me.btnStart)
        Me.pnlEdit.Controls.Add(Me.pgbTuning)
        Me.pnlEdit.Controls.Add(Me.lblText1)
        Me.pnlEdit.Controls.Add(Me.grpMotor)
        Me.pnlEdit.Font = Nothing
        Me.pnlEdit.Name = "pnlEdit"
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
        Me.grpMotor.Controls.Add(Me.lblText4)
        Me.grpMotor.Controls.Add(Me.lblText5)
        Me.grpMotor.Controls.Add(Me.lblText3)
        Me.grpMotor.Controls.Add(Me.lblText2)
        Me.grpMotor.Controls.Add(Me.rdbRotate)
        Me.grpMotor.Controls.Add(Me.rdbNotRotate)
        Me.grpMotor.Font = Nothing
        Me.grpMotor.Name = "grpMotor"
        Me.grpMotor.TabStop = False
        '
        'lblText4
        '
        Me.lblText4.AccessibleDescription = Nothing
        Me.lblText4.AccessibleName = Nothing
        resources.ApplyResources(Me.lblText4, "lblText4")
        Me.lblText4.AutoEllipsis = True
        Me.lblText4.Font = Nothing
        Me.lblText4.Name = "lblText4"
        '
        'lblText5
        '
        Me.lblText5.AccessibleDescription = Nothing
        Me.lblText5.AccessibleName = Nothing
        resources.ApplyResources(Me.lblText5, "lblText5")
        Me.lblText5.AutoEllipsis = True
        Me.lblText5.Font = Nothing
        Me.lblText5.Name = "lblText5"
        '
        'lblText3
        '
        Me.lblText3.AccessibleDescription = Nothing
        Me.lblText3.AccessibleName = Nothing
        resources.ApplyResources(Me.lblText3, "lblText3")
        Me.lblText3.AutoEllipsis = True
        Me.lblText3.Font = Nothing
        Me.lblText3.Name = "lblText3"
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
        'rdbRotate
        '
        Me.rdbRotate.AccessibleDescription = Nothing
        Me.rdbRotate.AccessibleName = Nothing
        resources.ApplyResources(Me.rdbRotate, "rdbRotate")
        Me.rdbRotate.AutoEllipsis = True
        Me.rdbRotate.BackgroundImage = Nothing
        Me.rdbRotate.Font = Nothing
        Me.rdbRotate.Name = "rdbRotate"
        Me.rdbRotate.UseVisualStyleBackColor = True
        '
        'rdbNotRotate
        '
        Me.rdbNotRotate.AccessibleDescription = Nothing
        Me.rdbNotRotate.AccessibleName = Nothing
        resources.ApplyResources(Me.rdbNotRotate, "rdbNotRotate")
        Me.rdbNotRotate.AutoEllipsis = True
        Me.rdbNotRotate.BackgroundImage = Nothing
        Me.rdbNotRotate.Checked = True
        Me.rdbNotRotate.Font = Nothing
        Me.rdbNotRotate.Name = "rdbNotRotate"
        Me.rdbNotRotate.TabStop = True
        Me.rdbNotRotate.UseVisualStyleBackColor = True
        '
        'IMMotor2
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.pnlView)
        Me.Controls.Add(Me.pnlEdit)
        Me.Font = Nothing
        Me.Name = "IMMotor2"
        Me.pnlView.ResumeLayout(False)
        CType(Me.pctOpeError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctOpeNormal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTuningResult.ResumeLayout(False)
        Me.pnlTuningResult.PerformLayout()
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEdit.ResumeLayout(False)
        Me.grpMotor.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlView As System.Windows.Forms.Panel
    Friend WithEvents pnlEdit As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents pgbTuning As System.Windows.Forms.ProgressBar
    Friend WithEvents lblText1 As System.Windows.Forms.Label
    Friend WithEvents grpMotor As System.Windows.Forms.GroupBox
    Friend WithEvents rdbRotate As System.Windows.Forms.RadioButton
    Friend WithEvents lblText4 As System.Windows.Forms.Label
    Friend WithEvents rdbNotRotate As System.Windows.Forms.RadioButton
    Friend WithEvents lblText5 As System.Windows.Forms.Label
    Friend WithEvents lblText3 As System.Windows.Forms.Label
    Friend WithEvents lblText2 As System.Windows.Forms.Label
    Friend WithEvents dgvData As System.Windows.Forms.DataGridView
    Friend WithEvents pnlTuningResult As System.Windows.Forms.Panel
    Friend WithEvents lblTuningResult As System.Windows.Forms.Label
    Friend WithEvents bgwTuning As System.ComponentModel.BackgroundWorker
    Friend WithEvents lblA044Name As System.Windows.Forms.Label
    Friend WithEvents cmbA044 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents lblStateError As System.Windows.Forms.Label
    Friend WithEvents lblStateNormal As System.Windows.Forms.Label
    Friend WithEvents pctOpeError As System.Windows.Forms.PictureBox
    Friend WithEvents pctOpeNormal As System.Windows.Forms.PictureBox
    Friend WithEvents lblTuningState As System.Windows.Forms.Label
    Friend WithEvents lblTuningDescription As System.Windows.Forms.Label
    Friend WithEvents dgcDataId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcDataName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcStandardValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcMeasuredValue As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
