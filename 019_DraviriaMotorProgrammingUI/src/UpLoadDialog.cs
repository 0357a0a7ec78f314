/*
 * Lets the user choose whether to upload the program, the data, or both. The dialog reports the
 * choice only as DialogResult OK or Cancel, set by its two buttons before it closes. Both
 * CheckedChanged handlers apply the same rule, recomputing OK's enabled state from both boxes
 * after either one changes.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Draviria.MotorProgrammingUI
{
    /// <summary>
    /// UpLoad時に使用するダイアログ
    /// <remarks>
    /// アップロードファイルの選択を行うためのダイアログボックス。
    /// 初期表示時はチェックボックス両方ともチェック状態だが、
    /// 両方外してしまうと、OKボタンが押せなくなる
    /// </remarks>
    /// </summary>
    public class UpLoadDialog : Form
    {
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label UpLoadMessageLbl;
        private System.Windows.Forms.GroupBox DataSelectGrp;
        private System.Windows.Forms.Button OKBtn;
        private System.Windows.Forms.Button CancelBtn;
        private System.Windows.Forms.CheckBox DataCheckBox;
        private System.Windows.Forms.CheckBox ProgramCheckBox;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UpLoadDialog));
            this.UpLoadMessageLbl = new System.Windows.Forms.Label();
            this.DataSelectGrp = new System.Windows.Forms.GroupBox();
            this.DataCheckBox = new System.Windows.Forms.CheckBox();
            this.ProgramCheckBox = new System.Windows.Forms.CheckBox();
            this.OKBtn = new System.Windows.Forms.Button();
            this.CancelBtn = new System.Windows.Forms.Button();
            this.DataSelectGrp.SuspendLayout();
            this.SuspendLayout();
            // 
            // UpLoadMessageLbl
            // 
            this.UpLoadMessageLbl.AccessibleDescription = null;
            this.UpLoadMessageLbl.AccessibleName = null;
            resources.ApplyResources(this.UpLoadMessageLbl, "UpLoadMessageLbl");
            this.UpLoadMessageLbl.Font = null;
            this.UpLoadMessageLbl.Name = "UpLoadMessageLbl";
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
            // UpLoadDialog
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.Controls.Add(this.CancelBtn);
            this.Controls.Add(this.OKBtn);
            this.Controls.Add(this.DataSelectGrp);
            this.Controls.Add(this.UpLoadMessageLbl);
            this.Font = null;
            this.Icon = null;
            this.Name = "UpLoadDialog";
            this.Load += new System.EventHandler(this.UpLoadDialog_Load);
            this.DataSelectGrp.ResumeLayout(false);
            this.DataSelectGrp.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public UpLoadDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// プログラムチェック処理
        /// </summary>
        private void ProgramCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            // OKBtn is enabled when at least one box is checked. Which box changed does not
            // matter.
            if (!ProgramCheckBox.Checked && !DataCheckBox.Checked)
            {
                OKBtn.Enabled = false;
            }
            else
            {
                OKBtn.Enabled = true;
            }
        }

        /// <summary>
        /// データチェック処理
        /// </summary>
        private void DataCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            if (!ProgramCheckBox.Checked && !DataCheckBox.Checked)
            {
                OKBtn.Enabled = false;
            }
            else
            {
                OKBtn.Enabled = true;
            }
        }

        /// <summary>
        /// Form表示時処理
        /// </summary>
        private void UpLoadDialog_Load(object sender, EventArgs e)
        {
            // Setting Checked here can raise CheckedChanged. The explicit enabling below makes the
            // start state independent of those events.
            ProgramCheckBox.Checked = true;
            DataCheckBox.Checked = true;
            OKBtn.Enabled = true;
            CancelBtn.Enabled = true;
        }

        /// <summary>
        /// OKボタン処理
        /// </summary>
        private void OKBtn_Click(object sender, EventArgs e)
        {
            // Setting DialogResult already ends a modal dialog. Close also ends it when the form
            // is shown without ShowDialog.
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// キャンセルボタン処理
        /// </summary>
        private void CancelBtn_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }
    }
}
