/*
 * A login dialog that checks a typed user name and password against a stored account and reports
 * the outcome through DialogResult. The login button and Enter in either text box all run the same
 * check. Any validation failure shows a warning, clears the password and leaves the dialog open.
 * An unreadable account file closes the dialog with Cancel, a match closes it with OK, and the
 * register button closes it with Retry after a yes/no confirmation. Callers read UserName once the
 * dialog has ended.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using Draviria.InvSafetyTransaction;

namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// 認証ウィンドウForm
    /// </summary>
    [ComVisible(false)]
    public class AuthenticationWindow : Form
    {
        private Label label1;

        private Label label2;

        private TextBox TxtUserName;

        private TextBox TxtPassword;

        private Button BtnLogin;

        private Button BtnCancel;

        private Button BtnRegister;
        private Label label3;
        private Label label4;
        private IInvSafetyTransaction mIInvSafetyTransaction;

        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AuthenticationWindow));
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.TxtUserName = new System.Windows.Forms.TextBox();
            this.TxtPassword = new System.Windows.Forms.TextBox();
            this.BtnLogin = new System.Windows.Forms.Button();
            this.BtnCancel = new System.Windows.Forms.Button();
            this.BtnRegister = new System.Windows.Forms.Button();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AccessibleDescription = null;
            this.label1.AccessibleName = null;
            resources.ApplyResources(this.label1, "label1");
            this.label1.Font = null;
            this.label1.Name = "label1";
            // 
            // label2
            // 
            this.label2.AccessibleDescription = null;
            this.label2.AccessibleName = null;
            resources.ApplyResources(this.label2, "label2");
            this.label2.Font = null;
            this.label2.Name = "label2";
            // 
            // TxtUserName
            // 
            this.TxtUserName.AccessibleDescription = null;
            this.TxtUserName.AccessibleName = null;
            resources.ApplyResources(this.TxtUserName, "TxtUserName");
            this.TxtUserName.BackgroundImage = null;
            this.TxtUserName.Font = null;
            this.TxtUserName.Name = "TxtUserName";
            this.TxtUserName.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.TxtUserName_KeyPress);
            // 
            // TxtPassword
            // 
            this.TxtPassword.AccessibleDescription = null;
            this.TxtPassword.AccessibleName = null;
            resources.ApplyResources(this.TxtPassword, "TxtPassword");
            this.TxtPassword.BackgroundImage = null;
            this.TxtPassword.Font = null;
            this.TxtPassword.Name = "TxtPassword";
            this.TxtPassword.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.TxtPassword_KeyPress);
            // 
            // BtnLogin
            // 
            this.BtnLogin.AccessibleDescription = null;
            this.BtnLogin.AccessibleName = null;
            resources.ApplyResources(this.BtnLogin, "BtnLogin");
            this.BtnLogin.BackgroundImage = null;
            this.BtnLogin.Font = null;
            this.BtnLogin.Name = "BtnLogin";
            this.BtnLogin.UseVisualStyleBackColor = true;
            this.BtnLogin.Click += new System.EventHandler(this.BtnLogin_Click);
            // 
            // BtnCancel
            // 
            this.BtnCancel.AccessibleDescription = null;
            this.BtnCancel.AccessibleName = null;
            resources.ApplyResources(this.BtnCancel, "BtnCancel");
            this.BtnCancel.BackgroundImage = null;
            this.BtnCancel.Font = null;
            this.BtnCancel.Name = "BtnCancel";
            this.BtnCancel.UseVisualStyleBackColor = true;
            this.BtnCancel.Click += new System.EventHandler(this.BtnCancel_Click);
            // 
            // BtnRegister
            // 
            this.BtnRegister.AccessibleDescription = null;
            this.BtnRegister.AccessibleName = null;
            resources.ApplyResources(this.BtnRegister, "BtnRegister");
            this.BtnRegister.BackgroundImage = null;
            this.BtnRegister.Font = null;
            this.BtnRegister.Name = "BtnRegister";
            this.BtnRegister.UseVisualStyleBackColor = true;
            this.BtnRegister.Click += new System.EventHandler(this.BtnRegister_Click);
            // 
            // label3
            // 
            this.label3.AccessibleDescription = null;
            this.label3.AccessibleName = null;
            resources.ApplyResources(this.label3, "label3");
            this.label3.Font = null;
            this.label3.Name = "label3";
            // 
            // label4
            // 
            this.label4.AccessibleDescription = null;
            this.label4.AccessibleName = null;
            resources.ApplyResources(this.label4, "label4");
            this.label4.Font = null;
            this.label4.Name = "label4";
            // 
            // AuthenticationWindow
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.Controls.Add(this.label4);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.BtnRegister);
            this.Controls.Add(this.BtnCancel);
            this.Controls.Add(this.BtnLogin);
            this.Controls.Add(this.TxtPassword);
            this.Controls.Add(this.TxtUserName);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Font = null;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = null;
            this.Name = "AuthenticationWindow";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        public string UserName
        {
            get { return TxtUserName.Text; }
        }
        private IContainer components = null;

        public AuthenticationWindow(IInvSafetyTransaction InvSafetyTransaction)
        {
            InitializeComponent();
            mIInvSafetyTransaction = InvSafetyTransaction;
        }

        /// <summary>
        /// The checks run in a fixed order: blank user name, empty password, a space in the
        /// password, then the pattern regex. Each failure returns without setting DialogResult, so
        /// the modal dialog stays open for another try. The blank-name test trims the input, but
        /// the comparison below uses the untrimmed text, so " admin" passes the first test yet does
        /// not equal "admin".
        /// </summary>
        private void OnBtnLoginClick()
        {
            string UserName, Password;
            FileHelper fileHelper = new FileHelper();
            if (TxtUserName.Text.Trim().Length == 0)
            {
                // ユーザー名が未入力の場合のチェック
                UIHelper.MessageBox(TextId.M002W);
                this.TxtPassword.Text = "";
                return;
            }
            if (TxtPassword.Text.Length == 0)
            {
                // パスワードの入力
                UIHelper.MessageBox(TextId.M003W);
                this.TxtPassword.Text = "";
                return;
            }

            // Typing a space is blocked in TxtPassword_KeyPress, but pasted text raises no
            // KeyPress, so this test is still needed.
            if (TxtPassword.Text.Contains(" "))
            {
                UIHelper.MessageBox(TextId.M004W);
                this.TxtPassword.Text = "";
                return;
            }
            // パスワードチェック
            Regex privatePasswordPatternRegex = UIHelper.PasswordPatternRegex;

            if (!privatePasswordPatternRegex.Match(TxtPassword.Text).Success)
            {
                UIHelper.MessageBox(TextId.M004W);
                this.TxtPassword.Text = "";
                return;
            }
            // ここからはユーザーアカウントファイルの読み込みに失敗した場合は別にメッセージを出しておく
            if (!fileHelper.LoadAccountFile(out UserName, out Password))
            {
                UIHelper.MessageBox(TextId.M0037E);  
                // On a modal form, assigning DialogResult closes the form, so a failed file load
                // ends the dialog the same way the cancel button does.
                this.DialogResult = DialogResult.Cancel;                                    
                return;
            }

            // The stored password is compared in encoded form: the typed password is passed
            // through Utility.ToAES128Base64, and the two strings are compared exactly, with case
            // significant.
            if (UserName != TxtUserName.Text || Password !=  Utility.ToAES128Base64(TxtPassword.Text))
            {
                // ユーザアカウント情報が不正
                UIHelper.MessageBox(TextId.M005W);
                this.TxtPassword.Text = "";
                return;
            }
            this.DialogResult = DialogResult.OK;
        }

        private void BtnRegister_Click(object sender, EventArgs e)
        {
            if (UIHelper.MessageBox(TextId.M007Q, MessageBoxButtons.YesNo) == DialogResult.No)
            {
                return;
            }
            // Retry is what lets the caller tell a registration request apart from a login (OK) or
            // a cancel.
            this.DialogResult = DialogResult.Retry;

        }

        private void BtnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }

        private void BtnLogin_Click(object sender, EventArgs e)
        {
            OnBtnLoginClick();
        }

        private void TxtUserName_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar != '\r') return;
            // Marking the key handled stops the text box from processing the carriage return
            // itself before the login check runs.
            e.Handled = true;
            OnBtnLoginClick();
        }

        private void TxtPassword_KeyPress(object sender, KeyPressEventArgs e)
        {
            switch (e.KeyChar)
            {
                // Spaces are dropped as they are typed; a carriage return starts the same login
                // check as the button.
                case ' ': e.Handled = true; break;
                case '\r':
                    e.Handled = true;
                    OnBtnLoginClick();
                    break;
            }
        }
    }
}
