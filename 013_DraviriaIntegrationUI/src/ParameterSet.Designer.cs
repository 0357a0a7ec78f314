using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using Draviria.IntegrationDomain;
using Syritia.Components;
using Syritia.ObjectStore;
using Syritia.UIFramework;
using Draviria.Integration;
using Microsoft.VisualBasic.FileIO;

namespace Draviria.IntegrationUI
{
    partial class ParameterSet
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region Component Designer generated code
        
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

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ParameterSet));
            ClassificationTab = new System.Windows.Forms.TabControl();
            tabPage1 = new System.Windows.Forms.TabPage();
            SetDataComboBox = new System.Windows.Forms.ComboBox();
            DeviceNameLbl = new System.Windows.Forms.Label();
            DeviceItemLbl = new System.Windows.Forms.Label();
            printDialogParameter = new System.Windows.Forms.PrintDialog();
            printDocumentParameter = new System.Drawing.Printing.PrintDocument();
            printPreviewDialogParameter = new System.Windows.Forms.PrintPreviewDialog();
            ParameterSaveFileDialog = new System.Windows.Forms.SaveFileDialog();
            ParameterOpenFileDialog = new System.Windows.Forms.OpenFileDialog();
            FormLoadAllUploadTimer = new System.Windows.Forms.Timer(this.components);
            contextMenuStripParameterSet = new System.Windows.Forms.ContextMenuStrip(this.components);
            toolStripMenuItemCompare = new System.Windows.Forms.ToolStripMenuItem();
            toolStripMenuItemCurrent = new System.Windows.Forms.ToolStripMenuItem();
            toolStripMenuItemDefault = new System.Windows.Forms.ToolStripMenuItem();
            toolStripMenuItemFile = new System.Windows.Forms.ToolStripMenuItem();
            toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            toolStripMenuItemDownLoad = new System.Windows.Forms.ToolStripMenuItem();
            toolStripMenuItemDownloadAll = new System.Windows.Forms.ToolStripMenuItem();
            toolStripMenuItemDownloadChanged = new System.Windows.Forms.ToolStripMenuItem();
            toolStripMenuItemUpload = new System.Windows.Forms.ToolStripMenuItem();
            toolStripMenuItemUploadAll = new System.Windows.Forms.ToolStripMenuItem();
            toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            toolStripMenuItemImport = new System.Windows.Forms.ToolStripMenuItem();
            toolStripMenuItemExport = new System.Windows.Forms.ToolStripMenuItem();
            toolStripMenuItemPrint = new System.Windows.Forms.ToolStripMenuItem();
            ParameterListGrd = new ParameterDataGridView();
            DataIDHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataNameHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            SetDataHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DeviceDataHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            UnitHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DefaultDataHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            RangeHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            Comment = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ClassificationTab.SuspendLayout();
            tabPage1.SuspendLayout();
            this.contextMenuStripParameterSet.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(ParameterListGrd)).BeginInit();
            SuspendLayout();
            // 
            // ClassificationTab
            // 
            this.ClassificationTab.Controls.Add(this.tabPage1);
            resources.ApplyResources(ClassificationTab, "ClassificationTab");
            ClassificationTab.Name = "ClassificationTab";
            ClassificationTab.SelectedIndex = 0;
            ClassificationTab.SelectedIndexChanged += new EventHandler(ClassificationTab_SelectedIndexChanged);
            // 
            // tabPage1
            // 
            tabPage1.BackColor = System.Drawing.SystemColors.Control;
            tabPage1.Controls.Add(this.ParameterListGrd);
            resources.ApplyResources(tabPage1, "tabPage1");
            tabPage1.Name = "tabPage1";
            // 
            // SetDataComboBox
            // 
            SetDataComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            SetDataComboBox.FormattingEnabled = true;
            resources.ApplyResources(SetDataComboBox, "SetDataComboBox");
            SetDataComboBox.Name = "SetDataComboBox";
            SetDataComboBox.SelectionChangeCommitted += new EventHandler(SetDataComboBox_SelectionChangeCommitted);
            SetDataComboBox.Leave += new EventHandler(SetDataComboBox_Leave);
            SetDataComboBox.KeyPress += new KeyPressEventHandler(SetDataComboBox_KeyPress);
            SetDataComboBox.KeyDown += new KeyEventHandler(SetDataComboBox_KeyDown);
            SetDataComboBox.TextUpdate += new EventHandler(SetDataComboBox_TextUpdate);
            // 
            // DeviceNameLbl
            // 
            DeviceNameLbl.AutoEllipsis = true;
            resources.ApplyResources(DeviceNameLbl, "DeviceNameLbl");
            DeviceNameLbl.Name = "DeviceNameLbl";
            // 
            // DeviceItemLbl
            // 
            DeviceItemLbl.AutoEllipsis = true;
            resources.ApplyResources(DeviceItemLbl, "DeviceItemLbl");
            DeviceItemLbl.Name = "DeviceItemLbl";
            // 
            // printDialogParameter
            // 
            printDialogParameter.UseEXDialog = true;
            // 
            // printDocumentParameter
            // 
            printDocumentParameter.BeginPrint += new System.Drawing.Printing.PrintEventHandler(printDocumentParameter_BeginPrint);
            printDocumentParameter.PrintPage += new System.Drawing.Printing.PrintPageEventHandler(printDocumentParameter_PrintPage);
            // 
            // printPreviewDialogParameter
            // 
            resources.ApplyResources(printPreviewDialogParameter, "printPreviewDialogParameter");
            printPreviewDialogParameter.Name = "printPreviewDialogParameter";
            // 
            // ParameterSaveFileDialog
            // 
            resources.ApplyResources(ParameterSaveFileDialog, "ParameterSaveFileDialog");
            // 
            // ParameterOpenFileDialog
            // 
            resources.ApplyResources(ParameterOpenFileDialog, "ParameterOpenFileDialog");
            // 
            // FormLoadAllUploadTimer
            // 
            FormLoadAllUploadTimer.Tick += new System.EventHandler(FormLoadAllUploadTimer_Tick);
            // 
            // contextMenuStripParameterSet
            // 
            this.contextMenuStripParameterSet.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemCompare,
            this.toolStripSeparator1,
            this.toolStripMenuItemDownLoad,
            this.toolStripMenuItemDownloadAll,
            this.toolStripMenuItemDownloadChanged,
            this.toolStripMenuItemUpload,
            this.toolStripMenuItemUploadAll,
            this.toolStripSeparator2,
            this.toolStripMenuItemImport,
            this.toolStripMenuItemExport,
            this.toolStripMenuItemPrint});
            this.contextMenuStripParameterSet.Name = "contextMenuStripParameterSet";
            resources.ApplyResources(contextMenuStripParameterSet, "contextMenuStripParameterSet");
            // 
            // toolStripMenuItemCompare
            // 
            this.toolStripMenuItemCompare.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemCurrent,
            this.toolStripMenuItemDefault,
            this.toolStripMenuItemFile});
            this.toolStripMenuItemCompare.Name = "toolStripMenuItemCompare";
            resources.ApplyResources(this.toolStripMenuItemCompare, "toolStripMenuItemCompare");
            // 
            // toolStripMenuItemCurrent
            // 
            this.toolStripMenuItemCurrent.Name = "toolStripMenuItemCurrent";
            resources.ApplyResources(this.toolStripMenuItemCurrent, "toolStripMenuItemCurrent");
            this.toolStripMenuItemCurrent.Click += new System.EventHandler(this.toolStripMenuItemCurrent_Click);
            // 
            // toolStripMenuItemDefault
            // 
            this.toolStripMenuItemDefault.Name = "toolStripMenuItemDefault";
            resources.ApplyResources(this.toolStripMenuItemDefault, "toolStripMenuItemDefault");
            this.toolStripMenuItemDefault.Click += new System.EventHandler(this.toolStripMenuItemDefault_Click);
            // 
            // toolStripMenuItemFile
            // 
            this.toolStripMenuItemFile.Name = "toolStripMenuItemFile";
            resources.ApplyResources(this.toolStripMenuItemFile, "toolStripMenuItemFile");
            this.toolStripMenuItemFile.Click += new System.EventHandler(this.toolStripMenuItemFile_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // toolStripMenuItemDownLoad
            // 
            this.toolStripMenuItemDownLoad.Name = "toolStripMenuItemDownLoad";
            resources.ApplyResources(this.toolStripMenuItemDownLoad, "toolStripMenuItemDownLoad");
            this.toolStripMenuItemDownLoad.Click += new System.EventHandler(this.toolStripMenuItemDownLoad_Click);
            // 
            // toolStripMenuItemDownloadAll
            // 
            this.toolStripMenuItemDownloadAll.Name = "toolStripMenuItemDownloadAll";
            resources.ApplyResources(this.toolStripMenuItemDownloadAll, "toolStripMenuItemDownloadAll");
            this.toolStripMenuItemDownloadAll.Click += new System.EventHandler(this.toolStripMenuItemDownloadAll_Click);
            // 
            // toolStripMenuItemDownloadChanged
            // 
            this.toolStripMenuItemDownloadChanged.Name = "toolStripMenuItemDownloadChanged";
            resources.ApplyResources(this.toolStripMenuItemDownloadChanged, "toolStripMenuItemDownloadChanged");
            this.toolStripMenuItemDownloadChanged.Click += new System.EventHandler(this.toolStripMenuItemDownloadChanged_Click);
            // 
            // toolStripMenuItemUpload
            // 
            this.toolStripMenuItemUpload.Name = "toolStripMenuItemUpload";
            resources.ApplyResources(this.toolStripMenuItemUpload, "toolStripMenuItemUpload");
            this.toolStripMenuItemUpload.Click += new System.EventHandler(this.toolStripMenuItemUpload_Click);
            // 
            // toolStripMenuItemUploadAll
            // 
            this.toolStripMenuItemUploadAll.Name = "toolStripMenuItemUploadAll";
            resources.ApplyResources(this.toolStripMenuItemUploadAll, "toolStripMenuItemUploadAll");
            this.toolStripMenuItemUploadAll.Click += new System.EventHandler(this.toolStripMenuItemUploadAll_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            // 
            // toolStripMenuItemImport
            // 
            this.toolStripMenuItemImport.Name = "toolStripMenuItemImport";
            resources.ApplyResources(this.toolStripMenuItemImport, "toolStripMenuItemImport");
            this.toolStripMenuItemImport.Click += new System.EventHandler(this.toolStripMenuItemImport_Click);
            // 
            // toolStripMenuItemExport
            // 
            this.toolStripMenuItemExport.Name = "toolStripMenuItemExport";
            resources.ApplyResources(this.toolStripMenuItemExport, "toolStripMenuItemExport");
            this.toolStripMenuItemExport.Click += new System.EventHandler(this.toolStripMenuItemExport_Click);
            // 
            // toolStripMenuItemPrint
            // 
            this.toolStripMenuItemPrint.Name = "toolStripMenuItemPrint";
            resources.ApplyResources(this.toolStripMenuItemPrint, "toolStripMenuItemPrint");
            this.toolStripMenuItemPrint.Click += new System.EventHandler(this.toolStripMenuItemPrint_Click);
            // 
            // ParameterListGrd
            // 
            ParameterListGrd.AllowUserToAddRows = false;
            ParameterListGrd.AllowUserToDeleteRows = false;
            ParameterListGrd.AllowUserToResizeRows = false;
            ParameterListGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            ParameterListGrd.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            DataIDHdr,
            DataNameHdr,
            SetDataHdr,
            DeviceDataHdr,
            UnitHdr,
            DefaultDataHdr,
            RangeHdr,
            Comment});
            resources.ApplyResources(ParameterListGrd, "ParameterListGrd");
            ParameterListGrd.Name = "ParameterListGrd";
            ParameterListGrd.RowHeadersVisible = false;
            ParameterListGrd.RowTemplate.Height = 21;
            // 
            // DataIDHdr
            // 
            resources.ApplyResources(DataIDHdr, "DataIDHdr");
            DataIDHdr.Name = "DataIDHdr";
            DataIDHdr.ReadOnly = true;
            // 
            // DataNameHdr
            // 
            resources.ApplyResources(DataNameHdr, "DataNameHdr");
            DataNameHdr.Name = "DataNameHdr";
            DataNameHdr.ReadOnly = true;
            // 
            // SetDataHdr
            // 
            resources.ApplyResources(SetDataHdr, "SetDataHdr");
            SetDataHdr.Name = "SetDataHdr";
            // 
            // DeviceDataHdr
            // 
            resources.ApplyResources(DeviceDataHdr, "DeviceDataHdr");
            DeviceDataHdr.Name = "DeviceDataHdr";
            DeviceDataHdr.ReadOnly = true;
            // 
            // UnitHdr
            // 
            resources.ApplyResources(UnitHdr, "UnitHdr");
            UnitHdr.Name = "UnitHdr";
            UnitHdr.ReadOnly = true;
            // 
            // DefaultDataHdr
            // 
            resources.ApplyResources(DefaultDataHdr, "DefaultDataHdr");
            DefaultDataHdr.Name = "DefaultDataHdr";
            DefaultDataHdr.ReadOnly = true;
            // 
            // RangeHdr
            // 
            resources.ApplyResources(RangeHdr, "RangeHdr");
            RangeHdr.Name = "RangeHdr";
            RangeHdr.ReadOnly = true;
            // 
            // Comment
            // 
            resources.ApplyResources(Comment, "Comment");
            Comment.Name = "Comment";
            // 
            // ParameterSet
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(SetDataComboBox);
            this.Controls.Add(ClassificationTab);
            this.Controls.Add(DeviceNameLbl);
            this.Controls.Add(DeviceItemLbl);
            this.Name = "ParameterSet";
            this.Load += new System.EventHandler(this.ParameterSet_Load);
            this.MouseClick += new System.Windows.Forms.MouseEventHandler(this.ParameterSet_MouseClick);
            this.SizeChanged += new System.EventHandler(this.ParameterSet_SizeChanged);
            ClassificationTab.ResumeLayout(false);
            tabPage1.ResumeLayout(false);
            this.contextMenuStripParameterSet.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(ParameterListGrd)).EndInit();
            ResumeLayout(false);
        }
        private TabControl ClassificationTab;
        private Label DeviceNameLbl;
        private Label DeviceItemLbl;
        private PrintDialog printDialogParameter;
        private System.Drawing.Printing.PrintDocument printDocumentParameter;
        private PrintPreviewDialog printPreviewDialogParameter;
        private TabPage tabPage1;
        private SaveFileDialog ParameterSaveFileDialog;
        private OpenFileDialog ParameterOpenFileDialog;
        private ParameterDataGridView ParameterListGrd;
        private ComboBox SetDataComboBox;
        private Timer FormLoadAllUploadTimer;
        private ContextMenuStrip contextMenuStripParameterSet;
        private ToolStripMenuItem toolStripMenuItemCompare;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripMenuItem toolStripMenuItemDownLoad;
        private ToolStripMenuItem toolStripMenuItemDownloadAll;
        private ToolStripMenuItem toolStripMenuItemUpload;
        private ToolStripMenuItem toolStripMenuItemUploadAll;
        private ToolStripSeparator toolStripSeparator2;
        private ToolStripMenuItem toolStripMenuItemImport;
        private ToolStripMenuItem toolStripMenuItemExport;
        private ToolStripMenuItem toolStripMenuItemPrint;
        private ToolStripMenuItem toolStripMenuItemCurrent;
        private ToolStripMenuItem toolStripMenuItemDefault;
        private ToolStripMenuItem toolStripMenuItemFile;
        private ToolStripMenuItem toolStripMenuItemDownloadChanged;
        private DataGridViewTextBoxColumn DataIDHdr;
        private DataGridViewTextBoxColumn DataNameHdr;
        private DataGridViewTextBoxColumn SetDataHdr;
        private DataGridViewTextBoxColumn DeviceDataHdr;
        private DataGridViewTextBoxColumn UnitHdr;
        private DataGridViewTextBoxColumn DefaultDataHdr;
        private DataGridViewTextBoxColumn RangeHdr;
        private DataGridViewTextBoxColumn Comment;
        #endregion
    }
}
