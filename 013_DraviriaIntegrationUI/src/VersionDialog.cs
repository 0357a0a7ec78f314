using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using Draviria.DeviceContainer;

namespace Draviria.IntegrationUI
{
    /// <summary>Help > Version: the program's version and the installed DTMs with their vendor and version.</summary>
    public class VersionDialog : FormAccessingCommonResources
    {
        public VersionDialog(IList<object> dtmList)
        {
            Text = "Version";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(520, 300);
            Assembly program = Assembly.GetEntryAssembly() ?? Assembly.GetExecutingAssembly();
            Label title = new Label();
            title.SetBounds(12, 12, 496, 20);
            title.Text = program.GetName().Name + " " + program.GetName().Version;
            ListView list = new ListView();
            list.SetBounds(12, 40, 496, 210);
            list.View = View.Details;
            list.FullRowSelect = true;
            list.Columns.Add("DTM", 200);
            list.Columns.Add("Vendor", 140);
            list.Columns.Add("Version", 80);
            list.Columns.Add("Date", 70);
            foreach (object dtm in dtmList ?? new object[0])
            {
                CatalogItem item = dtm as CatalogItem;
                if (item == null)
                {
                    continue;
                }
                Draviria.DeviceSchema.Fdt_VersionInformation version = item.DtmVersion;
                list.Items.Add(new ListViewItem(new string[] {
                    version.name, version.vendor, version.version,
                    version.dateSpecified ? version.date.ToShortDateString() : string.Empty }));
            }
            Button ok = new Button();
            ok.Text = "OK";
            ok.DialogResult = DialogResult.OK;
            ok.SetBounds(433, 262, 75, 25);
            Controls.AddRange(new Control[] { title, list, ok });
            AcceptButton = ok;
        }
    }
}
