namespace Draviria.MotorProgrammingUI
{
    partial class ProgrammingEditor
    {
        // components and Dispose stand in ProgrammingEditor.cs and ProgrammingEditor.SourceLoading.cs.

        #region コンポーネント デザイナで生成されたコード

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProgrammingEditor));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            this.programTabControl = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.ProgramNoTxt = new System.Windows.Forms.TextBox();
            this.ProgramNoLbl = new System.Windows.Forms.Label();
            this.ProgramNameTxt = new System.Windows.Forms.TextBox();
            this.ProgramNameLbl = new System.Windows.Forms.Label();
            this.TaskTabControl = new System.Windows.Forms.TabControl();
            this.Task1tabPage = new System.Windows.Forms.TabPage();
            this.comboBox1 = new System.Windows.Forms.ComboBox();
            this.ProgramStatusLbl = new System.Windows.Forms.Label();
            this.ProgramStatusTxt = new System.Windows.Forms.TextBox();
            this.programmingEditorGridView1 = new Draviria.MotorProgrammingUI.ProgrammingEditorGridView();
            this.programmingEditorContextMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.undoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.redoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.cutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.copyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.pasteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.deleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.insertToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.findToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.replaseToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ProgramCounterUnitLbl = new System.Windows.Forms.Label();
            this.ProgramCounterTxt = new System.Windows.Forms.TextBox();
            this.ProgramCounterLbl = new System.Windows.Forms.Label();
            this.ProgramNumUnitLbl = new System.Windows.Forms.Label();
            this.ProgramNumTxt = new System.Windows.Forms.TextBox();
            this.ProgramNumLbl = new System.Windows.Forms.Label();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.CalculationBtn = new System.Windows.Forms.Button();
            this.DataTabControl = new System.Windows.Forms.TabControl();
            this.dataTabPage1 = new System.Windows.Forms.TabPage();
            this.dataGridView1 = new System.Windows.Forms.DataGridView();
            this.VariableClm = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DefinitionClm = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ResultClm = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataCommentClm = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DeviceNameLbl = new System.Windows.Forms.Label();
            this.DeviceItemLbl = new System.Windows.Forms.Label();
            this.printDialogProgram = new System.Windows.Forms.PrintDialog();
            this.printDocumentProgram = new System.Drawing.Printing.PrintDocument();
            this.printPreviewDialogProgram = new System.Windows.Forms.PrintPreviewDialog();
            this.pageSetupDialogProgram = new System.Windows.Forms.PageSetupDialog();
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
            this.CloseTimer = new System.Windows.Forms.Timer(this.components);
            this.StatusTimer = new System.Windows.Forms.Timer(this.components);
            this.pictureBoxNotify = new System.Windows.Forms.PictureBox();
            this.labelNotify = new System.Windows.Forms.Label();
            this.LineClm = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.LabelClm = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.MnemonicClm = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Param1Clm = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Param2Clm = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Param3Clm = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Param4Clm = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Param5Clm = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Param6Clm = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.PrgramCommentClm = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.programTabControl.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.TaskTabControl.SuspendLayout();
            this.Task1tabPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.programmingEditorGridView1)).BeginInit();
            this.programmingEditorContextMenuStrip.SuspendLayout();
            this.tabPage2.SuspendLayout();
            this.DataTabControl.SuspendLayout();
            this.dataTabPage1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxNotify)).BeginInit();
            this.SuspendLayout();
            // 
            // programTabControl
            // 
            this.programTabControl.AccessibleDescription = null;
            this.programTabControl.AccessibleName = null;
            resources.ApplyResources(this.programTabControl, "programTabControl");
            this.programTabControl.BackgroundImage = null;
            this.programTabControl.Controls.Add(this.tabPage1);
            this.programTabControl.Controls.Add(this.tabPage2);
            this.programTabControl.Font = null;
            this.programTabControl.Name = "programTabControl";
            this.programTabControl.SelectedIndex = 0;
            // 
            // tabPage1
            // 
            this.tabPage1.AccessibleDescription = null;
            this.tabPage1.AccessibleName = null;
            resources.ApplyResources(this.tabPage1, "tabPage1");
            this.tabPage1.BackgroundImage = null;
            this.tabPage1.Controls.Add(this.ProgramNoTxt);
            this.tabPage1.Controls.Add(this.ProgramNoLbl);
            this.tabPage1.Controls.Add(this.ProgramNameTxt);
            this.tabPage1.Controls.Add(this.ProgramNameLbl);
            this.tabPage1.Controls.Add(this.TaskTabControl);
            this.tabPage1.Font = null;
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // ProgramNoTxt
            // 
            this.ProgramNoTxt.AccessibleDescription = null;
            this.ProgramNoTxt.AccessibleName = null;
            resources.ApplyResources(this.ProgramNoTxt, "ProgramNoTxt");
            this.ProgramNoTxt.BackgroundImage = null;
            this.ProgramNoTxt.Font = null;
            this.ProgramNoTxt.Name = "ProgramNoTxt";
            this.ProgramNoTxt.TextChanged += new System.EventHandler(this.ProgramNoTxt_TextChanged);
            this.ProgramNoTxt.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ProgramNoTxt_KeyPress);
            // 
            // ProgramNoLbl
            // 
            this.ProgramNoLbl.AccessibleDescription = null;
            this.ProgramNoLbl.AccessibleName = null;
            resources.ApplyResources(this.ProgramNoLbl, "ProgramNoLbl");
            this.ProgramNoLbl.AutoEllipsis = true;
            this.ProgramNoLbl.Font = null;
            this.ProgramNoLbl.Name = "ProgramNoLbl";
            // 
            // ProgramNameTxt
            // 
            this.ProgramNameTxt.AccessibleDescription = null;
            this.ProgramNameTxt.AccessibleName = null;
            resources.ApplyResources(this.ProgramNameTxt, "ProgramNameTxt");
            this.ProgramNameTxt.BackgroundImage = null;
            this.ProgramNameTxt.Font = null;
            this.ProgramNameTxt.Name = "ProgramNameTxt";
            this.ProgramNameTxt.TextChanged += new System.EventHandler(this.ProgramNameTxt_TextChanged);
            this.ProgramNameTxt.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ProgramNameTxt_KeyPress);
            this.ProgramNameTxt.Validating += new System.ComponentModel.CancelEventHandler(this.ProgramNameTxt_Validating);
            // 
            // ProgramNameLbl
            // 
            this.ProgramNameLbl.AccessibleDescription = null;
            this.ProgramNameLbl.AccessibleName = null;
            resources.ApplyResources(this.ProgramNameLbl, "ProgramNameLbl");
            this.ProgramNameLbl.AutoEllipsis = true;
            this.ProgramNameLbl.Font = null;
            this.ProgramNameLbl.Name = "ProgramNameLbl";
            // 
            // TaskTabControl
            // 
            this.TaskTabControl.AccessibleDescription = null;
            this.TaskTabControl.AccessibleName = null;
            resources.ApplyResources(this.TaskTabControl, "TaskTabControl");
            this.TaskTabControl.BackgroundImage = null;
            this.TaskTabControl.Controls.Add(this.Task1tabPage);
            this.TaskTabControl.Font = null;
            this.TaskTabControl.Name = "TaskTabControl";
            this.TaskTabControl.SelectedIndex = 0;
            this.TaskTabControl.SelectedIndexChanged += new System.EventHandler(this.TaskTabControl_SelectedIndexChanged);
            // 
            // Task1tabPage
            // 
            this.Task1tabPage.AccessibleDescription = null;
            this.Task1tabPage.AccessibleName = null;
            resources.ApplyResources(this.Task1tabPage, "Task1tabPage");
            this.Task1tabPage.BackColor = System.Drawing.Color.Transparent;
            this.Task1tabPage.BackgroundImage = null;
            this.Task1tabPage.Controls.Add(this.comboBox1);
            this.Task1tabPage.Controls.Add(this.ProgramStatusLbl);
            this.Task1tabPage.Controls.Add(this.ProgramStatusTxt);
            this.Task1tabPage.Controls.Add(this.programmingEditorGridView1);
            this.Task1tabPage.Controls.Add(this.ProgramCounterUnitLbl);
            this.Task1tabPage.Controls.Add(this.ProgramCounterTxt);
            this.Task1tabPage.Controls.Add(this.ProgramCounterLbl);
            this.Task1tabPage.Controls.Add(this.ProgramNumUnitLbl);
            this.Task1tabPage.Controls.Add(this.ProgramNumTxt);
            this.Task1tabPage.Controls.Add(this.ProgramNumLbl);
            this.Task1tabPage.Font = null;
            this.Task1tabPage.Name = "Task1tabPage";
            // 
            // comboBox1
            // 
            this.comboBox1.AccessibleDescription = null;
            this.comboBox1.AccessibleName = null;
            resources.ApplyResources(this.comboBox1, "comboBox1");
            this.comboBox1.BackgroundImage = null;
            this.comboBox1.Font = null;
            this.comboBox1.FormattingEnabled = true;
            this.comboBox1.Name = "comboBox1";
            this.comboBox1.SelectionChangeCommitted += new System.EventHandler(this.comboBox1_SelectionChangeCommitted);
            this.comboBox1.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.comboBox1_KeyPress);
            this.comboBox1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.comboBox1_KeyDown);
            this.comboBox1.TextUpdate += new System.EventHandler(this.comboBox1_TextUpdate);
            // 
            // ProgramStatusLbl
            // 
            this.ProgramStatusLbl.AccessibleDescription = null;
            this.ProgramStatusLbl.AccessibleName = null;
            resources.ApplyResources(this.ProgramStatusLbl, "ProgramStatusLbl");
            this.ProgramStatusLbl.AutoEllipsis = true;
            this.ProgramStatusLbl.Font = null;
            this.ProgramStatusLbl.Name = "ProgramStatusLbl";
            // 
            // ProgramStatusTxt
            // 
            this.ProgramStatusTxt.AccessibleDescription = null;
            this.ProgramStatusTxt.AccessibleName = null;
            resources.ApplyResources(this.ProgramStatusTxt, "ProgramStatusTxt");
            this.ProgramStatusTxt.BackgroundImage = null;
            this.ProgramStatusTxt.Font = null;
            this.ProgramStatusTxt.Name = "ProgramStatusTxt";
            this.ProgramStatusTxt.ReadOnly = true;
            this.ProgramStatusTxt.TabStop = false;
            // 
            // programmingEditorGridView1
            // 
            this.programmingEditorGridView1.AccessibleDescription = null;
            this.programmingEditorGridView1.AccessibleName = null;
            this.programmingEditorGridView1.AllowUserToAddRows = false;
            this.programmingEditorGridView1.AllowUserToDeleteRows = false;
            this.programmingEditorGridView1.AllowUserToResizeRows = false;
            resources.ApplyResources(this.programmingEditorGridView1, "programmingEditorGridView1");
            this.programmingEditorGridView1.BackgroundImage = null;
            this.programmingEditorGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.programmingEditorGridView1.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.LineClm,
            this.LabelClm,
            this.MnemonicClm,
            this.Param1Clm,
            this.Param2Clm,
            this.Param3Clm,
            this.Param4Clm,
            this.Param5Clm,
            this.Param6Clm,
            this.PrgramCommentClm});
            this.programmingEditorGridView1.ContextMenuStrip = this.programmingEditorContextMenuStrip;
            this.programmingEditorGridView1.EditStatus = false;
            this.programmingEditorGridView1.Font = null;
            this.programmingEditorGridView1.Name = "programmingEditorGridView1";
            this.programmingEditorGridView1.RowHeadersVisible = false;
            this.programmingEditorGridView1.RowTemplate.Height = 21;
            this.programmingEditorGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.programmingEditorGridView1.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.programmingEditorGridView1_CellValueChanged);
            this.programmingEditorGridView1.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.programmingEditorGridView1_CellBeginEdit);
            this.programmingEditorGridView1.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.programmingEditorGridView1_CellEndEdit);
            this.programmingEditorGridView1.CurrentCellChanged += new System.EventHandler(this.programmingEditorGridView1_CurrentCellChanged);
            // 
            // programmingEditorContextMenuStrip
            // 
            this.programmingEditorContextMenuStrip.AccessibleDescription = null;
            this.programmingEditorContextMenuStrip.AccessibleName = null;
            resources.ApplyResources(this.programmingEditorContextMenuStrip, "programmingEditorContextMenuStrip");
            this.programmingEditorContextMenuStrip.BackgroundImage = null;
            this.programmingEditorContextMenuStrip.Font = null;
            this.programmingEditorContextMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.undoToolStripMenuItem,
            this.redoToolStripMenuItem,
            this.toolStripSeparator1,
            this.cutToolStripMenuItem,
            this.copyToolStripMenuItem,
            this.pasteToolStripMenuItem,
            this.toolStripSeparator2,
            this.deleteToolStripMenuItem,
            this.insertToolStripMenuItem,
            this.toolStripSeparator3,
            this.findToolStripMenuItem,
            this.replaseToolStripMenuItem});
            this.programmingEditorContextMenuStrip.Name = "programmingEditorContextMenuStrip";
            // 
            // undoToolStripMenuItem
            // 
            this.undoToolStripMenuItem.AccessibleDescription = null;
            this.undoToolStripMenuItem.AccessibleName = null;
            resources.ApplyResources(this.undoToolStripMenuItem, "undoToolStripMenuItem");
            this.undoToolStripMenuItem.BackgroundImage = null;
            this.undoToolStripMenuItem.Name = "undoToolStripMenuItem";
            this.undoToolStripMenuItem.ShortcutKeyDisplayString = null;
            this.undoToolStripMenuItem.Click += new System.EventHandler(this.undoToolStripMenuItem_Click);
            // 
            // redoToolStripMenuItem
            // 
            this.redoToolStripMenuItem.AccessibleDescription = null;
            this.redoToolStripMenuItem.AccessibleName = null;
            resources.ApplyResources(this.redoToolStripMenuItem, "redoToolStripMenuItem");
            this.redoToolStripMenuItem.BackgroundImage = null;
            this.redoToolStripMenuItem.Name = "redoToolStripMenuItem";
            this.redoToolStripMenuItem.ShortcutKeyDisplayString = null;
            this.redoToolStripMenuItem.Click += new System.EventHandler(this.redoToolStripMenuItem_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.AccessibleDescription = null;
            this.toolStripSeparator1.AccessibleName = null;
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            // 
            // cutToolStripMenuItem
            // 
            this.cutToolStripMenuItem.AccessibleDescription = null;
            this.cutToolStripMenuItem.AccessibleName = null;
            resources.ApplyResources(this.cutToolStripMenuItem, "cutToolStripMenuItem");
            this.cutToolStripMenuItem.BackgroundImage = null;
            this.cutToolStripMenuItem.Name = "cutToolStripMenuItem";
            this.cutToolStripMenuItem.ShortcutKeyDisplayString = null;
            this.cutToolStripMenuItem.Click += new System.EventHandler(this.cutToolStripMenuItem_Click);
            // 
            // copyToolStripMenuItem
            // 
            this.copyToolStripMenuItem.AccessibleDescription = null;
            this.copyToolStripMenuItem.AccessibleName = null;
            resources.ApplyResources(this.copyToolStripMenuItem, "copyToolStripMenuItem");
            this.copyToolStripMenuItem.BackgroundImage = null;
            this.copyToolStripMenuItem.Name = "copyToolStripMenuItem";
            this.copyToolStripMenuItem.ShortcutKeyDisplayString = null;
            this.copyToolStripMenuItem.Click += new System.EventHandler(this.copyToolStripMenuItem_Click);
            // 
            // pasteToolStripMenuItem
            // 
            this.pasteToolStripMenuItem.AccessibleDescription = null;
            this.pasteToolStripMenuItem.AccessibleName = null;
            resources.ApplyResources(this.pasteToolStripMenuItem, "pasteToolStripMenuItem");
            this.pasteToolStripMenuItem.BackgroundImage = null;
            this.pasteToolStripMenuItem.Name = "pasteToolStripMenuItem";
            this.pasteToolStripMenuItem.ShortcutKeyDisplayString = null;
            this.pasteToolStripMenuItem.Click += new System.EventHandler(this.pasteToolStripMenuItem_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.AccessibleDescription = null;
            this.toolStripSeparator2.AccessibleName = null;
            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            // 
            // deleteToolStripMenuItem
            // 
            this.deleteToolStripMenuItem.AccessibleDescription = null;
            this.deleteToolStripMenuItem.AccessibleName = null;
            resources.ApplyResources(this.deleteToolStripMenuItem, "deleteToolStripMenuItem");
            this.deleteToolStripMenuItem.BackgroundImage = null;
            this.deleteToolStripMenuItem.Name = "deleteToolStripMenuItem";
            this.deleteToolStripMenuItem.ShortcutKeyDisplayString = null;
            this.deleteToolStripMenuItem.Click += new System.EventHandler(this.deleteToolStripMenuItem_Click);
            // 
            // insertToolStripMenuItem
            // 
            this.insertToolStripMenuItem.AccessibleDescription = null;
            this.insertToolStripMenuItem.AccessibleName = null;
            resources.ApplyResources(this.insertToolStripMenuItem, "insertToolStripMenuItem");
            this.insertToolStripMenuItem.BackgroundImage = null;
            this.insertToolStripMenuItem.Name = "insertToolStripMenuItem";
            this.insertToolStripMenuItem.ShortcutKeyDisplayString = null;
            this.insertToolStripMenuItem.Click += new System.EventHandler(this.insertToolStripMenuItem_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.AccessibleDescription = null;
            this.toolStripSeparator3.AccessibleName = null;
            resources.ApplyResources(this.toolStripSeparator3, "toolStripSeparator3");
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            // 
            // findToolStripMenuItem
            // 
            this.findToolStripMenuItem.AccessibleDescription = null;
            this.findToolStripMenuItem.AccessibleName = null;
            resources.ApplyResources(this.findToolStripMenuItem, "findToolStripMenuItem");
            this.findToolStripMenuItem.BackgroundImage = null;
            this.findToolStripMenuItem.Name = "findToolStripMenuItem";
            this.findToolStripMenuItem.ShortcutKeyDisplayString = null;
            this.findToolStripMenuItem.Click += new System.EventHandler(this.findToolStripMenuItem_Click);
            // 
            // replaseToolStripMenuItem
            // 
            this.replaseToolStripMenuItem.AccessibleDescription = null;
            this.replaseToolStripMenuItem.AccessibleName = null;
            resources.ApplyResources(this.replaseToolStripMenuItem, "replaseToolStripMenuItem");
            this.replaseToolStripMenuItem.BackgroundImage = null;
            this.replaseToolStripMenuItem.Name = "replaseToolStripMenuItem";
            this.replaseToolStripMenuItem.ShortcutKeyDisplayString = null;
            this.replaseToolStripMenuItem.Click += new System.EventHandler(this.replaseToolStripMenuItem_Click);
            // 
            // ProgramCounterUnitLbl
            // 
            this.ProgramCounterUnitLbl.AccessibleDescription = null;
            this.ProgramCounterUnitLbl.AccessibleName = null;
            resources.ApplyResources(this.ProgramCounterUnitLbl, "ProgramCounterUnitLbl");
            this.ProgramCounterUnitLbl.AutoEllipsis = true;
            this.ProgramCounterUnitLbl.Font = null;
            this.ProgramCounterUnitLbl.Name = "ProgramCounterUnitLbl";
            // 
            // ProgramCounterTxt
            // 
            this.ProgramCounterTxt.AccessibleDescription = null;
            this.ProgramCounterTxt.AccessibleName = null;
            resources.ApplyResources(this.ProgramCounterTxt, "ProgramCounterTxt");
            this.ProgramCounterTxt.BackgroundImage = null;
            this.ProgramCounterTxt.Font = null;
            this.ProgramCounterTxt.Name = "ProgramCounterTxt";
            this.ProgramCounterTxt.ReadOnly = true;
            this.ProgramCounterTxt.TabStop = false;
            // 
            // ProgramCounterLbl
            // 
            this.ProgramCounterLbl.AccessibleDescription = null;
            this.ProgramCounterLbl.AccessibleName = null;
            resources.ApplyResources(this.ProgramCounterLbl, "ProgramCounterLbl");
            this.ProgramCounterLbl.AutoEllipsis = true;
            this.ProgramCounterLbl.Font = null;
            this.ProgramCounterLbl.Name = "ProgramCounterLbl";
            // 
            // ProgramNumUnitLbl
            // 
            this.ProgramNumUnitLbl.AccessibleDescription = null;
            this.ProgramNumUnitLbl.AccessibleName = null;
            resources.ApplyResources(this.ProgramNumUnitLbl, "ProgramNumUnitLbl");
            this.ProgramNumUnitLbl.AutoEllipsis = true;
            this.ProgramNumUnitLbl.Font = null;
            this.ProgramNumUnitLbl.Name = "ProgramNumUnitLbl";
            // 
            // ProgramNumTxt
            // 
            this.ProgramNumTxt.AccessibleDescription = null;
            this.ProgramNumTxt.AccessibleName = null;
            resources.ApplyResources(this.ProgramNumTxt, "ProgramNumTxt");
            this.ProgramNumTxt.BackgroundImage = null;
            this.ProgramNumTxt.Font = null;
            this.ProgramNumTxt.Name = "ProgramNumTxt";
            this.ProgramNumTxt.ReadOnly = true;
            this.ProgramNumTxt.TabStop = false;
            // 
            // ProgramNumLbl
            // 
            this.ProgramNumLbl.AccessibleDescription = null;
            this.ProgramNumLbl.AccessibleName = null;
            resources.ApplyResources(this.ProgramNumLbl, "ProgramNumLbl");
            this.ProgramNumLbl.AutoEllipsis = true;
            this.ProgramNumLbl.Font = null;
            this.ProgramNumLbl.Name = "ProgramNumLbl";
            // 
            // tabPage2
            // 
            this.tabPage2.AccessibleDescription = null;
            this.tabPage2.AccessibleName = null;
            resources.ApplyResources(this.tabPage2, "tabPage2");
            this.tabPage2.BackgroundImage = null;
            this.tabPage2.Controls.Add(this.CalculationBtn);
            this.tabPage2.Controls.Add(this.DataTabControl);
            this.tabPage2.Font = null;
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.UseVisualStyleBackColor = true;
            // 
            // CalculationBtn
            // 
            this.CalculationBtn.AccessibleDescription = null;
            this.CalculationBtn.AccessibleName = null;
            resources.ApplyResources(this.CalculationBtn, "CalculationBtn");
            this.CalculationBtn.BackgroundImage = null;
            this.CalculationBtn.Font = null;
            this.CalculationBtn.Name = "CalculationBtn";
            this.CalculationBtn.UseVisualStyleBackColor = true;
            this.CalculationBtn.Click += new System.EventHandler(this.CalculationBtn_Click);
            // 
            // DataTabControl
            // 
            this.DataTabControl.AccessibleDescription = null;
            this.DataTabControl.AccessibleName = null;
            resources.ApplyResources(this.DataTabControl, "DataTabControl");
            this.DataTabControl.BackgroundImage = null;
            this.DataTabControl.Controls.Add(this.dataTabPage1);
            this.DataTabControl.Font = null;
            this.DataTabControl.Name = "DataTabControl";
            this.DataTabControl.SelectedIndex = 0;
            // 
            // dataTabPage1
            // 
            this.dataTabPage1.AccessibleDescription = null;
            this.dataTabPage1.AccessibleName = null;
            resources.ApplyResources(this.dataTabPage1, "dataTabPage1");
            this.dataTabPage1.BackgroundImage = null;
            this.dataTabPage1.Controls.Add(this.dataGridView1);
            this.dataTabPage1.Font = null;
            this.dataTabPage1.Name = "dataTabPage1";
            this.dataTabPage1.UseVisualStyleBackColor = true;
            // 
            // dataGridView1
            // 
            this.dataGridView1.AccessibleDescription = null;
            this.dataGridView1.AccessibleName = null;
            this.dataGridView1.AllowUserToAddRows = false;
            this.dataGridView1.AllowUserToDeleteRows = false;
            this.dataGridView1.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dataGridView1, "dataGridView1");
            this.dataGridView1.BackgroundImage = null;
            this.dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView1.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.VariableClm,
            this.DefinitionClm,
            this.ResultClm,
            this.DataCommentClm});
            this.dataGridView1.Font = null;
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.RowHeadersVisible = false;
            this.dataGridView1.RowTemplate.Height = 21;
            this.dataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            // 
            // VariableClm
            // 
            this.VariableClm.FillWeight = 80F;
            resources.ApplyResources(this.VariableClm, "VariableClm");
            this.VariableClm.Name = "VariableClm";
            this.VariableClm.ReadOnly = true;
            // 
            // DefinitionClm
            // 
            this.DefinitionClm.FillWeight = 200F;
            resources.ApplyResources(this.DefinitionClm, "DefinitionClm");
            this.DefinitionClm.Name = "DefinitionClm";
            // 
            // ResultClm
            // 
            this.ResultClm.FillWeight = 80F;
            resources.ApplyResources(this.ResultClm, "ResultClm");
            this.ResultClm.Name = "ResultClm";
            this.ResultClm.ReadOnly = true;
            // 
            // DataCommentClm
            // 
            this.DataCommentClm.FillWeight = 200F;
            resources.ApplyResources(this.DataCommentClm, "DataCommentClm");
            this.DataCommentClm.Name = "DataCommentClm";
            // 
            // DeviceNameLbl
            // 
            this.DeviceNameLbl.AccessibleDescription = null;
            this.DeviceNameLbl.AccessibleName = null;
            resources.ApplyResources(this.DeviceNameLbl, "DeviceNameLbl");
            this.DeviceNameLbl.AutoEllipsis = true;
            this.DeviceNameLbl.Font = null;
            this.DeviceNameLbl.Name = "DeviceNameLbl";
            // 
            // DeviceItemLbl
            // 
            this.DeviceItemLbl.AccessibleDescription = null;
            this.DeviceItemLbl.AccessibleName = null;
            resources.ApplyResources(this.DeviceItemLbl, "DeviceItemLbl");
            this.DeviceItemLbl.AutoEllipsis = true;
            this.DeviceItemLbl.Font = null;
            this.DeviceItemLbl.Name = "DeviceItemLbl";
            // 
            // printDialogProgram
            // 
            this.printDialogProgram.UseEXDialog = true;
            // 
            // printDocumentProgram
            // 
            this.printDocumentProgram.PrintPage += new System.Drawing.Printing.PrintPageEventHandler(this.printDocumentProgram_PrintPage);
            this.printDocumentProgram.BeginPrint += new System.Drawing.Printing.PrintEventHandler(this.printDocumentProgram_BeginPrint);
            // 
            // printPreviewDialogProgram
            // 
            this.printPreviewDialogProgram.AccessibleDescription = null;
            this.printPreviewDialogProgram.AccessibleName = null;
            resources.ApplyResources(this.printPreviewDialogProgram, "printPreviewDialogProgram");
            this.printPreviewDialogProgram.BackgroundImage = null;
            this.printPreviewDialogProgram.Font = null;
            this.printPreviewDialogProgram.Name = "printPreviewDialogProgram";
            // 
            // openFileDialog1
            // 
            resources.ApplyResources(this.openFileDialog1, "openFileDialog1");
            // 
            // saveFileDialog1
            // 
            resources.ApplyResources(this.saveFileDialog1, "saveFileDialog1");
            // 
            // CloseTimer
            // 
            this.CloseTimer.Tick += new System.EventHandler(this.CloseTimer_Tick);
            // 
            // StatusTimer
            // 
            this.StatusTimer.Tick += new System.EventHandler(this.StatusTimer_Tick);
            // 
            // pictureBoxNotify
            // 
            this.pictureBoxNotify.AccessibleDescription = null;
            this.pictureBoxNotify.AccessibleName = null;
            resources.ApplyResources(this.pictureBoxNotify, "pictureBoxNotify");
            this.pictureBoxNotify.BackgroundImage = null;
            this.pictureBoxNotify.Font = null;
            this.pictureBoxNotify.ImageLocation = null;
            this.pictureBoxNotify.Name = "pictureBoxNotify";
            this.pictureBoxNotify.TabStop = false;
            // 
            // labelNotify
            // 
            this.labelNotify.AccessibleDescription = null;
            this.labelNotify.AccessibleName = null;
            resources.ApplyResources(this.labelNotify, "labelNotify");
            this.labelNotify.AutoEllipsis = true;
            this.labelNotify.Font = null;
            this.labelNotify.Name = "labelNotify";
            // 
            // LineClm
            // 
            dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            this.LineClm.DefaultCellStyle = dataGridViewCellStyle5;
            this.LineClm.FillWeight = 36F;
            resources.ApplyResources(this.LineClm, "LineClm");
            this.LineClm.Name = "LineClm";
            this.LineClm.ReadOnly = true;
            // 
            // LabelClm
            // 
            this.LabelClm.FillWeight = 44F;
            resources.ApplyResources(this.LabelClm, "LabelClm");
            this.LabelClm.Name = "LabelClm";
            // 
            // MnemonicClm
            // 
            this.MnemonicClm.FillWeight = 80F;
            resources.ApplyResources(this.MnemonicClm, "MnemonicClm");
            this.MnemonicClm.Name = "MnemonicClm";
            this.MnemonicClm.ReadOnly = true;
            // 
            // Param1Clm
            // 
            this.Param1Clm.FillWeight = 70F;
            resources.ApplyResources(this.Param1Clm, "Param1Clm");
            this.Param1Clm.Name = "Param1Clm";
            this.Param1Clm.ReadOnly = true;
            // 
            // Param2Clm
            // 
            this.Param2Clm.FillWeight = 70F;
            resources.ApplyResources(this.Param2Clm, "Param2Clm");
            this.Param2Clm.Name = "Param2Clm";
            this.Param2Clm.ReadOnly = true;
            // 
            // Param3Clm
            // 
            this.Param3Clm.FillWeight = 70F;
            resources.ApplyResources(this.Param3Clm, "Param3Clm");
            this.Param3Clm.Name = "Param3Clm";
            this.Param3Clm.ReadOnly = true;
            // 
            // Param4Clm
            // 
            this.Param4Clm.FillWeight = 70F;
            resources.ApplyResources(this.Param4Clm, "Param4Clm");
            this.Param4Clm.Name = "Param4Clm";
            this.Param4Clm.ReadOnly = true;
            // 
            // Param5Clm
            // 
            this.Param5Clm.FillWeight = 70F;
            resources.ApplyResources(this.Param5Clm, "Param5Clm");
            this.Param5Clm.Name = "Param5Clm";
            this.Param5Clm.ReadOnly = true;
            // 
            // Param6Clm
            // 
            this.Param6Clm.FillWeight = 70F;
            resources.ApplyResources(this.Param6Clm, "Param6Clm");
            this.Param6Clm.Name = "Param6Clm";
            this.Param6Clm.ReadOnly = true;
            // 
            // PrgramCommentClm
            // 
            resources.ApplyResources(this.PrgramCommentClm, "PrgramCommentClm");
            this.PrgramCommentClm.Name = "PrgramCommentClm";
            // 
            // ProgrammingEditor
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.Controls.Add(this.labelNotify);
            this.Controls.Add(this.pictureBoxNotify);
            this.Controls.Add(this.DeviceItemLbl);
            this.Controls.Add(this.DeviceNameLbl);
            this.Controls.Add(this.programTabControl);
            this.Font = null;
            this.Name = "ProgrammingEditor";
            this.Load += new System.EventHandler(this.ProgrammingEditor_Load);
            this.Enter += new System.EventHandler(this.ProgrammingEditor_Enter);
            this.SizeChanged += new System.EventHandler(this.ProgrammingEditor_SizeChanged);
            this.programTabControl.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.tabPage1.PerformLayout();
            this.TaskTabControl.ResumeLayout(false);
            this.Task1tabPage.ResumeLayout(false);
            this.Task1tabPage.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.programmingEditorGridView1)).EndInit();
            this.programmingEditorContextMenuStrip.ResumeLayout(false);
            this.tabPage2.ResumeLayout(false);
            this.DataTabControl.ResumeLayout(false);
            this.dataTabPage1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxNotify)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
