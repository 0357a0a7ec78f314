using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// Asks for a user name and/or passwords (account registration, the drive password, the
    /// password change). OK closes only when the check given finds nothing wrong.
    /// </summary>
    [ComVisible(false)]
    public class PasswordWindow : Form
    {
        private TextBox[] boxes;
        private Func<string[], TextId> check;

        /// <param name="labels">one text box per label</param>
        /// <param name="firstIsPlain">the first box is a user name, shown as typed</param>
        /// <param name="check">returns the warning to show, or TextId.Unspecified</param>
        public PasswordWindow(string title, string[] labels, bool firstIsPlain, Func<string[], TextId> check)
        {
            this.check = check;
            this.Text = title;
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;

            boxes = new TextBox[labels.Length];
            for (int i = 0; i < labels.Length; i++)
            {
                Label label = new Label();
                label.Text = labels[i];
                label.Location = new Point(12, 15 + i * 30);
                label.Size = new Size(150, 20);
                boxes[i] = new TextBox();
                boxes[i].Location = new Point(170, 12 + i * 30);
                boxes[i].Size = new Size(160, 20);
                boxes[i].UseSystemPasswordChar = !(i == 0 && firstIsPlain);
                this.Controls.Add(label);
                this.Controls.Add(boxes[i]);
            }
            int y = 20 + labels.Length * 30;
            Button ok = new Button();
            ok.Text = "OK";
            ok.Location = new Point(174, y);
            ok.Size = new Size(75, 23);
            ok.Click += new EventHandler(this.BtnOK_Click);
            Button cancel = new Button();
            cancel.Text = "Cancel";
            cancel.Location = new Point(255, y);
            cancel.Size = new Size(75, 23);
            cancel.DialogResult = DialogResult.Cancel;
            this.Controls.Add(ok);
            this.Controls.Add(cancel);
            this.AcceptButton = ok;
            this.CancelButton = cancel;
            this.ClientSize = new Size(342, y + 35);
        }

        public string[] Values
        {
            get { return Array.ConvertAll(boxes, delegate (TextBox box) { return box.Text; }); }
        }

        /// <summary>The password rule of the login window: given, and 1 to 8 letters or digits.</summary>
        public static TextId CheckPassword(string password)
        {
            if (password.Length == 0) return TextId.M003W;
            if (password.Contains(" ") || !UIHelper.PasswordPatternRegex.IsMatch(password)) return TextId.M004W;
            return TextId.Unspecified;
        }

        private void BtnOK_Click(object sender, EventArgs e)
        {
            TextId warning = check(Values);
            if (warning != TextId.Unspecified)
            {
                UIHelper.MessageBox(warning);
                return;
            }
            this.DialogResult = DialogResult.OK;
        }
    }
}
