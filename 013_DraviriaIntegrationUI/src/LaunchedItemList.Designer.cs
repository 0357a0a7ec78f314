namespace Draviria.IntegrationUI
{
    partial class LaunchedItemList
    {
        /// <summary>
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LaunchedItemList));
            this.dataGridViewLaunchedItem = new System.Windows.Forms.DataGridView();
            this.DisplayNameCol = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ExepathCol = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ArgumentCol = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DefaultDirectoryCol = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.buttonDown = new System.Windows.Forms.Button();
            this.buttonAdd = new System.Windows.Forms.Button();
            this.buttonEdit = new System.Windows.Forms.Button();
            this.buttonDelete = new System.Windows.Forms.Button();
            this.buttonUp = new System.Windows.Forms.Button();
            this.buttonSet = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewLaunchedItem)).BeginInit();
            this.SuspendLayout();
            // 
            // dataGridViewLaunchedItem
            // 
            this.dataGridViewLaunchedItem.AccessibleDescription = null;
            this.dataGridViewLaunchedItem.AccessibleName = null;
            this.dataGridViewLaunchedItem.AllowUserToAddRows = false;
            this.dataGridViewLaunchedItem.AllowUserToDeleteRows = false;
            this.dataGridViewLaunchedItem.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dataGridViewLaunchedItem, "dataGridViewLaunchedItem");
            this.dataGridViewLaunchedItem.BackgroundImage = null;
            this.dataGridViewLaunchedItem.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridViewLaunchedItem.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.DisplayNameCol,
            this.ExepathCol,
            this.ArgumentCol,
            this.DefaultDirectoryCol});
            this.dataGridViewLaunchedItem.Font = null;
            this.dataGridViewLaunchedItem.MultiSelect = false;
            this.dataGridViewLaunchedItem.Name = "dataGridViewLaunchedItem";
            this.dataGridViewLaunchedItem.ReadOnly = true;
            this.dataGridViewLaunchedItem.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToDisplayedHeaders;
            this.dataGridViewLaunchedItem.RowTemplate.Height = 21;
            this.dataGridViewLaunchedItem.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dataGridViewLaunchedItem.SelectionChanged += new System.EventHandler(this.LaunchedItemList_SelectionChanged);
            // 
            // DisplayNameCol
            // 
            this.DisplayNameCol.FillWeight = 101.5228F;
            resources.ApplyResources(this.DisplayNameCol, "DisplayNameCol");
            this.DisplayNameCol.Name = "DisplayNameCol";
            this.DisplayNameCol.ReadOnly = true;
            this.DisplayNameCol.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // ExepathCol
            // 
            this.ExepathCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.ExepathCol.FillWeight = 98.47716F;
            resources.ApplyResources(this.ExepathCol, "ExepathCol");
            this.ExepathCol.Name = "ExepathCol";
            this.ExepathCol.ReadOnly = true;
            this.ExepathCol.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // ArgumentCol
            // 
            resources.ApplyResources(this.ArgumentCol, "ArgumentCol");
            this.ArgumentCol.Name = "ArgumentCol";
            this.ArgumentCol.ReadOnly = true;
            this.ArgumentCol.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // DefaultDirectoryCol
            // 
            resources.ApplyResources(this.DefaultDirectoryCol, "DefaultDirectoryCol");
            this.DefaultDirectoryCol.Name = "DefaultDirectoryCol";
            this.DefaultDirectoryCol.ReadOnly = true;
            this.DefaultDirectoryCol.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // buttonDown
            // 
            this.buttonDown.AccessibleDescription = null;
            this.buttonDown.AccessibleName = null;
            this.buttonDown.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            resources.ApplyResources(this.buttonDown, "buttonDown");
            this.buttonDown.BackgroundImage = null;
            this.buttonDown.Font = null;
            this.buttonDown.Name = "buttonDown";
            this.buttonDown.UseVisualStyleBackColor = true;
            this.buttonDown.Click += new System.EventHandler(this.buttonDown_Click);
            // 
            // buttonAdd
            // 
            this.buttonAdd.AccessibleDescription = null;
            this.buttonAdd.AccessibleName = null;
            this.buttonAdd.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            resources.ApplyResources(this.buttonAdd, "buttonAdd");
            this.buttonAdd.BackgroundImage = null;
            this.buttonAdd.Font = null;
            this.buttonAdd.Name = "buttonAdd";
            this.buttonAdd.UseVisualStyleBackColor = true;
            this.buttonAdd.Click += new System.EventHandler(this.buttonAdd_Click);
            // 
            // buttonEdit
            // 
            this.buttonEdit.AccessibleDescription = null;
            this.buttonEdit.AccessibleName = null;
            this.buttonEdit.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            resources.ApplyResources(this.buttonEdit, "buttonEdit");
            this.buttonEdit.BackgroundImage = null;
            this.buttonEdit.Font = null;
            this.buttonEdit.Name = "buttonEdit";
            this.buttonEdit.UseVisualStyleBackColor = true;
            this.buttonEdit.Click += new System.EventHandler(this.buttonEdit_Click);
            // 
            // buttonDelete
            // 
            this.buttonDelete.AccessibleDescription = null;
            this.buttonDelete.AccessibleName = null;
            this.buttonDelete.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            resources.ApplyResources(this.buttonDelete, "buttonDelete");
            this.buttonDelete.BackgroundImage = null;
            this.buttonDelete.Font = null;
            this.buttonDelete.Name = "buttonDelete";
            this.buttonDelete.UseVisualStyleBackColor = true;
            this.buttonDelete.Click += new System.EventHandler(this.buttonDelete_Click);
            // 
            // buttonUp
            // 
            this.buttonUp.AccessibleDescription = null;
            this.buttonUp.AccessibleName = null;
            this.buttonUp.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            resources.ApplyResources(this.buttonUp, "buttonUp");
            this.buttonUp.BackgroundImage = null;
            this.buttonUp.Font = null;
            this.buttonUp.Name = "buttonUp";
            this.buttonUp.UseVisualStyleBackColor = true;
            this.buttonUp.Click += new System.EventHandler(this.buttonUp_Click);
            // 
            // buttonSet
            // 
            this.buttonSet.AccessibleDescription = null;
            this.buttonSet.AccessibleName = null;
            this.buttonSet.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            resources.ApplyResources(this.buttonSet, "buttonSet");
            this.buttonSet.BackgroundImage = null;
            this.buttonSet.Font = null;
            this.buttonSet.Name = "buttonSet";
            this.buttonSet.UseVisualStyleBackColor = true;
            this.buttonSet.Click += new System.EventHandler(this.buttonSet_Click);
            // 
            // buttonCancel
            // 
            this.buttonCancel.AccessibleDescription = null;
            this.buttonCancel.AccessibleName = null;
            this.buttonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.BackgroundImage = null;
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Font = null;
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // LaunchedItemList
            // 
            this.AcceptButton = this.buttonSet;
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.CancelButton = this.buttonCancel;
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.buttonSet);
            this.Controls.Add(this.buttonUp);
            this.Controls.Add(this.buttonDelete);
            this.Controls.Add(this.buttonEdit);
            this.Controls.Add(this.buttonAdd);
            this.Controls.Add(this.buttonDown);
            this.Controls.Add(this.dataGridViewLaunchedItem);
            this.Font = null;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = null;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "LaunchedItemList";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.LaunchedItemList_Load);
            this.Activated += new System.EventHandler(this.LaunchedItemList_Activated);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewLaunchedItem)).EndInit();
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.DataGridView dataGridViewLaunchedItem;
        private System.Windows.Forms.Button buttonDown;
        private System.Windows.Forms.Button buttonAdd;
        private System.Windows.Forms.Button buttonEdit;
        private System.Windows.Forms.Button buttonDelete;
        private System.Windows.Forms.Button buttonUp;
        private System.Windows.Forms.Button buttonSet;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.DataGridViewTextBoxColumn DisplayNameCol;
        private System.Windows.Forms.DataGridViewTextBoxColumn ExepathCol;
        private System.Windows.Forms.DataGridViewTextBoxColumn ArgumentCol;
        private System.Windows.Forms.DataGridViewTextBoxColumn DefaultDirectoryCol;
    }
}
