using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.Controls
{
    /// <summary>
    /// Names the object store UI and the versions of its assembly and of the object store it works on.
    /// </summary>
    public class AboutForm : Form
    {
        public AboutForm()
        {
            Text = Resources.FormHeader;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(320, 120);

            AssemblyName ui = typeof(AboutForm).Assembly.GetName();
            AssemblyName store = typeof(Syritia.ObjectStore.IObjectStore).Assembly.GetName();
            Label title = new Label { Text = Resources.FormHeader, Location = new Point(12, 12), Size = new Size(296, 20), Font = new Font(Font.FontFamily, 11, FontStyle.Bold) };
            Label versions = new Label
            {
                Text = string.Format("{0} {1}\n{2} {3}", ui.Name, ui.Version, store.Name, store.Version),
                Location = new Point(12, 40),
                Size = new Size(296, 36)
            };
            Button ok = new Button { Text = Resources.Button_OK, Location = new Point(233, 86), Size = new Size(75, 23), DialogResult = DialogResult.OK };
            Controls.AddRange(new Control[] { title, versions, ok });
            AcceptButton = CancelButton = ok;
        }
    }
}
