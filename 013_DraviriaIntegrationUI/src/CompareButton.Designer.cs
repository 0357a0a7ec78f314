namespace Draviria.IntegrationUI
{
    partial class CompareButton
    {
        /// <summary>
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region コンポーネント デザイナで生成されたコード

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CompareButton));
            this.pnlCompare = new System.Windows.Forms.Panel();
            this.chkCompare = new System.Windows.Forms.CheckBox();
            this.pnlCompare.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlCompare
            // 
            this.pnlCompare.AccessibleDescription = null;
            this.pnlCompare.AccessibleName = null;
            resources.ApplyResources(this.pnlCompare, "pnlCompare");
            this.pnlCompare.BackgroundImage = null;
            this.pnlCompare.Controls.Add(this.chkCompare);
            this.pnlCompare.Font = null;
            this.pnlCompare.Name = "pnlCompare";
            // 
            // chkCompare
            // 
            this.chkCompare.AccessibleDescription = null;
            this.chkCompare.AccessibleName = null;
            resources.ApplyResources(this.chkCompare, "chkCompare");
            this.chkCompare.AutoCheck = false;
            this.chkCompare.AutoEllipsis = true;
            this.chkCompare.BackgroundImage = null;
            this.chkCompare.Font = null;
            this.chkCompare.Name = "chkCompare";
            this.chkCompare.UseVisualStyleBackColor = true;
            this.chkCompare.Click += new System.EventHandler(this.chkCompare_Click);
            this.chkCompare.CheckedChanged += new System.EventHandler(this.chkCompare_CheckedChanged);
            // 
            // CompareButton
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.BackgroundImage = null;
            this.Controls.Add(this.pnlCompare);
            this.Font = null;
            this.Name = "CompareButton";
            this.pnlCompare.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.Panel pnlCompare;
        private System.Windows.Forms.CheckBox chkCompare;
    }
}
