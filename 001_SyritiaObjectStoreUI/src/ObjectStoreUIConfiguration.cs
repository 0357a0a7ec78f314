using System;
using System.Xml;
using System.IO;
using System.Xml.Serialization;
using System.ComponentModel;

using Syritia.UIFramework;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.Components;
using Syritia.ObjectStore.Model;


namespace Syritia.ObjectStoreUI
{
    /// <summary>
    /// Configuration defintion class of the Syritia.ObjectStoreUI component.
    /// </summary>
    [XmlRoot("ObjectStoreUI")]
    public class ObjectStoreUIConfiguration : SyritiaComponentConfiguration
    {

        #region Public Properties
        private string defaultSolutionDir;
        [Description("The default directory for solution creation"), DefaultValue(null), XmlAttribute, RefreshProperties(RefreshProperties.All)]
        public string DefaultSolutionDirectory
        {
            get { return defaultSolutionDir; }
            // Every assignment, including the one made while the XML is read, goes through
            // ParseSpecialFolder and may create the directory.
            set { defaultSolutionDir = ParseSpecialFolder(value); }
        }
        private string defaultCatalogDir;
        [DefaultValue(null), XmlAttribute, RefreshProperties(RefreshProperties.All), Description("The default directory for catalog access")]
        public string DefaultCatalogDirectory
        {
            get { return defaultCatalogDir; }
            set { defaultCatalogDir = ParseSpecialFolder(value); }
        }
        /// <summary>
        /// Field initializers must equal their DefaultValue attributes. XmlSerializer leaves out a
        /// value equal to its DefaultValue, so a mismatch would change the value across a write and
        /// read.
        /// </summary>
        private SolutionStartup solutionStartup = SolutionStartup.NewSolution;
        [DefaultValue(false), XmlAttribute, Obsolete("Use SolutionStartup property."), Description("Indicates to open the last solution."), RefreshProperties(RefreshProperties.All)]
        public bool OpenLastSolution
        {
            get
            {
                // Only OpenLastOpenedSolutionOrNewSolution reads as true.
                // OpenLastOpenedSolutionOrEmpty reads as false.
                return this.solutionStartup == SolutionStartup.OpenLastOpenedSolutionOrNewSolution;
            }
            set
            {
                // False maps to Empty, not to the NewSolution default. This and SolutionStartup
                // share one field, so whichever is set last decides.
                this.solutionStartup = value ? SolutionStartup.OpenLastOpenedSolutionOrNewSolution : SolutionStartup.Empty;
            }
        }

        [XmlAttribute, DefaultValue(SolutionStartup.NewSolution)]
        public SolutionStartup SolutionStartup
        {
            get
            {
                return this.solutionStartup;
            }
            set
            {
                this.solutionStartup = value;
            }
        }

        private string lastOpenedSolution;
        [DefaultValue(null), XmlAttribute, RefreshProperties(RefreshProperties.All), Description("The last opened solution.")]
        public string LastOpenedSolution
        {
            get { return lastOpenedSolution; }
            set { lastOpenedSolution = value; }
        }

        private SolutionType solutionType = SolutionType.SyritiaXml;
        [DefaultValue(SolutionType.SyritiaXml), XmlAttribute, Description("The solution type of a new solution."), RefreshProperties(RefreshProperties.All)]
        public SolutionType SolutionType
        {
            get { return solutionType; }
            set { solutionType = value; }
        }

        private bool handleSolutionVersionConflictEvent = true;
        /// <summary>
        /// Indicates if the user interface automatically handles the solution version conflict events.
        /// </summary>
        [DefaultValue(true), XmlAttribute]
        public bool HandleSolutionVersionConflictEvent
        {
            get { return this.handleSolutionVersionConflictEvent; }
            set { this.handleSolutionVersionConflictEvent = value; }
        }

        private bool handleMissingCatalogEvent = true;
        /// <summary>
        /// Indicates if the user interface automatically handles the missing catalog events.
        /// </summary>
        [DefaultValue(true), XmlAttribute]
        public bool HandleMissingCatalogEvent
        {
            get { return this.handleMissingCatalogEvent; }
            set { this.handleMissingCatalogEvent = value; }
        }

        /// <summary>
        /// Null when no Upgrade elements are present. Each entry is a direct Upgrade child element
        /// with no wrapping element.
        /// </summary>
        private UpgradeConfiguration[] upgrades;
        /// <summary>
        /// The configuration information for solution version upgrade.
        /// </summary>
        [XmlElement("Upgrade")]
        public UpgradeConfiguration[] Upgrades
        {
            get
            {
                return upgrades;
            }
            set
            {
                upgrades = value;
            }
        }

        private string openSolutionCommand = "File.Open";
        /// <summary>
        /// The name of the open solution command. The corresponding command must be defined in the catalogs.
        /// </summary>
        [DefaultValue("File.Open"), XmlAttribute]
        public string OpenSolutionCommand
        {
            get { return this.openSolutionCommand; }
            set { this.openSolutionCommand = value; }
        }

        private string newSolutionCommand = "File.New";
        /// <summary>
        /// The name of the new solution command. The corresponding command must be defined in the catalogs.
        /// </summary>
        [DefaultValue("File.New"), XmlAttribute]
        public string NewSolutionCommand
        {
            get { return this.newSolutionCommand; }
            set { this.newSolutionCommand = value; }
        }

