using System;
using System.Drawing;
using System.Windows.Forms;
using Syritia.ObjectStore;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.Controls
{
    /// <summary>
    /// Asks for the name of a new catalog and whether it gets a catalog file of its own or is kept in the solution.
    /// </summary>
    public class NewCatalogForm : Form
    {
        private readonly TextBox textBoxName = new TextBox();
        private readonly CheckBox checkBoxFile = new CheckBox();
        private readonly Button buttonOK = new Button();

        public NewCatalogForm()
        {
            Text = Resources.TI_CreateCatalog;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            ClientSize = new Size(360, 130);

            Label header = new Label { Text = Resources.CreateCatalogHeader, Location = new Point(12, 10), Size = new Size(336, 18), Font = new Font(Font, FontStyle.Bold) };
            Label label = new Label { Text = Resources.L_CatalogHeader, Location = new Point(12, 38), Size = new Size(100, 20) };
            textBoxName.Location = new Point(116, 36);
            textBoxName.Size = new Size(232, 20);
            textBoxName.TextChanged += delegate { buttonOK.Enabled = textBoxName.Text.Trim().Length > 0; };
            checkBoxFile.Text = Resources.Title_NewCat;
            checkBoxFile.Location = new Point(116, 64);
            checkBoxFile.Size = new Size(232, 20);
            buttonOK.Text = Resources.B_OK;
            buttonOK.Location = new Point(192, 96);
            buttonOK.Size = new Size(75, 23);
            buttonOK.DialogResult = DialogResult.OK;
            buttonOK.Enabled = false;
            Button buttonCancel = new Button { Text = "Cancel", Location = new Point(273, 96), Size = new Size(75, 23), DialogResult = DialogResult.Cancel };
            Controls.AddRange(new Control[] { header, label, textBoxName, checkBoxFile, buttonOK, buttonCancel });
            AcceptButton = buttonOK;
            CancelButton = buttonCancel;
        }

        public string CatalogName
        {
            get { return textBoxName.Text.Trim(); }
            set { textBoxName.Text = value; }
        }

        public CatalogMode Mode
        {
            get { return checkBoxFile.Checked ? CatalogMode.External : CatalogMode.Embedded; }
            set { checkBoxFile.Checked = value == CatalogMode.External; }
        }
    }
}
