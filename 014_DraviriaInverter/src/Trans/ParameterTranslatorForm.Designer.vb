Namespace Trans
<System.Runtime.InteropServices.ComVisible(False)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParameterTranslatorForm
	Inherits System.Windows.Forms.Form

	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParameterTranslatorForm))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemRedo = New System.Windows.Forms.ToolStripMenuItem()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.RichTextBox2 = New System.Windows.Forms.RichTextBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ColumnDataID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDataName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnReadValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnSettingValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnUnit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDefaultValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnRange = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDataName2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDefaultSortOrder = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnSortOrder = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        resources.ApplyResources(Me.DataGridView1, "DataGridView1")
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridView1.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnDataID, Me.ColumnDataName, Me.ColumnReadValue, Me.ColumnSettingValue, Me.ColumnUnit, Me.ColumnDefaultValue, Me.ColumnRange, Me.ColumnDataName2, Me.ColumnDefaultSortOrder, Me.ColumnSortOrder})
        Me.DataGridView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DataGridView1.MinimumSize = New System.Drawing.Size(767, 349)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 21
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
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
        'RichTextBox1
        '
        Me.RichTextBox1.BackColor = System.Drawing.SystemColors.Control
        Me.RichTextBox1.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.RichTextBox1, "RichTextBox1")
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        Me.RichTextBox1.ShortcutsEnabled = False
        '
        'RichTextBox2
        '
        Me.RichTextBox2.BackColor = System.Drawing.SystemColors.Control
        Me.RichTextBox2.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.RichTextBox2, "RichTextBox2")
        Me.RichTextBox2.Name = "RichTextBox2"
        Me.RichTextBox2.ReadOnly = True
        Me.RichTextBox2.ShortcutsEnabled = False
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBox1, "ComboBox1")
        Me.ComboBox1.Name = "ComboBox1"
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.Draviria.Inverter.My.Resources.Resources.RightArrowHS
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'ColumnDataID
        '
        Me.ColumnDataID.FillWeight = 12.62562!
        resources.ApplyResources(Me.ColumnDataID, "ColumnDataID")
        Me.ColumnDataID.MaxInputLength = 10
        Me.ColumnDataID.Name = "ColumnDataID"
        Me.ColumnDataID.ReadOnly = True
        Me.ColumnDataID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnDataName
        '
        Me.ColumnDataName.FillWeight = 50.50249!
        resources.ApplyResources(Me.ColumnDataName, "ColumnDataName")
        Me.ColumnDataName.Name = "ColumnDataName"
        Me.ColumnDataName.ReadOnly = True
        Me.ColumnDataName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnReadValue
        '
        Me.ColumnReadValue.DividerWidth = 3
        Me.ColumnReadValue.FillWeight = 37.87687!
        resources.ApplyResources(Me.ColumnReadValue, "ColumnReadValue")
        Me.ColumnReadValue.Name = "ColumnReadValue"
        Me.ColumnReadValue.ReadOnly = True
        Me.ColumnReadValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnSettingValue
        '
        Me.ColumnSettingValue.FillWeight = 37.87687!
        resources.ApplyResources(Me.ColumnSettingValue, "ColumnSettingValue")
        Me.ColumnSettingValue.Name = "ColumnSettingValue"
        Me.ColumnSettingValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'ColumnUnit
        '
        Me.ColumnUnit.FillWeight = 25.0!
        resources.ApplyResources(Me.ColumnUnit, "ColumnUnit")
        Me.ColumnUnit.MaxInputLength = 10
        Me.ColumnUnit.Name = "ColumnUnit"
        Me.ColumnUnit.ReadOnly = True
        Me.ColumnUnit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnDefaultValue
        '
        Me.ColumnDefaultValue.FillWeight = 37.87687!
        resources.ApplyResources(Me.ColumnDefaultValue, "ColumnDefaultValue")
        Me.ColumnDefaultValue.Name = "ColumnDefaultValue"
        Me.ColumnDefaultValue.ReadOnly = True
        Me.ColumnDefaultValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnRange
        '
        Me.ColumnRange.FillWeight = 37.87687!
        resources.ApplyResources(Me.ColumnRange, "ColumnRange")
        Me.ColumnRange.Name = "ColumnRange"
        Me.ColumnRange.ReadOnly = True
        Me.ColumnRange.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnDataName2
        '
        Me.ColumnDataName2.FillWeight = 37.87687!
        resources.ApplyResources(Me.ColumnDataName2, "ColumnDataName2")
        Me.ColumnDataName2.Name = "ColumnDataName2"
        Me.ColumnDataName2.ReadOnly = True
        Me.ColumnDataName2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnDefaultSortOrder
        '
        resources.ApplyResources(Me.ColumnDefaultSortOrder, "ColumnDefaultSortOrder")
        Me.ColumnDefaultSortOrder.Name = "ColumnDefaultSortOrder"
        Me.ColumnDefaultSortOrder.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnSortOrder
        '
        resources.ApplyResources(Me.ColumnSortOrder, "ColumnSortOrder")
        Me.ColumnSortOrder.Name = "ColumnSortOrder"
        Me.ColumnSortOrder.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ParameterTranslatorForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.RichTextBox2)
        Me.Controls.Add(Me.RichTextBox1)
        Me.Controls.Add(Me.DataGridView1)
        Me.MaximizeBox = False
        Me.Name = "ParameterTranslatorForm"
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TopMost = True
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTextBox2 As System.Windows.Forms.RichTextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColumnDataID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDataName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnReadValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnSettingValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnUnit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDefaultValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnRange As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDataName2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDefaultSortOrder As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnSortOrder As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
End Namespace
