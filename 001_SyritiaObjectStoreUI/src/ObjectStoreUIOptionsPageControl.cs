using System;
using System.Windows.Forms;
using Syritia.UIFramework;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.Components;

namespace Syritia.ObjectStoreUI
{
    /// <summary>
    /// Implementes the ISyritiaOptionsPage, used to present options elements provided by this component.
    /// </summary>
    public partial class ObjectStoreUIOptionsPageControl : UserControl, ISyritiaOptionsPage
    {
        private ObjectStoreUIConfiguration uiConfiguration;
        private ObjectStoreConfiguration configuration;

        /// <summary>
        /// Creates an object of type <see cref="ObjectStoreUIOptionsPageControl"/> to present configuration settings for the Syritia.ObjectStoreUI component.
        /// </summary>
        public ObjectStoreUIOptionsPageControl()
        {
            this.InitializeComponent();
        }

        #region Public Methods

        /// <summary>
        /// Applies the current configuration. This method is called either when the user clicks the Options dialog's OK or back button.
        /// </summary>
        public void Apply()
        {
            // Initialize leaves both configurations unset when a service or configuration is
            // missing, so Apply then does nothing.
            if (uiConfiguration != null)
            {
                // The setters expand a leading %Environment.SpecialFolder.X% and may create the
                // folder on disk. Both stores get the folders, but only the UI configuration is
                // written below.
                uiConfiguration.DefaultCatalogDirectory = this.textBoxCatalogs.Text;
                configuration.DefaultCatalogDirectory = this.textBoxCatalogs.Text;
                uiConfiguration.DefaultSolutionDirectory = this.textBoxSolution.Text;
                configuration.DefaultSolutionDirectory = this.textBoxSolution.Text;

                // The radio buttons share one group box, so at most one is checked. If none is,
                // the startup mode falls back to NewSolution.
                if (this.checkBoxEmpty.Checked)
                    uiConfiguration.SolutionStartup = SolutionStartup.Empty;
                else if (this.checkBoxOpenLastOpenedSolutionOrNewSolution.Checked)
                    uiConfiguration.SolutionStartup = SolutionStartup.OpenLastOpenedSolutionOrNewSolution;
                else if (this.checkBoxOpenLastOpenedSolutionOrEmpty.Checked)
                    uiConfiguration.SolutionStartup = SolutionStartup.OpenLastOpenedSolutionOrEmpty;
                else
                    uiConfiguration.SolutionStartup = SolutionStartup.NewSolution;

                // The control must be sited. If the configuration service is not available, Write
                // throws ArgumentNullException.
                ISyritiaConfigurationService service = Site.GetService(typeof(ISyritiaConfigurationService)) as ISyritiaConfigurationService;

                ObjectStoreUIConfiguration.Write(service, uiConfiguration);
            }
        }

        /// <summary>
        /// Returns false as this implementation of ISyritiaOptionsPage doesn't implement a help services.
        /// </summary>
        /// <returns>false</returns>
        public bool CanHelp()
        {
            return false;
        }

        /// <summary>
        /// ISyritiaOptionsPage help services not implemented. Therefore nothing done.
        /// </summary>
        public void Help()
        {
        }

        /// <summary>
        /// The method is called to initialize the controls of the options tab with the displayed objects.
        /// </summary>
        public void Initialize()
        {
            // Both services and their configurations must exist. Otherwise the page is disabled
            // and Apply later writes nothing.
            IObjectStoreUI syritiaUI = (IObjectStoreUI)Site.GetService(typeof(IObjectStoreUI));
            IObjectStore objectStore = (IObjectStore)Site.GetService(typeof(IObjectStore));
            if (syritiaUI == null || objectStore == null || syritiaUI.Configuration == null || objectStore.Configuration == null)
            {
                Enabled = false;
                return;
            }

            uiConfiguration = syritiaUI.Configuration;
            configuration = objectStore.Configuration;

            this.textBoxCatalogs.Text = uiConfiguration.DefaultCatalogDirectory;
            this.textBoxSolution.Text = uiConfiguration.DefaultSolutionDirectory;

            switch (uiConfiguration.SolutionStartup)
            {
                case SolutionStartup.Empty:
                    this.checkBoxEmpty.Checked = true;
                    break;
                case SolutionStartup.OpenLastOpenedSolutionOrNewSolution:
                    this.checkBoxOpenLastOpenedSolutionOrNewSolution.Checked = true;
                    break;
                case SolutionStartup.OpenLastOpenedSolutionOrEmpty:
                    this.checkBoxOpenLastOpenedSolutionOrEmpty.Checked = true;
                    break;
                // Any value without its own button, NewSolution included, checks the new-solution
                // button.
                default:
                    this.checkBoxNewSolution.Checked = true;
                    break;
            }
        }

        /// <summary>
        /// ISyritiaOptionsPage ShowError method not implemented as ISyritiaOptionsPage doesn't have access to properties and methods of the options tab.
        /// </summary>
        public void ShowError()
        {
        }
        #endregion Public Methods

        private void buttonCat_Click(object sender, EventArgs e)
        {
            // One dialog serves both folders, so it opens at whichever path was last chosen in
            // either. The text box changes only on OK.
            if (this.folderBrowser.ShowDialog() == DialogResult.OK)
                this.textBoxCatalogs.Text = this.folderBrowser.SelectedPath;
        }

        private void buttonSol_Click(object sender, EventArgs e)
        {
            if (this.folderBrowser.ShowDialog() == DialogResult.OK)
                this.textBoxSolution.Text = this.folderBrowser.SelectedPath;
        }
    }
}
