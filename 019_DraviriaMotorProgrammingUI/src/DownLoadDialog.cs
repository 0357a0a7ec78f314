/*
 * Offers two check boxes and OK/Cancel buttons, and hands the user's answer back only through
 * DialogResult. Load starts with both boxes checked. Each box's CheckedChanged handler keeps OK
 * enabled only while at least one box is checked, and the button handlers set DialogResult before
 * closing.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Draviria.MotorProgrammingData;
using Draviria.DeviceContainer;
using Draviria.MotorProgrammingInfo;

namespace Draviria.MotorProgrammingUI
{
	/// <summary>
	/// DownLoadDialog の概要の説明です。
	/// </summary>
	public class DownLoadDialog : System.Windows.Forms.Form
	{
		/// <summary>
		/// 必要なデザイナ変数です。
		/// </summary>
		private System.ComponentModel.Container components = null;

		private System.Windows.Forms.Label DownLoadMessageLbl;
		private System.Windows.Forms.GroupBox DataSelectGrp;
		private System.Windows.Forms.Button OKBtn;
		private System.Windows.Forms.Button CancelBtn;
		private System.Windows.Forms.CheckBox DataCheckBox;
		private System.Windows.Forms.CheckBox ProgramCheckBox;

		/// <summary>
		/// コンストラクタ
		/// </summary>
		public DownLoadDialog()
		{
			//
			// Windows フォーム デザイナ サポートに必要です。
			//
			InitializeComponent();
		}

		private void ProgramCheckBox_CheckedChanged(object sender, System.EventArgs e)
		{
			// This is the same rule as DataCheckBox_CheckedChanged: OK is disabled only when both
			// boxes are clear. For example, clearing Program while Data is checked keeps OK
			// enabled.
			if (
				(ProgramCheckBox.Checked == false)
				&&
				(DataCheckBox.Checked == false))
			{
				OKBtn.Enabled = false;
			}
			else
			{
				OKBtn.Enabled = true;
			}
		}

		private void DataCheckBox_CheckedChanged(object sender, System.EventArgs e)
		{
			if (
				(ProgramCheckBox.Checked == false)
				&&
				(DataCheckBox.Checked == false))
			{
				OKBtn.Enabled = false;
			}
			else
			{
				OKBtn.Enabled = true;
			}
		}


		/// <summary>
		/// ロード処理
		/// </summary>
		private void DownLoadDialog_Load(object sender, System.EventArgs e)
		{
			// Checking the boxes raises CheckedChanged, which already enables OK, but the explicit
			// assignments below fix the starting state either way.
			ProgramCheckBox.Checked = true;
			DataCheckBox.Checked = true;
			OKBtn.Enabled = true;
			CancelBtn.Enabled = true;
		}

		private void OKBtn_Click(object sender, System.EventArgs e)
		{
			// DialogResult is set before Close so the code that showed this form reads OK instead
			// of the default value.
			DialogResult = DialogResult.OK;
			this.Close();
		}

		private void CancelBtn_Click(object sender, System.EventArgs e)
		{
			DialogResult = DialogResult.Cancel;
			this.Close();
		}

		/// <summary>
		/// 使用されているリソースに後処理を実行します。
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows フォーム デザイナで生成されたコード 
		/// <summary>
		/// デザイナ サポートに必要なメソッドです。このメソッドの内容を
		/// コード エディタで変更しないでください。
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DownLoadDialog));
			this.DownLoadMessageLbl = new System.Windows.Forms.Label();
			this.DataSelectGrp = new System.Windows.Forms.GroupBox();
			this.DataCheckBox = new System.Windows.Forms.CheckBox();
			this.ProgramCheckBox = new System.Windows.Forms.CheckBox();
			this.OKBtn = new System.Windows.Forms.Button();
			this.CancelBtn = new System.Windows.Forms.Button();
			this.DataSelectGrp.SuspendLayout();
			this.SuspendLayout();
			// 
			// DownLoadMessageLbl
			// 
			this.DownLoadMessageLbl.AccessibleDescription = null;
			this.DownLoadMessageLbl.AccessibleName = null;
			resources.ApplyResources(this.DownLoadMessageLbl, "DownLoadMessageLbl");
			this.DownLoadMessageLbl.Font = null;
			this.DownLoadMessageLbl.Name = "DownLoadMessageLbl";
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
			// DownLoadDialog
			// 
			this.AccessibleDescription = null;
			this.AccessibleName = null;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackgroundImage = null;
			this.Controls.Add(this.CancelBtn);
			this.Controls.Add(this.OKBtn);
			this.Controls.Add(this.DataSelectGrp);
			this.Controls.Add(this.DownLoadMessageLbl);
			this.Font = null;
			this.Icon = null;
			this.Name = "DownLoadDialog";
			this.Load += new System.EventHandler(this.DownLoadDialog_Load);
			this.DataSelectGrp.ResumeLayout(false);
			this.DataSelectGrp.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion
	}
}
