using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.Controls
{
    /// <summary>
    /// Lists the domain object classes of an assembly file; a new object of each checked class is added to the
    /// working catalog's contents, in one undoable command.
    /// </summary>
    public class ImportAssemblyForm : Form
    {
        private readonly IObjectStore objectStore;
        private readonly CheckedListBox listTypes = new CheckedListBox();
        private readonly Label labelFile = new Label();

        public ImportAssemblyForm(IObjectStore objectStore)
        {
            this.objectStore = objectStore;
            Text = Resources.ImportAssemblyCommandName.TrimEnd('.');
            StartPosition = FormStartPosition.CenterParent;
            ShowInTaskbar = false;
            ClientSize = new Size(420, 320);

            Label label = new Label { Text = Resources.Title_Components, Location = new Point(12, 12), Size = new Size(270, 18) };
            Button buttonFile = new Button { Text = Resources.Title_AFC.TrimEnd('.') + "...", Location = new Point(288, 8), Size = new Size(120, 23) };
            buttonFile.Click += buttonFile_Click;
            labelFile.Location = new Point(12, 36);
            labelFile.Size = new Size(396, 18);
            listTypes.Location = new Point(12, 58);
            listTypes.Size = new Size(396, 214);
            listTypes.CheckOnClick = true;
            listTypes.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            Button buttonOK = new Button { Text = Resources.B_OK, Location = new Point(252, 285), Size = new Size(75, 23), Anchor = AnchorStyles.Bottom | AnchorStyles.Right };
            buttonOK.Click += buttonOK_Click;
            Button buttonCancel = new Button { Text = "Cancel", Location = new Point(333, 285), Size = new Size(75, 23), Anchor = AnchorStyles.Bottom | AnchorStyles.Right };
            buttonCancel.Click += delegate { Close(); };
            Controls.AddRange(new Control[] { label, buttonFile, labelFile, listTypes, buttonOK, buttonCancel });
            CancelButton = buttonCancel;
        }

        /// <summary>Lists the public domain object classes of the chosen assembly that can be made without arguments.</summary>
        private void LoadAssembly(string file)
        {
            listTypes.Items.Clear();
            labelFile.Text = file;
            foreach (Type type in Assembly.LoadFrom(file).GetExportedTypes())
            {
                if (type.IsClass && !type.IsAbstract && typeof(IDomainObject).IsAssignableFrom(type) && type.GetConstructor(Type.EmptyTypes) != null)
                    listTypes.Items.Add(type.FullName);
            }
            listTypes.Tag = file;
        }

        private void buttonFile_Click(object sender, EventArgs e)
        {
            OpenFileDialog dialog = new OpenFileDialog();
            dialog.Filter = Resources.Title_AFC.TrimEnd('.') + " (*.dll;*.exe)|*.dll;*.exe";
            if (dialog.ShowDialog(this) != DialogResult.OK)
                return;
            try
            {
                LoadAssembly(dialog.FileName);
            }
            catch (Exception ex)
            {
                objectStore.MessageHandler.WriteError(string.Format(Resources.ErrorIn, dialog.FileName, ex.Message));
            }
        }

        private void buttonOK_Click(object sender, EventArgs e)
        {
            try
            {
                Import();
                Close();
            }
            catch (Exception ex)
            {
                objectStore.MessageHandler.WriteError(string.Format(Resources.ErrorIn, labelFile.Text, ex.Message));
            }
        }

        /// <summary>Adds a new object of each checked class to the working catalog.</summary>
        private void Import()
        {
            ImportCommand command = new ImportCommand(objectStore);
            Assembly assembly = Assembly.LoadFrom((string)listTypes.Tag);
            foreach (string name in listTypes.CheckedItems)
                command.Types.Add(assembly.GetType(name, true));
            command.Execute();
        }

        private class ImportCommand : CommandBase
        {
            public readonly System.Collections.Generic.List<Type> Types = new System.Collections.Generic.List<Type>();

            public ImportCommand(IObjectStore objectStore)
                : base(objectStore)
            {
            }

            public override string CommandName
            {
                get { return Resources.ImportAssemblyCommandName; }
            }

            public override string CommandDescription
            {
                get { return Resources.ImportAssemblyCommandDescription; }
            }

            protected override void DoExecute()
            {
                IDomainCatalog catalog = (IDomainCatalog)ObjectStore.Solution.WorkingCatalog;
                foreach (Type type in Types)
                    catalog.Contents.Add((IDomainObject)Activator.CreateInstance(type));
            }
        }
    }
}