        private string closeSolutionCommand = "File.Close";
        /// <summary>
        /// The name of the close solution command. The corresponding command must be defined in the catalogs.
        /// </summary>
        [DefaultValue("File.Close"), XmlAttribute]
        public string CloseSolutionCommand
        {
            get { return this.closeSolutionCommand; }
            set { this.closeSolutionCommand = value; }
        }

        private string saveSolutionCommand = "File.Save";
        /// <summary>
        /// The name of the save solution command. The corresponding command must be defined in the catalogs.
        /// </summary>
        [DefaultValue("File.Save"), XmlAttribute]
        public string SaveSolutionCommand
        {
            get { return this.saveSolutionCommand; }
            set { this.saveSolutionCommand = value; }
        }

        private string saveSolutionAsCommand = "File.SaveAs";
        /// <summary>
        /// The name of the save solution as command. The corresponding command must be defined in the catalogs.
        /// </summary>
        [DefaultValue("File.SaveAs"), XmlAttribute]
        public string SaveSolutionAsCommand
        {
            get { return this.saveSolutionAsCommand; }
            set { this.saveSolutionAsCommand = value; }
        }
        #endregion Public Properties

        private bool suppressTitleBarUpdate = false;
        /// <summary>
        /// Gets or sets a value indicating whether the title bar is updated according to the opened solution or not.
        /// </summary>
        [XmlAttribute, DefaultValue(false)]
        public bool SuppressTitleBarUpdate
        {
            get { return suppressTitleBarUpdate; }
            set { this.suppressTitleBarUpdate = value; }
        }

        #region Constructor
        /// <summary>
        /// Creates a new object of the type ObjectStoreUIConfiguration and prepares it for the default configuration set.
        /// </summary>
        public ObjectStoreUIConfiguration()
        {

        }
        #endregion Constructor



        #region Public Read/Write
        /// <summary>
        /// Reads the configuration of the given configurationService or returns a default configuration object.
        /// </summary>
        /// <param name="configurationService">the configuration service with access to the Syritia configuration file</param>
        /// <exception cref="ArgumentNullException">configurationService == null</exception>
        /// <returns>an ObjectStoreUIConfiguration object holding the configuration information for this component</returns>
        public static ObjectStoreUIConfiguration Read(ISyritiaConfigurationService configurationService)
        {
            if (configurationService == null)
                throw new ArgumentNullException("configurationService");

            // A missing section, or one of another type, yields a fresh default configuration. The
            // section name must match the one used in Write.
            ObjectStoreUIConfiguration configuration = configurationService.ReadConfiguration("Syritia.ObjectStoreUI") as ObjectStoreUIConfiguration;

            if (configuration == null)
                configuration = new ObjectStoreUIConfiguration();

            return configuration;
        }

        /// <summary>
        /// Writes the configuration to file
        /// </summary>
        /// <param name="configurationService">the configuration service with access to the Syritia configuration file</param>
        /// <param name="configuration">the configuration object to write</param>
        /// <exception cref="ArgumentNullException">configurationService == null or configuration == null</exception>
        public static void Write(ISyritiaConfigurationService configurationService, ObjectStoreUIConfiguration configuration)
        {

            if (configurationService == null)
                throw new ArgumentNullException("configurationService");

            if (configuration == null)
                throw new ArgumentNullException("configuration");

            // Same section name as in Read.
            configurationService.WriteConfiguration("Syritia.ObjectStoreUI", configuration);
        }

        /// <summary>
        /// Expands a leading special-folder token into a real path and makes sure that directory
        /// exists. Any other value is returned unchanged.
        /// </summary>
        private static string ParseSpecialFolder(string possiblePathSting)
        {
            string path2add = string.Empty;
            try 
            {
                // Example: "%Environment.SpecialFolder.MyDocuments%\Solutions" splits on '%' into
                // "", "Environment.SpecialFolder.MyDocuments" and "\Solutions". Substring(26)
                // drops "Environment.SpecialFolder." and leaves "MyDocuments".
                if (possiblePathSting.StartsWith("%Environment.SpecialFolder."))
                {
                    string[] tmp = possiblePathSting.Split('%');
                    if (tmp[1] != null)
                    {
                        // The text after the closing '%' is appended as is, with no separator
                        // added.
                        if (tmp[2] != null)
                            path2add = tmp[2];
                        Environment.SpecialFolder sp = (Environment.SpecialFolder)Enum.Parse(typeof(Environment.SpecialFolder), tmp[1].Substring(26));
                        string path = Environment.GetFolderPath(sp) + path2add;
                        path.Replace(@"\\", @"\");
                        // Creating the directory is a side effect of setting the property.
                        if (!Directory.Exists(path))
                            Directory.CreateDirectory(path);
                        possiblePathSting = path;
                    }
                }
            }
            catch(Exception ex) 
            {
                // On any failure, such as a missing closing '%' or an unknown folder name, the
                // value is kept as given.
                Tracing.TraceError(ex, "Parsing special folder failed.");
            }
            return possiblePathSting;
        }
        #endregion Public Read/Write
    }
}
