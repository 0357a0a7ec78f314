using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Draviria.Integration;
using Draviria.IntegrationDomain;

namespace Draviria.IntegrationUI
{
    public partial class ProjectTreeView
    {
        /// <summary>
        /// CreateNode メソッドは、value を表示するノードを nodes の index の位置に作成し（既にあればそれを使い）、
        /// その下のノードを作成します。
        /// </summary>
        /// <param name="nodes">親ノードコレクション。</param>
        /// <param name="value">ノードに表示するオブジェクト。</param>
        /// <param name="index">ノードの位置。</param>
        protected void CreateNode(TreeNodeCollection nodes, object value, int index)
        {
            // A node that already shows the object is kept (with its expansion) and moved to its place.
            TreeNode node = null;
            foreach (TreeNode existing in nodes)
            {
                if (existing.Tag == value)
                {
                    node = existing;
                    break;
                }
            }
            if (node == null)
            {
                node = new TreeNode();
                node.Tag = value;
                nodes.Insert(index, node);
            }
            else if (node.Index != index)
            {
                nodes.Remove(node);
                nodes.Insert(index, node);
            }
            node.Text = mStructureProvider.GetDisplayName(value);

            INotifyPropertyChanged notifying = value as INotifyPropertyChanged;
            if (value is IDeviceData)
            {
                IDevice device = FindDeviceFromTag(value);
                if (device != null)
                {
                    IDeviceInformation information = device.Information;
                    if (information != null && information.DeviceIcon != null && !ImageList.Images.ContainsKey(information.DeviceKey))
                    {
                        ImageList.Images.Add(information.DeviceKey, information.DeviceIcon);
                    }
                    device.PropertyChanged -= new System.EventHandler<PropertyChangedEventArgs>(Device_PropertyChanged);
                    device.PropertyChanged += new System.EventHandler<PropertyChangedEventArgs>(Device_PropertyChanged);
                    UpdateDeviceStatus(device);
                    UpdateOnlineStatus(device);
                }
            }
            else if (value is IMonitorData)
            {
                IMonitor monitor = FindMonitorFromTag(value);
                if (monitor != null)
                {
                    monitor.PropertyChanged -= new System.EventHandler<PropertyChangedEventArgs>(Monitor_PropertyChanged);
                    monitor.PropertyChanged += new System.EventHandler<PropertyChangedEventArgs>(Monitor_PropertyChanged);
                }
            }
            else if (value is IProgramData && notifying != null)
            {
                notifying.PropertyChanged -= new PropertyChangedEventHandler(ProgramData_PropertyChanged);
                notifying.PropertyChanged += new PropertyChangedEventHandler(ProgramData_PropertyChanged);
            }
            else if (value is IUserTemplateStoreData && notifying != null)
            {
                notifying.PropertyChanged -= new PropertyChangedEventHandler(UserTemplateData_PropertyChanged);
                notifying.PropertyChanged += new PropertyChangedEventHandler(UserTemplateData_PropertyChanged);
            }
            else if (value is IUserTemplateStoreDataCollection)
            {
                // The folder icons come from the common resources; expanding and collapsing switch them.
                CommonResources resources = new CommonResources(Site);
                AddImage("ClosedFolderIcon", resources.ClosedFolderIcon);
                AddImage("OpenFolderIcon", resources.OpenFolderIcon);
                node.ImageKey = node.SelectedImageKey = node.IsExpanded ? "OpenFolderIcon" : "ClosedFolderIcon";
            }

            // Each kind of node has its context menu; the Opening handlers act on the node that the right-click selects.
            node.ContextMenuStrip = value is IConfigurationData ? contextMenuStripConfiguration
                : value is IDeviceData ? contextMenuStripDevice
                : value is IParameterListData ? contextMenuStripParameter
                : value is IProgramCollectionData ? contextMenuStripProgramCollection
                : value is IProgramData ? contextMenuStripProgram
                : value is IMonitorCollectionData ? contextMenuStripMonitorCollection
                : value is IMonitorData ? contextMenuStripMonitor
                : value is IUserTemplateStoreDataCollection ? contextMenuStripUserTemplateCollection
                : value is IUserTemplateStoreData ? contextMenuStripUserTemplate
                : null;
            CreateChildNodes(node.Nodes, value);
        }

        private void AddImage(string key, Icon icon)
        {
            if (icon != null && !ImageList.Images.ContainsKey(key))
            {
                ImageList.Images.Add(key, icon);
            }
        }
    }
}
