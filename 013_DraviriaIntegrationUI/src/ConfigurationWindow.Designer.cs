namespace Draviria.IntegrationUI
{
    partial class ConfigurationWindow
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

        #region コンポーネント デザイナで生成されたコード

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ConfigurationWindow));
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.DisplayChangeGrpBx = new System.Windows.Forms.GroupBox();
            this.ChannelDispFlag = new System.Windows.Forms.CheckBox();
            this.DisplayChangePart = new System.Windows.Forms.RadioButton();
            this.DisplayChangeAll = new System.Windows.Forms.RadioButton();
            this.configurationContextMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItemParameterOpen = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemProgramOpen = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.connectToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.disconnectToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.scanToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.nameChangeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.scrollTimer = new System.Windows.Forms.Timer(this.components);
            this.ConfigurationDisplay = new Draviria.IntegrationUI.ConfigurationListview();
            this.NetworkPassDisplay = new Draviria.IntegrationUI.ConfigurationListview();
            this.DisplayChangeGrpBx.SuspendLayout();
            this.configurationContextMenuStrip.SuspendLayout();
            this.SuspendLayout();
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "");
            this.imageList1.Images.SetKeyName(1, "");
            this.imageList1.Images.SetKeyName(2, "Network.ico");
            this.imageList1.Images.SetKeyName(3, "Device.ico");
            this.imageList1.Images.SetKeyName(4, "Gateway.ico");
            // 
            // DisplayChangeGrpBx
            // 
            this.DisplayChangeGrpBx.AccessibleDescription = null;
            this.DisplayChangeGrpBx.AccessibleName = null;
            resources.ApplyResources(this.DisplayChangeGrpBx, "DisplayChangeGrpBx");
            this.DisplayChangeGrpBx.BackgroundImage = null;
            this.DisplayChangeGrpBx.Controls.Add(this.ChannelDispFlag);
            this.DisplayChangeGrpBx.Controls.Add(this.DisplayChangePart);
            this.DisplayChangeGrpBx.Controls.Add(this.DisplayChangeAll);
            this.DisplayChangeGrpBx.Font = null;
            this.DisplayChangeGrpBx.Name = "DisplayChangeGrpBx";
            this.DisplayChangeGrpBx.TabStop = false;
            // 
            // ChannelDispFlag
            // 
            this.ChannelDispFlag.AccessibleDescription = null;
            this.ChannelDispFlag.AccessibleName = null;
            resources.ApplyResources(this.ChannelDispFlag, "ChannelDispFlag");
            this.ChannelDispFlag.AutoEllipsis = true;
            this.ChannelDispFlag.BackgroundImage = null;
            this.ChannelDispFlag.Font = null;
            this.ChannelDispFlag.Name = "ChannelDispFlag";
            this.ChannelDispFlag.UseVisualStyleBackColor = true;
            this.ChannelDispFlag.CheckedChanged += new System.EventHandler(this.ChannelDispFlag_CheckedChanged);
            // 
            // DisplayChangePart
            // 
            this.DisplayChangePart.AccessibleDescription = null;
            this.DisplayChangePart.AccessibleName = null;
            resources.ApplyResources(this.DisplayChangePart, "DisplayChangePart");
            this.DisplayChangePart.AutoEllipsis = true;
            this.DisplayChangePart.BackgroundImage = null;
            this.DisplayChangePart.Font = null;
            this.DisplayChangePart.Name = "DisplayChangePart";
            this.DisplayChangePart.TabStop = true;
            this.DisplayChangePart.UseVisualStyleBackColor = true;
            this.DisplayChangePart.CheckedChanged += new System.EventHandler(this.DisplayChangePart_CheckedChanged);
            // 
            // DisplayChangeAll
            // 
            this.DisplayChangeAll.AccessibleDescription = null;
            this.DisplayChangeAll.AccessibleName = null;
            resources.ApplyResources(this.DisplayChangeAll, "DisplayChangeAll");
            this.DisplayChangeAll.AutoEllipsis = true;
            this.DisplayChangeAll.BackgroundImage = null;
            this.DisplayChangeAll.Font = null;
            this.DisplayChangeAll.Name = "DisplayChangeAll";
            this.DisplayChangeAll.TabStop = true;
            this.DisplayChangeAll.UseVisualStyleBackColor = true;
            this.DisplayChangeAll.CheckedChanged += new System.EventHandler(this.DisplayChangeAll_CheckedChanged);
            // 
            // configurationContextMenuStrip
            // 
            this.configurationContextMenuStrip.AccessibleDescription = null;
            this.configurationContextMenuStrip.AccessibleName = null;
            resources.ApplyResources(this.configurationContextMenuStrip, "configurationContextMenuStrip");
            this.configurationContextMenuStrip.BackgroundImage = null;
            this.configurationContextMenuStrip.Font = null;
            this.configurationContextMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemParameterOpen,
            this.toolStripMenuItemProgramOpen,
            this.toolStripSeparator2,
            this.connectToolStripMenuItem,
            this.disconnectToolStripMenuItem,
            this.scanToolStripMenuItem,
            this.deleteToolStripMenuItem,
            this.nameChangeToolStripMenuItem,
            this.toolStripSeparator1});
            this.configurationContextMenuStrip.Name = "contextMenuStrip1";
            // 
            // toolStripMenuItemParameterOpen
            // 
            this.toolStripMenuItemParameterOpen.AccessibleDescription = null;
            this.toolStripMenuItemParameterOpen.AccessibleName = null;
            resources.ApplyResources(this.toolStripMenuItemParameterOpen, "toolStripMenuItemParameterOpen");
            this.toolStripMenuItemParameterOpen.BackgroundImage = null;
            this.toolStripMenuItemParameterOpen.Name = "toolStripMenuItemParameterOpen";
            this.toolStripMenuItemParameterOpen.ShortcutKeyDisplayString = null;
            this.toolStripMenuItemParameterOpen.Click += new System.EventHandler(this.toolStripMenuItemParameterOpen_Click);
            // 
            // toolStripMenuItemProgramOpen
            // 
            this.toolStripMenuItemProgramOpen.AccessibleDescription = null;
            this.toolStripMenuItemProgramOpen.AccessibleName = null;
            resources.ApplyResources(this.toolStripMenuItemProgramOpen, "toolStripMenuItemProgramOpen");
            this.toolStripMenuItemProgramOpen.BackgroundImage = null;
            this.toolStripMenuItemProgramOpen.Name = "toolStripMenuItemProgramOpen";
            this.toolStripMenuItemProgramOpen.ShortcutKeyDisplayString = null;
            this.toolStripMenuItemProgramOpen.Click += new System.EventHandler(this.toolStripMenuItemProgramOpen_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.AccessibleDescription = null;
            this.toolStripSeparator2.AccessibleName = null;
            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            // 
            // connectToolStripMenuItem
            // 
            this.connectToolStripMenuItem.AccessibleDescription = null;
            this.connectToolStripMenuItem.AccessibleName = null;
            resources.ApplyResources(this.connectToolStripMenuItem, "connectToolStripMenuItem");
            this.connectToolStripMenuItem.BackgroundImage = null;
            this.connectToolStripMenuItem.Name = "connectToolStripMenuItem";
            this.connectToolStripMenuItem.ShortcutKeyDisplayString = null;
            this.connectToolStripMenuItem.Click += new System.EventHandler(this.connectToolStripMenuItem_Click);
            // 
            // disconnectToolStripMenuItem
            // 
            this.disconnectToolStripMenuItem.AccessibleDescription = null;
            this.disconnectToolStripMenuItem.AccessibleName = null;
            resources.ApplyResources(this.disconnectToolStripMenuItem, "disconnectToolStripMenuItem");
            this.disconnectToolStripMenuItem.BackgroundImage = null;
            this.disconnectToolStripMenuItem.Name = "disconnectToolStripMenuItem";
            this.disconnectToolStripMenuItem.ShortcutKeyDisplayString = null;
            this.disconnectToolStripMenuItem.Click += new System.EventHandler(this.disconnectToolStripMenuItem_Click);
            // 
            // scanToolStripMenuItem
            // 
            this.scanToolStripMenuItem.AccessibleDescription = null;
            this.scanToolStripMenuItem.AccessibleName = null;
            resources.ApplyResources(this.scanToolStripMenuItem, "scanToolStripMenuItem");
            this.scanToolStripMenuItem.BackgroundImage = null;
            this.scanToolStripMenuItem.Name = "scanToolStripMenuItem";
            this.scanToolStripMenuItem.ShortcutKeyDisplayString = null;
            this.scanToolStripMenuItem.Click += new System.EventHandler(this.scanToolStripMenuItem_Click);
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
            // nameChangeToolStripMenuItem
            // 
            this.nameChangeToolStripMenuItem.AccessibleDescription = null;
            this.nameChangeToolStripMenuItem.AccessibleName = null;
            resources.ApplyResources(this.nameChangeToolStripMenuItem, "nameChangeToolStripMenuItem");
            this.nameChangeToolStripMenuItem.BackgroundImage = null;
            this.nameChangeToolStripMenuItem.Name = "nameChangeToolStripMenuItem";
            this.nameChangeToolStripMenuItem.ShortcutKeyDisplayString = null;
            this.nameChangeToolStripMenuItem.Click += new System.EventHandler(this.nameChangeToolStripMenuItem_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.AccessibleDescription = null;
            this.toolStripSeparator1.AccessibleName = null;
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            // 
            // scrollTimer
            // 
            this.scrollTimer.Tick += new System.EventHandler(this.scrollTimer_Tick);
            // 
            // ConfigurationDisplay
            // 
            this.ConfigurationDisplay.AccessibleDescription = null;
            this.ConfigurationDisplay.AccessibleName = null;
            this.ConfigurationDisplay.Activation = System.Windows.Forms.ItemActivation.OneClick;
            resources.ApplyResources(this.ConfigurationDisplay, "ConfigurationDisplay");
            this.ConfigurationDisplay.AllowDrop = true;
            this.ConfigurationDisplay.AutoArrange = false;
            this.ConfigurationDisplay.BackgroundImage = null;
            this.ConfigurationDisplay.BasePoint = new System.Drawing.Point(0, 0);
            this.ConfigurationDisplay.basePointX = 0;
            this.ConfigurationDisplay.basePointY = 0;
            this.ConfigurationDisplay.Cursor = System.Windows.Forms.Cursors.Default;
            this.ConfigurationDisplay.Font = null;
            this.ConfigurationDisplay.LargeImageList = this.imageList1;
            this.ConfigurationDisplay.MultiSelect = false;
            this.ConfigurationDisplay.Name = "ConfigurationDisplay";
            this.ConfigurationDisplay.ScrollPoint = new System.Drawing.Point(0, 0);
            this.ConfigurationDisplay.SmallImageList = this.imageList1;
            this.ConfigurationDisplay.TabStop = false;
            this.ConfigurationDisplay.UseCompatibleStateImageBehavior = false;
            this.ConfigurationDisplay.MouseClick += new System.Windows.Forms.MouseEventHandler(this.ConfigurationDisplay_MouseClick);
            this.ConfigurationDisplay.AfterLabelEdit += new System.Windows.Forms.LabelEditEventHandler(this.ConfigurationDisplay_AfterLabelEdit);
            this.ConfigurationDisplay.ItemMouseHover += new System.Windows.Forms.ListViewItemMouseHoverEventHandler(this.ConfigurationDisplay_ItemMouseHover);
            this.ConfigurationDisplay.MouseUp += new System.Windows.Forms.MouseEventHandler(this.ConfigurationDisplay_MouseUp);
            this.ConfigurationDisplay.Enter += new System.EventHandler(this.ConfigurationDisplay_Enter);
            this.ConfigurationDisplay.DragDrop += new System.Windows.Forms.DragEventHandler(this.ConfigurationDisplay_DragDrop);
            this.ConfigurationDisplay.MouseEnter += new System.EventHandler(this.ConfigurationDisplay_MouseEnter);
            this.ConfigurationDisplay.MouseMove += new System.Windows.Forms.MouseEventHandler(this.ConfigurationDisplay_MouseMove);
            this.ConfigurationDisplay.ItemSelectionChanged += new System.Windows.Forms.ListViewItemSelectionChangedEventHandler(this.ConfigurationDisplay_ItemSelectionChanged);
            this.ConfigurationDisplay.DragEnter += new System.Windows.Forms.DragEventHandler(this.ConfigurationDisplay_DragEnter);
            this.ConfigurationDisplay.DragLeave += new System.EventHandler(this.ConfigurationDisplay_DragLeave);
            this.ConfigurationDisplay.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.ConfigurationDisplay_ItemDrag);
            this.ConfigurationDisplay.DragOver += new System.Windows.Forms.DragEventHandler(this.ConfigurationDisplay_DragOver);
            this.ConfigurationDisplay.MouseLeave += new System.EventHandler(this.ConfigurationDisplay_MouseLeave);
            // 
            // NetworkPassDisplay
            // 
            this.NetworkPassDisplay.AccessibleDescription = null;
            this.NetworkPassDisplay.AccessibleName = null;
            resources.ApplyResources(this.NetworkPassDisplay, "NetworkPassDisplay");
            this.NetworkPassDisplay.AutoArrange = false;
            this.NetworkPassDisplay.BackgroundImage = null;
            this.NetworkPassDisplay.BasePoint = new System.Drawing.Point(0, 0);
            this.NetworkPassDisplay.basePointX = 0;
            this.NetworkPassDisplay.basePointY = 0;
            this.NetworkPassDisplay.Font = null;
            this.NetworkPassDisplay.LargeImageList = this.imageList1;
            this.NetworkPassDisplay.Name = "NetworkPassDisplay";
            this.NetworkPassDisplay.ScrollPoint = new System.Drawing.Point(0, 0);
            this.NetworkPassDisplay.SmallImageList = this.imageList1;
            this.NetworkPassDisplay.UseCompatibleStateImageBehavior = false;
            this.NetworkPassDisplay.Enter += new System.EventHandler(this.NetworkPassDisplay_Enter);
            this.NetworkPassDisplay.ItemSelectionChanged += new System.Windows.Forms.ListViewItemSelectionChangedEventHandler(this.NetworkPassDisplay_ItemSelectionChanged);
            // 
            // ConfigurationWindow
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.Controls.Add(this.ConfigurationDisplay);
            this.Controls.Add(this.NetworkPassDisplay);
            this.Controls.Add(this.DisplayChangeGrpBx);
            this.Font = null;
            this.Name = "ConfigurationWindow";
            this.Load += new System.EventHandler(this.ConfigurationWindow_Load);
            this.SizeChanged += new System.EventHandler(this.ConfigurationWindow_SizeChanged);
            this.DisplayChangeGrpBx.ResumeLayout(false);
            this.configurationContextMenuStrip.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox DisplayChangeGrpBx;
        private System.Windows.Forms.CheckBox ChannelDispFlag;
        private System.Windows.Forms.RadioButton DisplayChangePart;
        private System.Windows.Forms.RadioButton DisplayChangeAll;
        private System.Windows.Forms.ImageList imageList1;
        private ConfigurationListview NetworkPassDisplay;
        private ConfigurationListview ConfigurationDisplay;
        private System.Windows.Forms.ContextMenuStrip configurationContextMenuStrip;
        private System.Windows.Forms.ToolStripMenuItem connectToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem disconnectToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem scanToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem deleteToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem nameChangeToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.Timer scrollTimer;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemParameterOpen;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemProgramOpen;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
    }
}
