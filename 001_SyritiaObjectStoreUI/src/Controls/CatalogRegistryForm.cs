using System;
using System.Drawing;
using System.Windows.Forms;
using Syritia.ObjectStore;
using Syritia.ObjectStore.Model;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.Controls
{
    /// <summary>
    /// Lists the registered catalog files; Register adds files, Unregister takes the selected ones out. The caller
    /// saves the registry.
    /// </summary>
    public class CatalogRegistryForm : Form
    {
        private readonly ICatalogRegistry registry;
        private readonly ListBox listCatalogs = new ListBox();

        public CatalogRegistryForm(ICatalogRegistry registry)
        {
            this.registry = registry;
            Text = Resources.CatalogRegistrationControl;
            StartPosition = FormStartPosition.CenterParent;
            ShowInTaskbar = false;
            ClientSize = new Size(460, 260);

            Label label = new Label { Text = Resources.CA_Registry, Location = new Point(12, 12), Size = new Size(340, 18) };
            listCatalogs.Location = new Point(12, 34);
            listCatalogs.Size = new Size(340, 214);
            listCatalogs.SelectionMode = SelectionMode.MultiExtended;
            listCatalogs.HorizontalScrollbar = true;
            listCatalogs.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            Button buttonRegister = new Button { Text = Resources.B_Register, Location = new Point(360, 34), Size = new Size(88, 23), Anchor = AnchorStyles.Top | AnchorStyles.Right };
            buttonRegister.Click += buttonRegister_Click;
            Button buttonUnregister = new Button { Text = Resources.Button_Reg, Location = new Point(360, 63), Size = new Size(88, 23), Anchor = AnchorStyles.Top | AnchorStyles.Right };
            buttonUnregister.Click += delegate { Unregister(); };
            Button buttonOK = new Button { Text = Resources.Button_OK, Location = new Point(360, 225), Size = new Size(88, 23), Anchor = AnchorStyles.Bottom | AnchorStyles.Right, DialogResult = DialogResult.OK };
            Controls.AddRange(new Control[] { label, listCatalogs, buttonRegister, buttonUnregister, buttonOK });
            AcceptButton = CancelButton = buttonOK;
            foreach (string file in registry.Catalogs)
                listCatalogs.Items.Add(file);
        }

        /// <summary>The folder the file dialog of Register starts in.</summary>
        public string InitialDirectory { get; set; }

        /// <summary>Registers the files that are not yet registered.</summary>
        private void Register(params string[] files)
        {
            foreach (string file in files)
            {
                if (registry.Catalogs.Contains(file))
                    continue;
                registry.Catalogs.Add(file);
                listCatalogs.Items.Add(file);
            }
        }

        /// <summary>Unregisters the selected files.</summary>
        private void Unregister()
        {
            foreach (string file in new System.Collections.ArrayList(listCatalogs.SelectedItems))
            {
                registry.Catalogs.Remove(file);
                listCatalogs.Items.Remove(file);
            }
        }

        private void buttonRegister_Click(object sender, EventArgs e)
        {
            OpenFileDialog dialog = new OpenFileDialog();
            dialog.Filter = FileTypes.FilterAllTypesCatalog;
            dialog.InitialDirectory = InitialDirectory;
            dialog.Multiselect = true;
            if (dialog.ShowDialog(this) == DialogResult.OK)
                Register(dialog.FileNames);
        }
    }
}
