Namespace Trans
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParameterTranslatorCsvForm
    Inherits System.Windows.Forms.UserControl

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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParameterTranslatorCsvForm))
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemRedo = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.GroupBoxGraph = New System.Windows.Forms.GroupBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.LblComment = New System.Windows.Forms.Label()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.RichTextBox2 = New System.Windows.Forms.RichTextBox()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.LabelDummyForScrollBar = New System.Windows.Forms.Label()
        Me.ColumnDataID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDataName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnReadValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDstDataID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnSettingValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnUnit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDefaultValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnRange = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDstDataName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDefaultSortOrder = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnSortOrder = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.GroupBoxGraph.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemUndo, Me.ToolStripMenuItemRedo})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.ContextMenuStrip1, "ContextMenuStrip1")
        '
        'ToolStripMenuItemUndo
        '
        Me.ToolStripMenuItemUndo.Image = Global.Draviria.Inverter.My.Resources.Resources.Edit_UndoHS
        Me.ToolStripMenuItemUndo.Name = "ToolStripMenuItemUndo"
        resources.ApplyResources(Me.ToolStripMenuItemUndo, "ToolStripMenuItemUndo")
        '
        'ToolStripMenuItemRedo
        '
        Me.ToolStripMenuItemRedo.Image = Global.Draviria.Inverter.My.Resources.Resources.Edit_RedoHS
        Me.ToolStripMenuItemRedo.Name = "ToolStripMenuItemRedo"
        resources.ApplyResources(Me.ToolStripMenuItemRedo, "ToolStripMenuItemRedo")
        '
        'GroupBoxGraph
        '
        resources.ApplyResources(Me.GroupBoxGraph, "GroupBoxGraph")
        Me.GroupBoxGraph.Controls.Add(Me.ComboBox1)
        Me.GroupBoxGraph.Controls.Add(Me.LblComment)
        Me.GroupBoxGraph.Controls.Add(Me.RichTextBox1)
        Me.GroupBoxGraph.Controls.Add(Me.btnApply)
        Me.GroupBoxGraph.Controls.Add(Me.DataGridView1)
        Me.GroupBoxGraph.Controls.Add(Me.btnCancel)
        Me.GroupBoxGraph.Controls.Add(Me.RichTextBox2)
        Me.GroupBoxGraph.Controls.Add(Me.txtComment)
        Me.GroupBoxGraph.Controls.Add(Me.PictureBox1)
        Me.GroupBoxGraph.Controls.Add(Me.btnSave)
        Me.GroupBoxGraph.MinimumSize = New System.Drawing.Size(512, 400)
        Me.GroupBoxGraph.Name = "GroupBoxGraph"
        Me.GroupBoxGraph.TabStop = False
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBox1, "ComboBox1")
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.TabStop = False
        '
        'LblComment
        '
        Me.LblComment.AutoEllipsis = True
        resources.ApplyResources(Me.LblComment, "LblComment")
        Me.LblComment.Name = "LblComment"
        '
        'RichTextBox1
        '
        Me.RichTextBox1.BackColor = System.Drawing.SystemColors.Control
        Me.RichTextBox1.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.RichTextBox1, "RichTextBox1")
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        Me.RichTextBox1.ShortcutsEnabled = False
        Me.RichTextBox1.TabStop = False
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.Name = "btnApply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        resources.ApplyResources(Me.DataGridView1, "DataGridView1")
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnDataID, Me.ColumnDataName, Me.ColumnReadValue, Me.ColumnDstDataID, Me.ColumnSettingValue, Me.ColumnUnit, Me.ColumnDefaultValue, Me.ColumnRange, Me.ColumnDstDataName, Me.ColumnDefaultSortOrder, Me.ColumnSortOrder})
        Me.DataGridView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DataGridView1.MinimumSize = New System.Drawing.Size(767, 200)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 21
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'RichTextBox2
        '
        Me.RichTextBox2.BackColor = System.Drawing.SystemColors.Control
        Me.RichTextBox2.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.RichTextBox2, "RichTextBox2")
        Me.RichTextBox2.Name = "RichTextBox2"
        Me.RichTextBox2.ReadOnly = True
        Me.RichTextBox2.ShortcutsEnabled = False
        Me.RichTextBox2.TabStop = False
        '
        'txtComment
        '
        resources.ApplyResources(Me.txtComment, "txtComment")
        Me.txtComment.Name = "txtComment"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.Draviria.Inverter.My.Resources.Resources.RightArrow
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Name = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'LabelDummyForScrollBar
        '
        Me.LabelDummyForScrollBar.BackColor = System.Drawing.SystemColors.Highlight
        resources.ApplyResources(Me.LabelDummyForScrollBar, "LabelDummyForScrollBar")
        Me.LabelDummyForScrollBar.Name = "LabelDummyForScrollBar"
        '
        'ColumnDataID
        '
        Me.ColumnDataID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColumnDataID.FillWeight = 20.0!
        resources.ApplyResources(Me.ColumnDataID, "ColumnDataID")
        Me.ColumnDataID.MaxInputLength = 10
        Me.ColumnDataID.Name = "ColumnDataID"
        Me.ColumnDataID.ReadOnly = True
        Me.ColumnDataID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnDataName
        '
        Me.ColumnDataName.FillWeight = 25.0!
        resources.ApplyResources(Me.ColumnDataName, "ColumnDataName")
        Me.ColumnDataName.Name = "ColumnDataName"
        Me.ColumnDataName.ReadOnly = True
        Me.ColumnDataName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnReadValue
        '
        Me.ColumnReadValue.DividerWidth = 3
        Me.ColumnReadValue.FillWeight = 23.0!
        resources.ApplyResources(Me.ColumnReadValue, "ColumnReadValue")
        Me.ColumnReadValue.Name = "ColumnReadValue"
        Me.ColumnReadValue.ReadOnly = True
        Me.ColumnReadValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnDstDataID
        '
        Me.ColumnDstDataID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColumnDstDataID.FillWeight = 22.0!
        resources.ApplyResources(Me.ColumnDstDataID, "ColumnDstDataID")
        Me.ColumnDstDataID.MaxInputLength = 10
        Me.ColumnDstDataID.Name = "ColumnDstDataID"
        Me.ColumnDstDataID.ReadOnly = True
        Me.ColumnDstDataID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnSettingValue
        '
        Me.ColumnSettingValue.FillWeight = 25.0!
        resources.ApplyResources(Me.ColumnSettingValue, "ColumnSettingValue")
        Me.ColumnSettingValue.MaxInputLength = 512
        Me.ColumnSettingValue.Name = "ColumnSettingValue"
        Me.ColumnSettingValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnUnit
        '
        Me.ColumnUnit.FillWeight = 10.0!
        resources.ApplyResources(Me.ColumnUnit, "ColumnUnit")
        Me.ColumnUnit.MaxInputLength = 10
        Me.ColumnUnit.Name = "ColumnUnit"
        Me.ColumnUnit.ReadOnly = True
        Me.ColumnUnit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnDefaultValue
        '
        Me.ColumnDefaultValue.FillWeight = 20.0!
        resources.ApplyResources(Me.ColumnDefaultValue, "ColumnDefaultValue")
        Me.ColumnDefaultValue.Name = "ColumnDefaultValue"
        Me.ColumnDefaultValue.ReadOnly = True
        Me.ColumnDefaultValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnRange
        '
        Me.ColumnRange.FillWeight = 18.0!
        resources.ApplyResources(Me.ColumnRange, "ColumnRange")
        Me.ColumnRange.Name = "ColumnRange"
        Me.ColumnRange.ReadOnly = True
        Me.ColumnRange.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnDstDataName
        '
        Me.ColumnDstDataName.FillWeight = 18.0!
        resources.ApplyResources(Me.ColumnDstDataName, "ColumnDstDataName")
        Me.ColumnDstDataName.Name = "ColumnDstDataName"
        Me.ColumnDstDataName.ReadOnly = True
        Me.ColumnDstDataName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnDefaultSortOrder
        '
        resources.ApplyResources(Me.ColumnDefaultSortOrder, "ColumnDefaultSortOrder")
        Me.ColumnDefaultSortOrder.Name = "ColumnDefaultSortOrder"
        Me.ColumnDefaultSortOrder.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'ColumnSortOrder
        '
        resources.ApplyResources(Me.ColumnSortOrder, "ColumnSortOrder")
        Me.ColumnSortOrder.Name = "ColumnSortOrder"
        Me.ColumnSortOrder.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'ParameterTranslatorCsvForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBoxGraph)
        Me.Controls.Add(Me.LabelDummyForScrollBar)
        Me.Name = "ParameterTranslatorCsvForm"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.GroupBoxGraph.ResumeLayout(False)
        Me.GroupBoxGraph.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBoxGraph As System.Windows.Forms.GroupBox
    Friend WithEvents LblComment As System.Windows.Forms.Label
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents RichTextBox2 As System.Windows.Forms.RichTextBox
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents LabelDummyForScrollBar As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ColumnDataID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDataName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnReadValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDstDataID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnSettingValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnUnit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDefaultValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnRange As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDstDataName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDefaultSortOrder As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnSortOrder As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
End Namespace
