using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Draviria.DeviceContainer
{
    /// <summary>
    /// Asks which channel of the parent DTM a new DTM goes under, when several fit. Each row is
    /// {channel tag, "protocol / protocol"}; SelectedItem is the chosen tag, empty on Cancel.
    /// </summary>
    class FormUserSelect : Form
    {
        private ListView listView = new ListView();
        private string selectedItem = string.Empty;

        public string SelectedItem
        {
            get { return this.selectedItem; }
        }

        public FormUserSelect(string parentName, IList<ListViewItem> items)
        {
            this.Text = parentName;
            this.ClientSize = new Size(400, 240);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.StartPosition = FormStartPosition.CenterParent;
            this.MinimizeBox = false;
            this.MaximizeBox = false;

            this.listView.View = View.Details;
            this.listView.FullRowSelect = true;
            this.listView.MultiSelect = false;
            this.listView.HideSelection = false;
            this.listView.SetBounds(12, 12, 376, 180);
            this.listView.Columns.Add("Channel", 120);
            this.listView.Columns.Add("Protocols", 250);
            foreach (ListViewItem item in items)
            {
                this.listView.Items.Add(item);
            }
            this.listView.Items[0].Selected = true;
            this.listView.DoubleClick += delegate { this.ChooseAndClose(); };

            Button ok = new Button();
            ok.Text = "OK";
            ok.SetBounds(232, 204, 75, 25);
            ok.Click += delegate { this.ChooseAndClose(); };
            Button cancel = new Button();
            cancel.Text = "Cancel";
            cancel.DialogResult = DialogResult.Cancel;
            cancel.SetBounds(313, 204, 75, 25);

            this.AcceptButton = ok;
            this.CancelButton = cancel;
            this.Controls.AddRange(new Control[] { this.listView, ok, cancel });
        }

        private void ChooseAndClose()
        {
            if (this.listView.SelectedItems.Count > 0)
            {
                this.selectedItem = this.listView.SelectedItems[0].Name;
                this.DialogResult = DialogResult.OK;
            }
        }
    }
}
