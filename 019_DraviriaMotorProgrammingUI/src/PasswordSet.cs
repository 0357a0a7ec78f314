/*
 * Lets the user set or clear a password through the editor's IMotorProgrammingInfo, using one
 * SetPassword call with a mode argument: 0 on load, 1 from the set button and 2 from the reset
 * button. Each call returns a success flag and a status code. DispBotton turns that status into
 * the layout: 0 shows the confirmation field and the set button, 1 hides them and enables reset,
 * and any other value counts as an error. The status read on load decides the starting layout, and
 * each later successful call refreshes it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;



namespace Draviria.MotorProgrammingUI
{
	/// <summary>
	/// PasswordSet の概要の説明です。
	/// </summary>
	public class PasswordSet : System.Windows.Forms.Form
	{
        /// <summary>
        /// The editor comes from the constructor, and every handler checks it for null. When it is
        /// null, load leaves the designer layout as it is and set or reset report failure.
        /// </summary>
        private ProgrammingEditor mProgrammingEditor;
       
		/// <summary>
		/// 必要なデザイナ変数です。
		/// </summary>
		private System.ComponentModel.Container components = null;

        private System.Windows.Forms.TextBox passwordTbx;
        private System.Windows.Forms.TextBox passwordCheckTbx;
        private System.Windows.Forms.Label passwordLbl;
        private System.Windows.Forms.Label passwordCheckLbl;
        private System.Windows.Forms.Button setBtn;
        private System.Windows.Forms.Button resetBtn;
        private System.Windows.Forms.Button closeBtn;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="prgedit">プログラムエディタ</param>
        public PasswordSet(ProgrammingEditor prgedit)
        {
            //
            // Windows フォーム デザイナ サポートに必要です。
            //
            mProgrammingEditor = prgedit;
            // The editor is stored before InitializeComponent, so it is already present when the
            // Load handler runs.
            InitializeComponent();
        }

        private void passwordCheckLbl_Click(object sender, System.EventArgs e)
        {
        }

        // 初期画面用ロード処理
        private void PasswordSet_Load(object sender, System.EventArgs e)
        {
            // パスワード表示用Chara設定
            passwordCheckTbx.PasswordChar = '*';
            // ドライブチェック
            if (this.mProgrammingEditor != null)
            {
                //ドライブ状態取得
                bool ret;

                //ダミーパスワード
                string dummy = "00000000";
                short stats;

                // Mode 0 is sent with a fixed eight-character string, and only the returned stats
                // value is used, to choose the starting layout.
                ret = this.mProgrammingEditor.IMotorProgrammingInfo.SetPassword(0, dummy, out stats);
                if (ret == true)
                {
                    // ボタン表示状態変更処理
                    if (!this.DispBotton(stats))
                    {
                        // A status other than 0 or 1 closes the dialog right after the message, so
                        // no half-configured layout is left on screen.
                        MessageBox.Show(Draviria.MotorProgrammingUI.Properties.Messages.PasswordStatusFailed, Draviria.MotorProgrammingUI.Properties.Messages.PasswordSetTitle);
                        Close();
                        return;
                    }
                }
                else
                {
                    MessageBox.Show(Draviria.MotorProgrammingUI.Properties.Messages.PasswordStatusFailed, Draviria.MotorProgrammingUI.Properties.Messages.PasswordSetTitle);
                    // A failed status call also closes the dialog. There is no return here, but
                    // nothing follows it in the method.
                    Close();
                }
            }
        }

        /// <summary>
        /// パスワード設定時、状態表示切替
        /// </summary>
        /// <param name="stats">パスワード設定状態</param>
        /// <returns>処理終了コード（ture：正常、false：異常）</returns>
        private bool DispBotton(short stats)
        {
            // Both known states empty the text boxes, so an entered password does not stay on
            // screen after a successful set or clear.
            if (stats == 0)
            {
                //パスワード未設定
                this.passwordLbl.Visible = true;                //パスワード入力枠表示
                this.passwordLbl.Enabled = true;                //パスワード入力枠有効化

                this.passwordTbx.Visible = true;                //パスワード入力枠表示
                this.passwordTbx.Enabled = true;                //パスワード入力枠有効化
                this.passwordTbx.Text = "";

                this.passwordCheckLbl.Visible = true;           //パスワード確認枠表示
                this.passwordCheckLbl.Enabled = true;           //パスワード確認枠有効化

                this.passwordCheckTbx.Visible = true;           //パスワード確認枠表示
                this.passwordCheckTbx.Enabled = true;           //パスワード確認枠有効化
                this.passwordCheckTbx.Text = "";

                this.setBtn.Enabled = true;                     //設定ボタン有効化
                this.setBtn.Visible = true;                     //設定ボタン表示

                // While no password is set, reset is shown but disabled, and set is the only
                // action available.
                this.resetBtn.Enabled = false;                   //解除ボタン無効化
                this.resetBtn.Visible = true;                   //解除ボタン表示

                this.closeBtn.Enabled = true;                   //閉じるボタン有効化
                this.closeBtn.Visible = true;                   //閉じるボタン表示
            }
            else if ( stats == 1)
            {
                //パスワード設定済み
                this.passwordLbl.Visible = true;                //パスワード入力枠表示
                this.passwordLbl.Enabled = true;                //パスワード入力枠有効化

                this.passwordTbx.Visible = true;                //パスワード入力枠表示
                this.passwordTbx.Enabled = true;                //パスワード入力枠有効化
                this.passwordTbx.Text = "";

                // With a password already set only one entry is needed, so the confirmation label
                // and box are hidden, disabled and emptied.
                this.passwordCheckLbl.Visible = false;          //パスワード確認枠非表示
                this.passwordCheckLbl.Enabled = false;          //パスワード確認枠無効化

                this.passwordCheckTbx.Visible = false;          //パスワード確認枠非表示
                this.passwordCheckTbx.Enabled = false;          //パスワード確認枠無効化
                this.passwordCheckTbx.Text = "";

                this.setBtn.Enabled = false;                    //設定ボタン無効化
                this.setBtn.Visible = false;                    //設定ボタン非表示

                this.resetBtn.Enabled = true;                   //解除ボタン有効化
                this.resetBtn.Visible = true;                   //解除ボタン表示

                this.closeBtn.Enabled = true;                   //閉じるボタン有効化
                this.closeBtn.Visible = true;                   //閉じるボタン表示
            }
            else
            {
                // Unknown status values change no controls and return false, and each caller shows
                // its own error message.
                return false;
            }

            return true;
        }

        // 設定ボタンチェッククリック
        private void setBtn_Click(object sender, System.EventArgs e)
        {
            // パスワードチェック
            if ((this.passwordTbx.Text == null) || (this.passwordTbx.Text == ""))
            {
                // An empty entry stops here, before any call through the editor.
                MessageBox.Show(Draviria.MotorProgrammingUI.Properties.Messages.PasswordNotInput, Draviria.MotorProgrammingUI.Properties.Messages.PasswordSetTitle);
                return;
            }
            //入力パスワードと確認パスワードが一致するかを確認
            if (this.passwordTbx.Text != this.passwordCheckTbx.Text)
            {
                // The check compares the full texts before the truncation below. So 'abcdefghi'
                // and 'abcdefghj' are rejected even though both would be cut to 'abcdefgh'.
                MessageBox.Show(Draviria.MotorProgrammingUI.Properties.Messages.PasswordNG, Draviria.MotorProgrammingUI.Properties.Messages.PasswordSetTitle);
                return;
            }

            bool result;

            string passwd = passwordTbx.Text;
            // Input longer than eight characters is cut to its first eight. For example,
            // 'password123' (11 characters) is sent as 'password'. Shorter input is sent as typed.
            if ((passwd != null) && (8 < passwd.Length))
            {
                passwd = passwd.Substring(0, 8);
            }

            // stats starts at 0 because the short-circuit below skips SetPassword when the editor
            // is null. That path returns at the failure check anyway.
            short stats = 0;

            // パスワード設定
            result = (this.mProgrammingEditor != null) && this.mProgrammingEditor.IMotorProgrammingInfo.SetPassword(1, passwd, out stats);
            // On failure the layout is left unchanged, so the typed text stays for another try.
            if (!result)
            {
                //パスワード設定失敗
                MessageBox.Show(Draviria.MotorProgrammingUI.Properties.Messages.PasswordSetFailed, Draviria.MotorProgrammingUI.Properties.Messages.PasswordSetTitle);
                return;
            }

            // ボタン表示状態変更処理
            if (!this.DispBotton(stats))
            {
                // The call succeeded but returned an unknown status, so the layout is not changed
                // and the success message is skipped.
                MessageBox.Show(Draviria.MotorProgrammingUI.Properties.Messages.PasswordStatusFailed, Draviria.MotorProgrammingUI.Properties.Messages.PasswordSetTitle);
                return;
            }

            // This is shown only when the call succeeded and DispBotton accepted the returned
            // status of 0 or 1.
            MessageBox.Show(Draviria.MotorProgrammingUI.Properties.Messages.PasswordSetSuccess, Draviria.MotorProgrammingUI.Properties.Messages.PasswordSetTitle);
        }

        // 解除ボタンチェッククリック
        private void resetBtn_Click(object sender, System.EventArgs e)
        {
            // パスワードチェック
            if ((this.passwordTbx.Text == null) || (this.passwordTbx.Text == ""))
            {
                MessageBox.Show(Draviria.MotorProgrammingUI.Properties.Messages.PasswordNotInput, Draviria.MotorProgrammingUI.Properties.Messages.PasswordSetTitle);
                return;
            }

            bool result;

            // This uses the same eight-character cut as setBtn_Click. Mode 2 needs no confirmation
            // entry, because that box is hidden while DispBotton shows the status-1 layout.
            string passwd = passwordTbx.Text;
            if ((passwd != null) && (8 < passwd.Length))
            {
                passwd = passwd.Substring(0, 8);
            }

            short stats = 0;

            // パスワード解除
            result = (this.mProgrammingEditor != null) && this.mProgrammingEditor.IMotorProgrammingInfo.SetPassword(2, passwd, out stats);
            // A failed clear leaves the layout and the typed text as they were.
            if (!result)
            {
                //パスワード解除失敗
                MessageBox.Show(Draviria.MotorProgrammingUI.Properties.Messages.PasswordReleaseFailed, Draviria.MotorProgrammingUI.Properties.Messages.PasswordSetTitle);
                return;
            }

            // ボタン表示状態変更処理
            if (!this.DispBotton(stats))
            {
                // This is the same unknown-status handling as in setBtn_Click: an error message,
                // and no success message.
                MessageBox.Show(Draviria.MotorProgrammingUI.Properties.Messages.PasswordStatusFailed, Draviria.MotorProgrammingUI.Properties.Messages.PasswordSetTitle);
                return;
            }

            MessageBox.Show(Draviria.MotorProgrammingUI.Properties.Messages.PasswordReleaseSuccess, Draviria.MotorProgrammingUI.Properties.Messages.PasswordSetTitle);
        }

        // 閉じるボタンチェッククリック
        private void closeBtn_Click(object sender, System.EventArgs e)
        {
            // Closes without setting DialogResult. Any set or clear has already been sent through
            // the editor by the time this runs.
            Close();
        }

		/// <summary>
		/// 使用されているリソースに後処理を実行します。
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// components stays null unless the designer adds container-owned components, so it is
			// checked before disposing. The controls themselves are released by base.Dispose.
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PasswordSet));
			this.passwordTbx = new System.Windows.Forms.TextBox();
			this.passwordCheckTbx = new System.Windows.Forms.TextBox();
			this.passwordLbl = new System.Windows.Forms.Label();
			this.passwordCheckLbl = new System.Windows.Forms.Label();
			this.setBtn = new System.Windows.Forms.Button();
			this.resetBtn = new System.Windows.Forms.Button();
			this.closeBtn = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// passwordTbx
			// 
			this.passwordTbx.AccessibleDescription = null;
			this.passwordTbx.AccessibleName = null;
			resources.ApplyResources(this.passwordTbx, "passwordTbx");
			this.passwordTbx.BackgroundImage = null;
			this.passwordTbx.Font = null;
			this.passwordTbx.Name = "passwordTbx";
			// 
			// passwordCheckTbx
			// 
			this.passwordCheckTbx.AccessibleDescription = null;
			this.passwordCheckTbx.AccessibleName = null;
			resources.ApplyResources(this.passwordCheckTbx, "passwordCheckTbx");
			this.passwordCheckTbx.BackgroundImage = null;
			this.passwordCheckTbx.Font = null;
			this.passwordCheckTbx.Name = "passwordCheckTbx";
			// 
			// passwordLbl
			// 
			this.passwordLbl.AccessibleDescription = null;
			this.passwordLbl.AccessibleName = null;
			resources.ApplyResources(this.passwordLbl, "passwordLbl");
			this.passwordLbl.AutoEllipsis = true;
			this.passwordLbl.Font = null;
			this.passwordLbl.Name = "passwordLbl";
			// 
			// passwordCheckLbl
			// 
			this.passwordCheckLbl.AccessibleDescription = null;
			this.passwordCheckLbl.AccessibleName = null;
			resources.ApplyResources(this.passwordCheckLbl, "passwordCheckLbl");
			this.passwordCheckLbl.AutoEllipsis = true;
			this.passwordCheckLbl.Font = null;
			this.passwordCheckLbl.Name = "passwordCheckLbl";
			this.passwordCheckLbl.Click += new System.EventHandler(this.passwordCheckLbl_Click);
			// 
			// setBtn
			// 
			this.setBtn.AccessibleDescription = null;
			this.setBtn.AccessibleName = null;
			resources.ApplyResources(this.setBtn, "setBtn");
			this.setBtn.AutoEllipsis = true;
			this.setBtn.BackgroundImage = null;
			this.setBtn.Font = null;
			this.setBtn.Name = "setBtn";
			this.setBtn.UseVisualStyleBackColor = true;
			this.setBtn.Click += new System.EventHandler(this.setBtn_Click);
			// 
			// resetBtn
			// 
			this.resetBtn.AccessibleDescription = null;
			this.resetBtn.AccessibleName = null;
			resources.ApplyResources(this.resetBtn, "resetBtn");
			this.resetBtn.AutoEllipsis = true;
			this.resetBtn.BackgroundImage = null;
			this.resetBtn.Font = null;
			this.resetBtn.Name = "resetBtn";
			this.resetBtn.UseVisualStyleBackColor = true;
			this.resetBtn.Click += new System.EventHandler(this.resetBtn_Click);
			// 
			// closeBtn
			// 
			this.closeBtn.AccessibleDescription = null;
			this.closeBtn.AccessibleName = null;
			resources.ApplyResources(this.closeBtn, "closeBtn");
			this.closeBtn.AutoEllipsis = true;
			this.closeBtn.BackgroundImage = null;
			this.closeBtn.Font = null;
			this.closeBtn.Name = "closeBtn";
			this.closeBtn.UseVisualStyleBackColor = true;
			this.closeBtn.Click += new System.EventHandler(this.closeBtn_Click);
			// 
			// PasswordSet
			// 
			this.AccessibleDescription = null;
			this.AccessibleName = null;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackgroundImage = null;
			this.Controls.Add(this.closeBtn);
			this.Controls.Add(this.resetBtn);
			this.Controls.Add(this.setBtn);
			this.Controls.Add(this.passwordCheckLbl);
			this.Controls.Add(this.passwordLbl);
			this.Controls.Add(this.passwordCheckTbx);
			this.Controls.Add(this.passwordTbx);
			this.Font = null;
			this.Icon = null;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "PasswordSet";
			this.Load += new System.EventHandler(this.PasswordSet_Load);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion


    }
}
