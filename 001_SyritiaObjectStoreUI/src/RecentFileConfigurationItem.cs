using System.Xml.Serialization;
using Syritia.Components;
using System.ComponentModel;

namespace Syritia.ObjectStoreUI
{
    /// <summary>
    /// Represents one physical recent file and the direct and aggregated ParentFolders.
    /// </summary>
    [XmlRoot("ObjectStoreUIRecentFile")]
    public class RecentFileConfigurationItem : SyritiaComponentConfigurationListItem
    {
        /// <summary>
        /// Null after the parameterless constructor. When the Path attribute is absent on reading
        /// it stays null, not the empty DefaultValue.
        /// </summary>
        private string path;
        /// <summary>
        /// Gets or sets the path to the most recent opened file.
        /// </summary>
        [XmlAttribute("Path"), DefaultValue(""), RefreshProperties(RefreshProperties.All), Description("The path to the recent file")]
        public string Path
        {
            get { return path; }
            set { path = value; }
        }
        /// <summary>
        /// Creates a RecentFile, default-constructor.
        /// </summary>
        public RecentFileConfigurationItem()
            : base()
        {
        }
        /// <summary>
        /// Creates a RecentFile for a specified Path.
        /// </summary>
        /// <param name="path">path to the most recent opened file</param>
        public RecentFileConfigurationItem(string path)
            : base()
        {
            // The path is kept as given, including null or empty.
            this.path = path;
        }
    }
}
