Namespace Wizard.Forms
    <Global.System.Runtime.InteropServices.ComVisibleAttribute(False)> _
    Partial Public Class WizardResult
        Inherits BaseForm

        'Form overrides dispose to clean up the component list.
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
        Private components As System.ComponentModel.IContainer = Nothing

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WizardResult))
            Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Me.lblDescription = New System.Windows.Forms.Label()
            Me.label1 = New System.Windows.Forms.Label()
            Me.dgvParams = New System.Windows.Forms.DataGridView()
            Me.dgcDataId = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.dgcDataName = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.dgcSettingValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.dgcRange = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.btnCancel = New System.Windows.Forms.Button()
            Me.btnApply = New System.Windows.Forms.Button()
            CType(Me.dgvParams, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'lblDescription
            '
            Me.lblDescription.AccessibleDescription = Nothing
            Me.lblDescription.AccessibleName = Nothing
            resources.ApplyResources(Me.lblDescription, "lblDescription")
            Me.lblDescription.AutoEllipsis = True
            Me.lblDescription.Font = Nothing
            Me.lblDescription.Name = "lblDescription"
            '
            'Label1
            '
            Me.label1.AccessibleDescription = Nothing
            Me.label1.AccessibleName = Nothing
            resources.ApplyResources(Me.label1, "label1")
            Me.label1.AutoEllipsis = True
            Me.label1.Font = Nothing
            Me.label1.Name = "label1"
            '
            'dgvParams
            '
            Me.dgvParams.AccessibleDescription = Nothing
            Me.dgvParams.AccessibleName = Nothing
            Me.dgvParams.AllowUserToAddRows = False
            Me.dgvParams.AllowUserToDeleteRows = False
            Me.dgvParams.AllowUserToResizeRows = False
            resources.ApplyResources(Me.dgvParams, "dgvParams")
            Me.dgvParams.BackgroundImage = Nothing
            DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
            DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
            DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
            DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
            DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
            DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
            Me.dgvParams.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
            Me.dgvParams.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
            Me.dgvParams.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgcDataId, Me.dgcDataName, Me.dgcSettingValue, Me.dgcRange})
            Me.dgvParams.Font = Nothing
            Me.dgvParams.Name = "dgvParams"
            Me.dgvParams.ReadOnly = True
            Me.dgvParams.RowHeadersVisible = False
            Me.dgvParams.RowTemplate.Height = 21
            Me.dgvParams.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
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
            'dgcSettingValue
            '
            resources.ApplyResources(Me.dgcSettingValue, "dgcSettingValue")
            Me.dgcSettingValue.Name = "dgcSettingValue"
            Me.dgcSettingValue.ReadOnly = True
            Me.dgcSettingValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            '
            'dgcRange
            '
            resources.ApplyResources(Me.dgcRange, "dgcRange")
            Me.dgcRange.Name = "dgcRange"
            Me.dgcRange.ReadOnly = True
            Me.dgcRange.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            '
            'btnCancel
            '
            Me.btnCancel.AccessibleDescription = Nothing
            Me.btnCancel.AccessibleName = Nothing
            resources.ApplyResources(Me.btnCancel, "btnCancel")
            Me.btnCancel.AutoEllipsis = True
            Me.btnCancel.BackgroundImage = Nothing
            Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnCancel.Font = Nothing
            Me.btnCancel.Name = "btnCancel"
            Me.btnCancel.UseVisualStyleBackColor = True
            '
            'btnApply
            '
            Me.btnApply.AccessibleDescription = Nothing
            Me.btnApply.AccessibleName = Nothing
            resources.ApplyResources(Me.btnApply, "btnApply")
            Me.btnApply.AutoEllipsis = True
            Me.btnApply.BackgroundImage = Nothing
            Me.btnApply.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.btnApply.Font = Nothing
            Me.btnApply.Name = "btnApply"
            Me.btnApply.UseVisualStyleBackColor = True
            '
            'WizardResult
            '
            Me.AcceptButton = Me.btnApply
            Me.AccessibleDescription = Nothing
            Me.AccessibleName = Nothing
            resources.ApplyResources(Me, "$this")
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
            Me.BackgroundImage = Nothing
            Me.CancelButton = Me.btnCancel
            Me.Controls.Add(Me.btnCancel)
            Me.Controls.Add(Me.btnApply)
            Me.Controls.Add(Me.dgvParams)
            Me.Controls.Add(Me.label1)
            Me.Controls.Add(Me.lblDescription)
            Me.Font = Nothing
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
            Me.Icon = Nothing
            Me.Name = "WizardResult"
            CType(Me.dgvParams, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents lblDescription As System.Windows.Forms.Label
        Friend WithEvents label1 As System.Windows.Forms.Label
        Friend WithEvents dgvParams As System.Windows.Forms.DataGridView
        Protected btnCancel As System.Windows.Forms.Button
        Protected btnApply As System.Windows.Forms.Button
        Friend WithEvents dgcDataId As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents dgcDataName As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents dgcSettingValue As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents dgcRange As System.Windows.Forms.DataGridViewTextBoxColumn
    End Class
End Namespace
