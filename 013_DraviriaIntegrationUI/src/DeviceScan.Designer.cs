namespace Draviria.IntegrationUI
{
	partial class DeviceScan
	{
		/// <summary>
		/// 必要なデザイナ変数です。
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// 使用されているすべてのリソースをクリーンアップします。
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

		#region Windows フォーム デザイナで生成されたコード

		/// <summary>
		/// デザイナ サポートに必要なメソッドです。このメソッドの内容を
		/// コード エディタで変更しないでください。
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DeviceScan));
			this.NetworkItemLbl = new System.Windows.Forms.Label();
			this.NetworkNameLbl = new System.Windows.Forms.Label();
			this.DeviceListGrd = new System.Windows.Forms.DataGridView();
			this.NoHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.DeviceNameHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.DeviceTypeHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.VenderNameHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.AddressHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ScanBtn = new System.Windows.Forms.Button();
			this.CancelBtn = new System.Windows.Forms.Button();
			this.AddBtn = new System.Windows.Forms.Button();
			this.ExplanationGrp = new System.Windows.Forms.GroupBox();
			this.ExplanationLbl = new System.Windows.Forms.Label();
			this.ChannelItemLbl = new System.Windows.Forms.Label();
			this.channelComboBox = new System.Windows.Forms.ComboBox();
			((System.ComponentModel.ISupportInitialize)(this.DeviceListGrd)).BeginInit();
			this.ExplanationGrp.SuspendLayout();
			this.SuspendLayout();
			// 
			// NetworkItemLbl
			// 
			this.NetworkItemLbl.AccessibleDescription = null;
			this.NetworkItemLbl.AccessibleName = null;
			resources.ApplyResources(this.NetworkItemLbl, "NetworkItemLbl");
			this.NetworkItemLbl.AutoEllipsis = true;
			this.NetworkItemLbl.Font = null;
			this.NetworkItemLbl.Name = "NetworkItemLbl";
			// 
			// NetworkNameLbl
			// 
			this.NetworkNameLbl.AccessibleDescription = null;
			this.NetworkNameLbl.AccessibleName = null;
			resources.ApplyResources(this.NetworkNameLbl, "NetworkNameLbl");
			this.NetworkNameLbl.Font = null;
			this.NetworkNameLbl.Name = "NetworkNameLbl";
			// 
			// DeviceListGrd
			// 
			this.DeviceListGrd.AccessibleDescription = null;
			this.DeviceListGrd.AccessibleName = null;
			this.DeviceListGrd.AllowUserToAddRows = false;
			this.DeviceListGrd.AllowUserToDeleteRows = false;
			this.DeviceListGrd.AllowUserToResizeRows = false;
			resources.ApplyResources(this.DeviceListGrd, "DeviceListGrd");
			this.DeviceListGrd.BackgroundImage = null;
			this.DeviceListGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.DeviceListGrd.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.NoHdr,
            this.DeviceNameHdr,
            this.DeviceTypeHdr,
            this.VenderNameHdr,
            this.AddressHdr});
			this.DeviceListGrd.Font = null;
			this.DeviceListGrd.Name = "DeviceListGrd";
			this.DeviceListGrd.ReadOnly = true;
			this.DeviceListGrd.RowHeadersVisible = false;
			this.DeviceListGrd.RowTemplate.Height = 21;
			// 
			// NoHdr
			// 
			resources.ApplyResources(this.NoHdr, "NoHdr");
			this.NoHdr.Name = "NoHdr";
			this.NoHdr.ReadOnly = true;
			// 
			// DeviceNameHdr
			// 
			resources.ApplyResources(this.DeviceNameHdr, "DeviceNameHdr");
			this.DeviceNameHdr.Name = "DeviceNameHdr";
			this.DeviceNameHdr.ReadOnly = true;
			// 
			// DeviceTypeHdr
			// 
			resources.ApplyResources(this.DeviceTypeHdr, "DeviceTypeHdr");
			this.DeviceTypeHdr.Name = "DeviceTypeHdr";
			this.DeviceTypeHdr.ReadOnly = true;
			// 
			// VenderNameHdr
			// 
			resources.ApplyResources(this.VenderNameHdr, "VenderNameHdr");
			this.VenderNameHdr.Name = "VenderNameHdr";
			this.VenderNameHdr.ReadOnly = true;
			// 
			// AddressHdr
			// 
			resources.ApplyResources(this.AddressHdr, "AddressHdr");
			this.AddressHdr.Name = "AddressHdr";
			this.AddressHdr.ReadOnly = true;
			// 
			// ScanBtn
			// 
			this.ScanBtn.AccessibleDescription = null;
			this.ScanBtn.AccessibleName = null;
			resources.ApplyResources(this.ScanBtn, "ScanBtn");
			this.ScanBtn.AutoEllipsis = true;
			this.ScanBtn.BackgroundImage = null;
			this.ScanBtn.Font = null;
			this.ScanBtn.Name = "ScanBtn";
			this.ScanBtn.UseVisualStyleBackColor = true;
			this.ScanBtn.Click += new System.EventHandler(this.ScanBtn_Click);
			// 
			// CancelBtn
			// 
			this.CancelBtn.AccessibleDescription = null;
			this.CancelBtn.AccessibleName = null;
			resources.ApplyResources(this.CancelBtn, "CancelBtn");
			this.CancelBtn.AutoEllipsis = true;
			this.CancelBtn.BackgroundImage = null;
			this.CancelBtn.Font = null;
			this.CancelBtn.Name = "CancelBtn";
			this.CancelBtn.UseVisualStyleBackColor = true;
			this.CancelBtn.Click += new System.EventHandler(this.CancelBtn_Click);
			// 
			// AddBtn
			// 
			this.AddBtn.AccessibleDescription = null;
			this.AddBtn.AccessibleName = null;
			resources.ApplyResources(this.AddBtn, "AddBtn");
			this.AddBtn.BackgroundImage = null;
			this.AddBtn.Font = null;
			this.AddBtn.Name = "AddBtn";
			this.AddBtn.UseVisualStyleBackColor = true;
			this.AddBtn.Click += new System.EventHandler(this.AddBtn_Click);
			// 
			// ExplanationGrp
			// 
			this.ExplanationGrp.AccessibleDescription = null;
			this.ExplanationGrp.AccessibleName = null;
			resources.ApplyResources(this.ExplanationGrp, "ExplanationGrp");
			this.ExplanationGrp.BackgroundImage = null;
			this.ExplanationGrp.Controls.Add(this.ExplanationLbl);
			this.ExplanationGrp.Font = null;
			this.ExplanationGrp.Name = "ExplanationGrp";
			this.ExplanationGrp.TabStop = false;
			// 
			// ExplanationLbl
			// 
			this.ExplanationLbl.AccessibleDescription = null;
			this.ExplanationLbl.AccessibleName = null;
			resources.ApplyResources(this.ExplanationLbl, "ExplanationLbl");
			this.ExplanationLbl.AutoEllipsis = true;
			this.ExplanationLbl.Font = null;
			this.ExplanationLbl.Name = "ExplanationLbl";
			// 
			// ChannelItemLbl
			// 
			this.ChannelItemLbl.AccessibleDescription = null;
			this.ChannelItemLbl.AccessibleName = null;
			resources.ApplyResources(this.ChannelItemLbl, "ChannelItemLbl");
			this.ChannelItemLbl.AutoEllipsis = true;
			this.ChannelItemLbl.Font = null;
			this.ChannelItemLbl.Name = "ChannelItemLbl";
			// 
			// channelComboBox
			// 
			this.channelComboBox.AccessibleDescription = null;
			this.channelComboBox.AccessibleName = null;
			resources.ApplyResources(this.channelComboBox, "channelComboBox");
			this.channelComboBox.BackgroundImage = null;
			this.channelComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.channelComboBox.Font = null;
			this.channelComboBox.FormattingEnabled = true;
			this.channelComboBox.Name = "channelComboBox";
            this.channelComboBox.SelectedIndexChanged += new System.EventHandler(this.channelComboBox_SelectedIndexChanged);
			// 
			// DeviceScan
			// 
			this.AccessibleDescription = null;
			this.AccessibleName = null;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackgroundImage = null;
			this.Controls.Add(this.channelComboBox);
			this.Controls.Add(this.ChannelItemLbl);
			this.Controls.Add(this.ExplanationGrp);
			this.Controls.Add(this.AddBtn);
			this.Controls.Add(this.CancelBtn);
			this.Controls.Add(this.ScanBtn);
			this.Controls.Add(this.DeviceListGrd);
			this.Controls.Add(this.NetworkNameLbl);
			this.Controls.Add(this.NetworkItemLbl);
			this.Font = null;
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = null;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "DeviceScan";
			this.ShowInTaskbar = false;
			this.Load += new System.EventHandler(this.DeviceScan_Load);
			this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.DeviceScan_FormClosed);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.DeviceScan_FormClosing);
			((System.ComponentModel.ISupportInitialize)(this.DeviceListGrd)).EndInit();
			this.ExplanationGrp.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		#endregion
		
	    private System.Windows.Forms.Label NetworkItemLbl;
		private System.Windows.Forms.Label NetworkNameLbl;
		private System.Windows.Forms.DataGridView DeviceListGrd;
		private System.Windows.Forms.Button ScanBtn;
		private System.Windows.Forms.Button CancelBtn;
		private System.Windows.Forms.Button AddBtn;
		private System.Windows.Forms.GroupBox ExplanationGrp;
		private System.Windows.Forms.Label ChannelItemLbl;
		private System.Windows.Forms.ComboBox channelComboBox;
		private System.Windows.Forms.Label ExplanationLbl;
		private System.Windows.Forms.DataGridViewTextBoxColumn NoHdr;
		private System.Windows.Forms.DataGridViewTextBoxColumn DeviceNameHdr;
		private System.Windows.Forms.DataGridViewTextBoxColumn DeviceTypeHdr;
		private System.Windows.Forms.DataGridViewTextBoxColumn VenderNameHdr;
		private System.Windows.Forms.DataGridViewTextBoxColumn AddressHdr;
	}
}
