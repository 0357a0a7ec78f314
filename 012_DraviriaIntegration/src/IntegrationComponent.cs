namespace Draviria.Integration
{
    using System;
    using System.ComponentModel;
    using Syritia.Components;
    using Syritia.UIFramework;
    using Draviria.DeviceContainer;

    /// <summary>
    /// The component of the program's configuration that starts the device container and provides the integration
    /// layer's services: IConfiguration, IDeviceContainerConfiguration, IDeviceContainerCatalog and
    /// IDeviceContainerOutput.
    /// </summary>
    public class IntegrationComponent : SyritiaComponent, IServiceProvider
    {
        private NetworkTopology mDeviceManager;
        private DeviceContainerOutput mOutput;
        private DeviceContainerConfiguration mDeviceContainerConfiguration;
        private DeviceContainerCatalog mDeviceContainerCatalog;
        private Configuration mConfiguration;

        public override void Initialize()
        {
            // The container keeps its catalog cache and schema copies in the user's application data folder.
            mDeviceManager = new NetworkTopology(string.Empty);
            mOutput = new DeviceContainerOutput(Site);
            mDeviceManager.IOutput = mOutput;
            // The DTMs' user dialogs (007's UserDialog) open over the main window, on its thread.
            IUIFramework uiFramework = (IUIFramework)GetService(typeof(IUIFramework));
            if (uiFramework != null) mDeviceManager.AppMainForm = uiFramework.MainForm;
            mDeviceContainerConfiguration = new DeviceContainerConfiguration(mDeviceManager, Site);
            mDeviceContainerCatalog = new DeviceContainerCatalog(mDeviceManager);
            mConfiguration = new Configuration(Site, mDeviceContainerConfiguration);
            ComponentFramework.Terminated += (sender, e) => mDeviceContainerConfiguration.ReleaseDeviceManager();
        }

        object IServiceProvider.GetService(Type serviceType)
        {
            if (serviceType == typeof(IConfiguration)) return mConfiguration;
            if (serviceType == typeof(IDeviceContainerConfiguration)) return mDeviceContainerConfiguration;
            if (serviceType == typeof(IDeviceContainerCatalog)) return mDeviceContainerCatalog;
            if (serviceType == typeof(IDeviceContainerOutput)) return mOutput;
            return null;
        }
    }
}
