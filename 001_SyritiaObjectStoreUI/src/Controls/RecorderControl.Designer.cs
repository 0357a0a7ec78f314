namespace Syritia.ObjectStoreUI.Controls
{
	partial class RecorderControl
	{
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RecorderControl));
			this.listViewCommands = new System.Windows.Forms.ListView();
			this.columnIcon = new System.Windows.Forms.ColumnHeader();
			this.columnName = new System.Windows.Forms.ColumnHeader();
			this.columnDescription = new System.Windows.Forms.ColumnHeader();
			this.imageList = new System.Windows.Forms.ImageList(this.components);
			this.toolStrip = new System.Windows.Forms.ToolStrip();
			this.toolStripButtonLoad = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonSave = new System.Windows.Forms.ToolStripButton();
			this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
			this.toolStripButtonRecord = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonStop = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonPlay = new System.Windows.Forms.ToolStripButton();
			this.toolStripLabelStatus = new System.Windows.Forms.ToolStripLabel();
			this.openFileDialog = new System.Windows.Forms.OpenFileDialog();
			this.saveFileDialog = new System.Windows.Forms.SaveFileDialog();
			this.backgroundWorker = new System.ComponentModel.BackgroundWorker();
			this.toolStrip.SuspendLayout();
			this.SuspendLayout();
			// 
			// listViewCommands
			// 
			resources.ApplyResources(this.listViewCommands, "listViewCommands");
			this.listViewCommands.CheckBoxes = true;
			this.listViewCommands.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnIcon,
            this.columnName,
            this.columnDescription});
			this.listViewCommands.Name = "listViewCommands";
			this.listViewCommands.StateImageList = this.imageList;
			this.listViewCommands.UseCompatibleStateImageBehavior = false;
			this.listViewCommands.View = System.Windows.Forms.View.Details;
			// 
			// columnIcon
			// 
			resources.ApplyResources(this.columnIcon, "columnIcon");
			// 
			// columnName
			// 
			resources.ApplyResources(this.columnName, "columnName");
			// 
			// columnDescription
			// 
			resources.ApplyResources(this.columnDescription, "columnDescription");
			// 
			// imageList
			// 
			this.imageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList.ImageStream")));
			this.imageList.TransparentColor = System.Drawing.Color.Transparent;
			this.imageList.Images.SetKeyName(0, "services.ico");
			this.imageList.Images.SetKeyName(1, "servicerunning.ico");
			// 
			// toolStrip
			// 
			resources.ApplyResources(this.toolStrip, "toolStrip");
			this.toolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonLoad,
            this.toolStripButtonSave,
            this.toolStripSeparator1,
            this.toolStripButtonRecord,
            this.toolStripButtonStop,
            this.toolStripButtonPlay,
            this.toolStripLabelStatus});
			this.toolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow;
			this.toolStrip.Name = "toolStrip";
			// 
			// toolStripButtonLoad
			// 
			this.toolStripButtonLoad.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripButtonLoad.Image = global::Syritia.ObjectStoreUI.Properties.Resources.Open;
			resources.ApplyResources(this.toolStripButtonLoad, "toolStripButtonLoad");
			this.toolStripButtonLoad.Name = "toolStripButtonLoad";
			this.toolStripButtonLoad.Click += new System.EventHandler(this.toolStripButtonLoad_Click);
			// 
			// toolStripButtonSave
			// 
			this.toolStripButtonSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			resources.ApplyResources(this.toolStripButtonSave, "toolStripButtonSave");
			this.toolStripButtonSave.Image = global::Syritia.ObjectStoreUI.Properties.Resources.Save;
			this.toolStripButtonSave.Name = "toolStripButtonSave";
			this.toolStripButtonSave.Click += new System.EventHandler(this.toolStripButtonSave_Click);
			// 
			// toolStripSeparator1
			// 
			this.toolStripSeparator1.Name = "toolStripSeparator1";
			resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
			// 
			// toolStripButtonRecord
			// 
			this.toolStripButtonRecord.Image = global::Syritia.ObjectStoreUI.Properties.Resources.Record;
			resources.ApplyResources(this.toolStripButtonRecord, "toolStripButtonRecord");
			this.toolStripButtonRecord.Name = "toolStripButtonRecord";
			this.toolStripButtonRecord.Click += new System.EventHandler(this.toolStripButtonRecord_Click);
			// 
			// toolStripButtonStop
			// 
			resources.ApplyResources(this.toolStripButtonStop, "toolStripButtonStop");
			this.toolStripButtonStop.Image = global::Syritia.ObjectStoreUI.Properties.Resources.Stop;
			this.toolStripButtonStop.Name = "toolStripButtonStop";
			this.toolStripButtonStop.Click += new System.EventHandler(this.toolStripButtonStop_Click);
			// 
			// toolStripButtonPlay
			// 
			resources.ApplyResources(this.toolStripButtonPlay, "toolStripButtonPlay");
			this.toolStripButtonPlay.Image = global::Syritia.ObjectStoreUI.Properties.Resources.Play;
			this.toolStripButtonPlay.Name = "toolStripButtonPlay";
			this.toolStripButtonPlay.Click += new System.EventHandler(this.toolStripButtonPlay_Click);
			// 
			// toolStripLabelStatus
			// 
			this.toolStripLabelStatus.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
			this.toolStripLabelStatus.Name = "toolStripLabelStatus";
			resources.ApplyResources(this.toolStripLabelStatus, "toolStripLabelStatus");
			// 
			// openFileDialog
			// 
			this.openFileDialog.DefaultExt = "recx";
			resources.ApplyResources(this.openFileDialog, "openFileDialog");
			// 
			// saveFileDialog
			// 
			this.saveFileDialog.DefaultExt = "recx";
			resources.ApplyResources(this.saveFileDialog, "saveFileDialog");
			// 
			// backgroundWorker
			// 
			this.backgroundWorker.WorkerReportsProgress = true;
			this.backgroundWorker.WorkerSupportsCancellation = true;
			this.backgroundWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(this.backgroundWorker_DoWork);
			this.backgroundWorker.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.backgroundWorker_ProgressChanged);
			// 
			// RecorderControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.toolStrip);
			this.Controls.Add(this.listViewCommands);
			this.Name = "RecorderControl";
			this.toolStrip.ResumeLayout(false);
			this.toolStrip.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion

		private System.Windows.Forms.ListView listViewCommands;
		private System.Windows.Forms.ColumnHeader columnIcon;
		private System.Windows.Forms.ColumnHeader columnName;
		private System.Windows.Forms.ColumnHeader columnDescription;
		private System.Windows.Forms.ToolStrip toolStrip;
		private System.Windows.Forms.ToolStripButton toolStripButtonRecord;
		private System.Windows.Forms.ToolStripButton toolStripButtonStop;
		private System.Windows.Forms.ToolStripButton toolStripButtonSave;
		private System.Windows.Forms.ToolStripButton toolStripButtonPlay;
		private System.Windows.Forms.ToolStripLabel toolStripLabelStatus;
		private System.Windows.Forms.OpenFileDialog openFileDialog;
		private System.Windows.Forms.SaveFileDialog saveFileDialog;
		private System.Windows.Forms.ToolStripButton toolStripButtonLoad;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
		private System.Windows.Forms.ImageList imageList;
		private System.ComponentModel.BackgroundWorker backgroundWorker;
	}
}
