namespace Draviria.Integration
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Syritia.UIFramework;
    using Draviria.DeviceSchema;
    using Draviria.DeviceContainer;
    using Draviria.IntegrationImpl;

    /// <summary>
    /// The device container (IDeviceManager) as the integration layer uses it: devices by their catalog information
    /// and parents, channel tags, transfers by system tag, and the container's DTM events as the layer's own.
    /// </summary>
    public class DeviceContainerConfiguration : IDeviceContainerConfiguration
    {
        private readonly IDeviceManager mDeviceManager;
        private readonly IServiceProvider mServiceProvider;

        public event EventHandler<DtmNotificationEventArgs> ParameterChanged;
        public event EventHandler<DtmNotificationEventArgs> FunctionChanged;
        public event EventHandler<DtmNotificationEventArgs> CommStateChanged;
        public event EventHandler<DtmNotificationEventArgs> OnlineStatusChanged;
        public event EventHandler<DeviceStatusUpdatedEventArgs> DeviceStatusUpdated;
        public event EventHandler<DtmActiveXControlEventArgs> ActiveXControlClosed;
        public event EventHandler<ScanFinishedEventArgs> ScanFinished;
        public event EventHandler<UploadDownloadFinishedEventArgs> DownloadFinished;
        public event EventHandler<UploadDownloadFinishedEventArgs> UploadFinished;
        public event EventHandler<ErrorEventArgs> Error;
        public event EventHandler<DeviceProgressEventArgs> DeviceProgress;

        public DeviceContainerConfiguration(IDeviceManager deviceManager, IServiceProvider serviceProvider)
        {
            mDeviceManager = deviceManager;
            mServiceProvider = serviceProvider;
            // A DTM's own request to open one of its pages runs the function as the user's choice would.
            deviceManager.BrowseControlCallback = new BrowseAxControlCallback(BrowseControl);
            deviceManager.DtmParameterChangedEvent += (sender, e) => Raise(ParameterChanged, new DtmNotificationEventArgs(e.Id));
            deviceManager.DtmFunctionChangedEvent += (sender, e) => Raise(FunctionChanged, new DtmNotificationEventArgs(e.Id));
            deviceManager.ChannelFunctionChangedEvent += (sender, e) => Raise(FunctionChanged, new DtmNotificationEventArgs(e.Id));
            deviceManager.DtmCommStateChangedEvent += (sender, e) => Raise(CommStateChanged, new DtmNotificationEventArgs(e.Id));
            deviceManager.DtmOnlineStateChangedEvent += (sender, e) => Raise(OnlineStatusChanged, new DtmNotificationEventArgs(e.Id));
            deviceManager.DtmApplicationClosedEvent += (sender, e) =>
            {
                IDeviceActiveX control = sender as IDeviceActiveX;
                Raise(ActiveXControlClosed, new DtmActiveXControlEventArgs(control == null ? e.Id : control.InvokeId));
            };
            deviceManager.ScanedEvent += DeviceManager_ScanedEvent;
            deviceManager.DtmDownloadFinishedEvent += (sender, e) => Raise(DownloadFinished, new UploadDownloadFinishedEventArgs(e.Id, e.Message));
            deviceManager.DtmUploadFinishedEvent += (sender, e) => Raise(UploadFinished, new UploadDownloadFinishedEventArgs(e.Id, e.Message));
            deviceManager.DtmErrorEvent += (sender, e) => Raise(Error, new ErrorEventArgs(e.Id, e.Message));
            deviceManager.DtmProgressEvent += (sender, e) => Raise(DeviceProgress, new DeviceProgressEventArgs(e.Id, e.ProgressTitle, e.ProgressPercent, e.ProgressShow));
        }

        public IDeviceManager DeviceManager
        {
            get { return mDeviceManager; }
        }

        public bool UserDialogEnabled
        {
            get { return mDeviceManager.UserDialogEnabled; }
            set { mDeviceManager.UserDialogEnabled = value; }
        }

        /// <summary>
        /// A renamed device. The container keeps no names of its own for the devices: the DTM pages take their
        /// captions from the device (ActiveXSite), so nothing is to be updated here.
        /// </summary>
        public IDevice UserDeviceName
        {
            set { }
        }

        #region Add / delete
        public bool IsAllowToAddDevice(IDeviceInformation deviceInformation, IDevice parentDevice, IChannel parentChannel)
        {
            return mDeviceManager.isAddDtm(ChannelPath(parentDevice, parentChannel), deviceInformation.Uuid, DeviceType(deviceInformation));
        }

        public IDeviceTool AddDevice(IDeviceInformation deviceInformation, IDevice parentDeivce, IChannel parentChannel, object dtmPrivateData)
        {
            string systemTag = mDeviceManager.AddDtm(ChannelPath(parentDeivce, parentChannel), deviceInformation.Uuid, DeviceType(deviceInformation), dtmPrivateData);
            return string.IsNullOrEmpty(systemTag) ? null : mDeviceManager.GetDtmInstance(systemTag);
        }

        public bool IsAllowToDeleteDevice(IDevice device)
        {
            return mDeviceManager.isDeleteDtm(device.SystemTag);
        }

        public void DeleteDevice(IDevice device)
        {
            mDeviceManager.DeleteDtm(device.SystemTag);
        }

        /// <summary>The container's channel path ("systemTag/channelTag"); none for a device at the top.</summary>
        private static string ChannelPath(IDevice parentDevice, IChannel parentChannel)
        {
            if (parentDevice == null)
            {
                return null;
            }
            return parentDevice.SystemTag + "/" + (parentChannel == null ? string.Empty : parentChannel.ChannelTag);
        }

        private static Fdt_DtmDeviceType DeviceType(IDeviceInformation deviceInformation)
        {
            DeviceInformation information = deviceInformation as DeviceInformation;
            return information == null ? null : information.DtmDeviceTypeElement;
        }
        #endregion

        public void ReleaseDeviceManager()
        {
            mDeviceManager.Releasing();
        }

        public string GetParentChannelTag(string systemTag, string parentSystemTag)
        {
            foreach (KeyValuePair<IDeviceChannel, IDeviceTool> parent in mDeviceManager.GetParentDtm(systemTag))
            {
                if (parent.Value.SystemTag == parentSystemTag)
                {
                    return parent.Key.ChannelTag;
                }
            }
            return null;
        }

        #region Device data and transfers
        public IDeviceTool GetDevice(string systemTag)
        {
            return mDeviceManager.GetDtmInstance(systemTag);
        }

        public void Connect(string systemTag)
        {
            if (!mDeviceManager.Connect(systemTag))
            {
                throw new InvalidOperationException(Properties.Messages.ConnectingDeviceFailed);
            }
        }

        public void Disconnect(string systemTag)
        {
            if (!mDeviceManager.Disconnect(systemTag))
            {
                throw new InvalidOperationException(Properties.Messages.DisconnectingDeviceFailed);
            }
        }

        public bool Scan(string channelPath)
        {
            return mDeviceManager.Scan(channelPath);
        }

        public bool CancelScan(string channelPath)
        {
            return mDeviceManager.CancelScan(channelPath);
        }

        public string DownloadParams(string systemTag, string paramId)
        {
            return mDeviceManager.DownloadParams(systemTag, paramId);
        }

        public string UploadParams(string systemTag, string paramId)
        {
            return mDeviceManager.UploadParams(systemTag, paramId);
        }

        public bool CancelLoadParams(string systemTag, string invokeId)
        {
            return mDeviceManager.CancelLoadParams(systemTag, invokeId);
        }

        public bool IsDownloadable(string systemTag)
        {
            return mDeviceManager.IsDownloadable(systemTag);
        }

        public Fdt_EnumeratorEntry[] CompareOnlineDataSet(string systemTag)
        {
            Fdt_EnumeratorEntry[] unmatched;
            string invokeId = mDeviceManager.CompareOnlineDataSet(systemTag, out unmatched);
            return string.IsNullOrEmpty(invokeId) ? null : unmatched;
        }
        #endregion

        #region Functions
        /// <summary>Starts the DTM's function; its page, if it has one, opens as an editor of the UI framework.</summary>
        public void ExecuteFunction(string systemTag, IFunction function, string caption)
        {
            string invokeId = mDeviceManager.StartFunction(systemTag, function.ID);
            if (string.IsNullOrEmpty(invokeId))
            {
                return;
            }
            IDeviceActiveX control = mDeviceManager.GetActiveXControl(invokeId);
            IUIFramework uiFramework = (IUIFramework)mServiceProvider.GetService(typeof(IUIFramework));
            if (control == null || uiFramework == null)
            {
                return;
            }
            IConfiguration configuration = (IConfiguration)mServiceProvider.GetService(typeof(IConfiguration));
            IDevice device = configuration == null ? null : configuration.GetDeviceBySystemTag(systemTag);
            ActiveXSite site = new ActiveXSite(device, invokeId, control, this);
            IEditorFrame frame = uiFramework.OpenEditorWindow(caption, site);
            site.EditorFrame = frame;
            frame.EndInit();
        }

        public bool CloseFunction(string invokeID)
        {
            return mDeviceManager.StopFunction(invokeID);
        }

        private void BrowseControl(string systemTag, string functionId)
        {
            IConfiguration configuration = (IConfiguration)mServiceProvider.GetService(typeof(IConfiguration));
            IDevice device = configuration == null ? null : configuration.GetDeviceBySystemTag(systemTag);
            IFunction all = device == null ? null : device.Function;
            if (all == null)
            {
                return;
            }
            foreach (IFunction function in all.AllSubFunctions)
            {
                if (function.ID == functionId)
                {
                    ExecuteFunction(systemTag, function, device.DisplayName);
                    return;
                }
            }
        }
        #endregion

        private void DeviceManager_ScanedEvent(object sender, FdtEventArgs e)
        {
            IDeviceContainerCatalog catalog = (IDeviceContainerCatalog)mServiceProvider.GetService(typeof(IDeviceContainerCatalog));
            IConfiguration configuration = (IConfiguration)mServiceProvider.GetService(typeof(IConfiguration));
            string[] path = e.Id.Split('/');
            IDevice parent = configuration == null ? null : configuration.GetDeviceBySystemTag(path[0]);
            List<ScanedDevice> devices = new List<ScanedDevice>();
            if (e.ScanResult != null)
            {
                foreach (ScanInfo info in e.ScanResult)
                {
                    IDeviceInformation information = catalog == null ? null
                        : catalog.Catalog.GetDevice(info.Clsid, info.DeviceTypeId.ToString(), info.SubDeviceType);
                    ScanedDevice device = new ScanedDevice(e.Id, information, info.BusAddress, info.BusInformation);
                    // Added already: a device of the scanned channel has its bus address; addable: as the container allows.
                    device.Registered = parent != null && parent.Channels.Any(c => c.ChannelTag == path[path.Length - 1]
                        && c.Devices.Any(d => d.SlaveAddress == info.BusAddress));
                    device.CanRegister = information != null && mDeviceManager.isAddDtm(e.Id, information.Uuid, DeviceType(information));
                    devices.Add(device);
                }
            }
            Raise(ScanFinished, new ScanFinishedEventArgs(devices));
        }

        private void Raise<T>(EventHandler<T> handler, T e) where T : EventArgs
        {
            if (handler != null)
            {
                // The DTMs call back on their own threads: the windows take the notices on theirs, as COM's apartment gave them.
                System.Windows.Forms.Form main = System.Windows.Forms.Application.OpenForms.Count > 0 ? System.Windows.Forms.Application.OpenForms[0] : null;
                if (main != null && main.InvokeRequired)
                {
                    main.BeginInvoke(handler, this, e);
                    return;
                }
                handler(this, e);
            }
        }
    }
}
