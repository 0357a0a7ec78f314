using Syritia.Components;
using Syritia.ObjectStore;
using System.Windows.Forms;

namespace Syritia.ObjectStoreUI
{
    /// <summary>
    /// User control used to present a standard SYRITIA UI
    /// </summary>
    public partial class ObjectStoreOptionsPageControl : UserControl, UIFramework.ISyritiaOptionsPage
    {
        #region construction

        /// <summary>
        /// Initializes a new instance of the <see cref="ObjectStoreOptionsPageControl"/> class.
        /// </summary>
        public ObjectStoreOptionsPageControl()
            : base()
        {			
			InitializeComponent();
        }
        #endregion
        #region public implementations of ISyritiaOptionsPage
        /// <summary>
        /// Apply the changes to athe underlying object
        /// </summary>
        public void Apply()
        {
            // Modify the config
            if (null != config)
            {
                config.UseProjectCatalog = checkBoxUseProjectCatalog.Checked;
                // The checkbox value goes into config before Write, so the saved configuration
                // carries the user's choice.
                ObjectStoreConfiguration.Write(ConfigService, config);
            }
        }

        /// <summary>
        /// Determines whether this instance can help.
        /// </summary>
        /// <returns>
        /// 	<c>true</c> if this instance can help; otherwise, <c>false</c>.
        /// </returns>
        public bool CanHelp()
        {
            {
                // The page never offers help, so Help is left empty.
                return false;
            }
        }
        /// <summary>
        /// Help this instance.
        /// </summary>
        public void Help() {}
        /// <summary>
        /// Initialize this instance.
        /// </summary>
        public void Initialize()
        {
            // Initialize needs the page to be sited first. If either the store service or its
            // Configuration is missing, the page is disabled and config stays null, so Apply later
            // saves nothing.
            Syritia.ObjectStore.IObjectStore objectStoreService = (Syritia.ObjectStore.IObjectStore)Site.GetService(typeof(Syritia.ObjectStore.IObjectStore));
            if ((null == objectStoreService) || (null == objectStoreService.Configuration))
            {
                // Disable the page
                Enabled = false;
            }
            else
            {
                // Grab the config
                config = objectStoreService.Configuration;
                // Setup
                checkBoxUseProjectCatalog.Checked = config.UseProjectCatalog;
            }
        }
        /// <summary>
        /// Shows the error.
        /// </summary>
        public void ShowError() {}
        #endregion
        #region ISyritiaOptionsPage Members
        /// <summary>
        /// Performs application-defined tasks associated with freeing, releasing, or resetting unmanaged resources.
        /// </summary>
        /// <param name="disposing"><c>true</c> to release both managed and unmanaged resources; <c>false</c> to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion
        #region ISyritiaOptionsPage Members

        bool UIFramework.ISyritiaOptionsPage.Validate()
        {
            // This resolves to the Validate inherited from ContainerControl rather than this
            // explicit member, so it runs the form's own validation without recursing.
            return Validate();
        }
        #endregion
        #region SyritiaOptionsPageControl Members
        /// <summary>
        /// Gets the config service.
        /// </summary>
        /// <value>The config service.</value>
        private ISyritiaConfigurationService ConfigService
        {
            get
            {
                // The service is looked up on each access, and it is null when the site does not
                // provide it.
                return Site.GetService(typeof(ISyritiaConfigurationService)) as ISyritiaConfigurationService;
            }
        }
        #endregion
        #region ISyritiaOptionsPage Members
        /// <summary>
        /// This stays null until Initialize finds a configuration, and Apply uses that to skip
        /// saving.
        /// </summary>
        private Syritia.ObjectStore.ObjectStoreConfiguration config;
        #endregion
    }
}
