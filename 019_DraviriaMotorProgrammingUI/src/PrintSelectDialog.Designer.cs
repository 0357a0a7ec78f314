namespace Draviria.MotorProgrammingUI
{
    partial class PrintSelectDialog
    {
        /// <summary> 
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースを破棄する場合は true を指定し、その他の場合は false を指定します。</param>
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PrintSelectDialog));
            this.SelectPrinterItemLbl = new System.Windows.Forms.Label();
            this.SelectPrinterLbl = new System.Windows.Forms.Label();
            this.DataSelectGrp = new System.Windows.Forms.GroupBox();
            this.DataCheckBox = new System.Windows.Forms.CheckBox();
            this.ProgramCheckBox = new System.Windows.Forms.CheckBox();
            this.OKBtn = new System.Windows.Forms.Button();
            this.CancelBtn = new System.Windows.Forms.Button();
            this.SetBtn = new System.Windows.Forms.Button();
            this.DataSelectGrp.SuspendLayout();
            this.SuspendLayout();
            // 
            // SelectPrinterItemLbl
            // 
            this.SelectPrinterItemLbl.AccessibleDescription = null;
            this.SelectPrinterItemLbl.AccessibleName = null;
            resources.ApplyResources(this.SelectPrinterItemLbl, "SelectPrinterItemLbl");
            this.SelectPrinterItemLbl.Font = null;
            this.SelectPrinterItemLbl.Name = "SelectPrinterItemLbl";
            // 
            // SelectPrinterLbl
            // 
            this.SelectPrinterLbl.AccessibleDescription = null;
            this.SelectPrinterLbl.AccessibleName = null;
            resources.ApplyResources(this.SelectPrinterLbl, "SelectPrinterLbl");
            this.SelectPrinterLbl.Font = null;
            this.SelectPrinterLbl.Name = "SelectPrinterLbl";
            // 
            // DataSelectGrp
            // 
            this.DataSelectGrp.AccessibleDescription = null;
            this.DataSelectGrp.AccessibleName = null;
            resources.ApplyResources(this.DataSelectGrp, "DataSelectGrp");
            this.DataSelectGrp.BackgroundImage = null;
            this.DataSelectGrp.Controls.Add(this.DataCheckBox);
            this.DataSelectGrp.Controls.Add(this.ProgramCheckBox);
            this.DataSelectGrp.Font = null;
            this.DataSelectGrp.Name = "DataSelectGrp";
            this.DataSelectGrp.TabStop = false;
            // 
            // DataCheckBox
            // 
            this.DataCheckBox.AccessibleDescription = null;
            this.DataCheckBox.AccessibleName = null;
            resources.ApplyResources(this.DataCheckBox, "DataCheckBox");
            this.DataCheckBox.BackgroundImage = null;
            this.DataCheckBox.Font = null;
            this.DataCheckBox.Name = "DataCheckBox";
            this.DataCheckBox.UseVisualStyleBackColor = true;
            this.DataCheckBox.CheckedChanged += new System.EventHandler(this.DataCheckBox_CheckedChanged);
            // 
            // ProgramCheckBox
            // 
            this.ProgramCheckBox.AccessibleDescription = null;
            this.ProgramCheckBox.AccessibleName = null;
            resources.ApplyResources(this.ProgramCheckBox, "ProgramCheckBox");
            this.ProgramCheckBox.BackgroundImage = null;
            this.ProgramCheckBox.Font = null;
            this.ProgramCheckBox.Name = "ProgramCheckBox";
            this.ProgramCheckBox.UseVisualStyleBackColor = true;
            this.ProgramCheckBox.CheckedChanged += new System.EventHandler(this.ProgramCheckBox_CheckedChanged);
            // 
            // OKBtn
            // 
            this.OKBtn.AccessibleDescription = null;
            this.OKBtn.AccessibleName = null;
            resources.ApplyResources(this.OKBtn, "OKBtn");
            this.OKBtn.BackgroundImage = null;
            this.OKBtn.Font = null;
            this.OKBtn.Name = "OKBtn";
            this.OKBtn.UseVisualStyleBackColor = true;
            this.OKBtn.Click += new System.EventHandler(this.OKBtn_Click);
            // 
            // CancelBtn
            // 
            this.CancelBtn.AccessibleDescription = null;
            this.CancelBtn.AccessibleName = null;
            resources.ApplyResources(this.CancelBtn, "CancelBtn");
            this.CancelBtn.BackgroundImage = null;
            this.CancelBtn.Font = null;
            this.CancelBtn.Name = "CancelBtn";
            this.CancelBtn.UseVisualStyleBackColor = true;
            this.CancelBtn.Click += new System.EventHandler(this.CancelBtn_Click);
            // 
            // SetBtn
            // 
            this.SetBtn.AccessibleDescription = null;
            this.SetBtn.AccessibleName = null;
            resources.ApplyResources(this.SetBtn, "SetBtn");
            this.SetBtn.BackgroundImage = null;
            this.SetBtn.Font = null;
            this.SetBtn.Name = "SetBtn";
            this.SetBtn.UseVisualStyleBackColor = true;
            this.SetBtn.Click += new System.EventHandler(this.SetBtn_Click);
            // 
            // PrintSelectDialog
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.Controls.Add(this.SetBtn);
            this.Controls.Add(this.CancelBtn);
            this.Controls.Add(this.OKBtn);
            this.Controls.Add(this.DataSelectGrp);
            this.Controls.Add(this.SelectPrinterLbl);
            this.Controls.Add(this.SelectPrinterItemLbl);
            this.Font = null;
            this.Icon = null;
            this.Name = "PrintSelectDialog";
            this.Load += new System.EventHandler(this.PrintSelectDialog_Load);
            this.DataSelectGrp.ResumeLayout(false);
            this.DataSelectGrp.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label SelectPrinterItemLbl;
        private System.Windows.Forms.Label SelectPrinterLbl;
        private System.Windows.Forms.GroupBox DataSelectGrp;
        private System.Windows.Forms.Button OKBtn;
        private System.Windows.Forms.Button CancelBtn;
        private System.Windows.Forms.Button SetBtn;
        private System.Windows.Forms.CheckBox DataCheckBox;
        private System.Windows.Forms.CheckBox ProgramCheckBox;
        private System.Windows.Forms.PrintDialog printDialog;
        private System.Windows.Forms.PageSetupDialog pageSetupDialog;
        private System.Collections.Generic.List<bool> mPrintSelectedList;

    }
}
