namespace Draviria.Integration
{
    using System;
    using System.Collections.Generic;
    using System.Threading;
    using System.Windows.Forms;
    using Syritia.ObjectStore;
    using Syritia.ObjectStore.Model;
    using Draviria.DeviceSchema;
    using Draviria.IntegrationDomain;

    /// <summary>
    /// The project's device network: the communications kept in the solution's configuration data, the devices under
    /// their channels, and the upload, download, compare and scan runs started on them through the device container.
    /// </summary>
    public class Configuration : IConfiguration
    {
        private readonly IServiceProvider mServiceProvider;
        private readonly IDeviceContainerConfiguration mDeviceContainerConfiguration;
        private readonly List<IDevice> mCommunications = new List<IDevice>();
        private IDevice mLastDevice;
        private IChannel mScanningChannel;

        public event EventHandler ConfigurationChanged;
        public event EventHandler<OnlineStatusChangedEventArgs> OnlineStatusChanged;
        public event EventHandler<OnlineStatusChangedEventArgs> DeviceStatusChanged;
        public event EventHandler<ScanFinishedEventArgs> ScanFinished;
        public event EventHandler<DeviceUploadDownloadFinishedEventArgs> DownloadFinished;
        public event EventHandler<DeviceUploadDownloadFinishedEventArgs> UploadFinished;
        public event EventHandler<DeviceCompareFinishedEventArgs> CompareFinished;

        public Configuration(IServiceProvider serviceProvider, IDeviceContainerConfiguration deviceContainerConfiguration)
        {
            mServiceProvider = serviceProvider;
            mDeviceContainerConfiguration = deviceContainerConfiguration;
            deviceContainerConfiguration.DownloadFinished += DeviceContainer_DownloadFinished;
            deviceContainerConfiguration.UploadFinished += DeviceContainer_UploadFinished;
            deviceContainerConfiguration.Error += (sender, e) => WithDevice(e.Id, device => device.NotifyError(e.Message));
            deviceContainerConfiguration.DeviceProgress += (sender, e) => WithDevice(e.SystemTag, device => device.NotifyProgress(e.Title, e.CurrentPercent, e.Visible));
            deviceContainerConfiguration.ParameterChanged += (sender, e) => WithDevice(e.SystemTag, device => device.NotifyParameterChanged());
            deviceContainerConfiguration.FunctionChanged += (sender, e) => WithDevice(e.SystemTag, device => device.NotifyFunctionChanged());
            deviceContainerConfiguration.OnlineStatusChanged += DeviceContainer_OnlineStatusChanged;
            deviceContainerConfiguration.CommStateChanged += DeviceContainer_OnlineStatusChanged;
            deviceContainerConfiguration.DeviceStatusUpdated += DeviceContainer_DeviceStatusUpdated;
            deviceContainerConfiguration.ScanFinished += DeviceContainer_ScanFinished;
        }

        #region Properties
        public virtual IList<IDevice> AllDevices
        {
            get
            {
                List<IDevice> result = new List<IDevice>();
                foreach (IDevice communication in mCommunications)
                {
                    result.Add(communication);
                    result.AddRange(communication.Children);
                }
                return result.AsReadOnly();
            }
        }

        public virtual IList<IDevice> Communications
        {
            get { return mCommunications.AsReadOnly(); }
        }

        /// <summary>The devices under the communications' channels.</summary>
        public virtual IList<IDevice> Devices
        {
            get
            {
                List<IDevice> result = new List<IDevice>();
                foreach (IDevice communication in mCommunications)
                {
                    result.AddRange(communication.Children);
                }
                return result.AsReadOnly();
            }
        }

        public virtual IList<IDevice> CommunicationGatewayDevices
        {
            get
            {
                List<IDevice> result = new List<IDevice>();
                foreach (IDevice device in AllDevices)
                {
                    DeviceTypes type = device.Information == null ? DeviceTypes.Unknown : device.Information.DeviceType;
                    if (type == DeviceTypes.Communication || type == DeviceTypes.Gateway)
                    {
                        result.Add(device);
                    }
                }
                return result.AsReadOnly();
            }
        }

        public virtual IChannel ScanningChannel
        {
            get { return mScanningChannel; }
        }

        public virtual IDevice LastDevice
        {
            get { return mLastDevice; }
        }

        private IObjectStore ObjectStore
        {
            get
            {
                IObjectStore objectStore = (IObjectStore)mServiceProvider.GetService(typeof(IObjectStore));
                if (objectStore == null)
                {
                    throw new InvalidOperationException(Properties.Messages.ObjectStoreIsNotAvailable);
                }
                return objectStore;
            }
        }

        /// <summary>The configuration data of the solution's working project.</summary>
        private IConfigurationData ConfigurationData
        {
            get
            {
                IProject project = ObjectStore.Solution == null ? null : ObjectStore.Solution.WorkingProject;
                if (project != null)
                {
                    foreach (IObject obj in project.Children)
                    {
                        IConfigurationData data = obj as IConfigurationData;
                        if (data != null)
                        {
                            return data;
                        }
                    }
                }
                string message = Properties.Messages.NoConfigurationData;
                Tracing.TraceEventError(0, message);
                throw new InvalidOperationException(message);
            }
        }
        #endregion

        #region Construct / release
        public virtual void ConstructDevice()
        {
            ReleaseConfigration();
            IConfigurationData configurationData = ConfigurationData;
            List<IDeviceData> failed = new List<IDeviceData>();
            foreach (IDeviceData deviceData in configurationData.Communications)
            {
                try
                {
                    mCommunications.Add(new Device(deviceData, mServiceProvider, null, null, null));
                }
                catch (Exception ex)
                {
                    // As a channel does with its devices: the communication that cannot be built is reported and
                    // left out of the configuration.
                    failed.Add(deviceData);
                    Tracing.TraceEventError(0, ex.Message);
                    MessageBox.Show(ex.Message, CommonResources.GetApplicationName(mServiceProvider), MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            foreach (IDeviceData deviceData in failed)
            {
                configurationData.Communications.Remove(deviceData);
            }
            OnConfigurationChanged();
        }

        public virtual void ReleaseConfigration()
        {
            foreach (IDevice communication in mCommunications)
            {
                try
                {
                    mDeviceContainerConfiguration.DeleteDevice(communication);
                }
                catch (Exception ex)
                {
                    Tracing.TraceEventError(0, ex.Message);
                }
                foreach (IDevice device in communication.Children)
                {
                    device.Dispose();
                }
                communication.Dispose();
            }
            mCommunications.Clear();
            mLastDevice = null;
            mScanningChannel = null;
            OnConfigurationChanged();
        }
        #endregion

        #region Find
        public virtual IDevice GetDeviceByName(string deviceName)
        {
            foreach (IDevice device in AllDevices)
            {
                if (device.DisplayName == deviceName)
                {
                    return device;
                }
            }
            return null;
        }

        public virtual IDevice GetDeviceBySystemTag(string systemTag)
        {
            foreach (IDevice device in AllDevices)
            {
                if (device.SystemTag == systemTag)
                {
                    return device;
                }
            }
            return null;
        }
        #endregion

        #region Add / order / delete
        public virtual bool IsAllowToAddCommunication(IDeviceInformation deviceInformation)
        {
            return deviceInformation != null && deviceInformation.DeviceType == DeviceTypes.Communication
                && mDeviceContainerConfiguration.IsAllowToAddDevice(deviceInformation, null, null);
        }

        public virtual bool IsAllowToAddDevice(IDeviceInformation deviceInformation, IDevice parentDevice, IChannel parentChannel)
        {
            return deviceInformation != null && mDeviceContainerConfiguration.IsAllowToAddDevice(deviceInformation, parentDevice, parentChannel);
        }

        public virtual void AddCommunication(IDeviceInformation deviceInformation)
        {
            IConfigurationData configurationData = ConfigurationData;
            IDeviceData deviceData = CreateDeviceData(deviceInformation);
            configurationData.Communications.Add(deviceData);
            IDevice device;
            try
            {
                device = new Device(deviceData, mServiceProvider, null, null, deviceInformation);
            }
            catch
            {
                configurationData.Communications.Remove(deviceData);
                throw;
            }
            mCommunications.Add(device);
            mLastDevice = device;
            OnConfigurationChanged();
        }

        public virtual void AddDevice(IDeviceInformation deviceInformation, IDevice parentDevice, IChannel parentChannel)
        {
            // The add-device window, the configuration diagram and the scan leave the channel to the configuration:
            // the parent's channel whose protocol fits the device.
            for (int i = 0; parentChannel == null && i < parentDevice.Channels.Count; i++)
            {
                if (IsAllowToAddDevice(deviceInformation, parentDevice, parentDevice.Channels[i]))
                {
                    parentChannel = parentDevice.Channels[i];
                }
            }
            if (parentChannel == null)
            {
                throw new InvalidOperationException(Properties.Messages.AddingDeviceFailed);
            }
            IChannelData channelData = (IChannelData)parentChannel.ChannelData;
            IDeviceData deviceData = CreateDeviceData(deviceInformation);
            channelData.Devices.Add(deviceData);
            IDevice device;
            try
            {
                device = new Device(deviceData, mServiceProvider, parentDevice, parentChannel, deviceInformation);
            }
            catch
            {
                channelData.Devices.Remove(deviceData);
                throw;
            }
            parentChannel.AddDevice(device);
            mLastDevice = device;
            OnConfigurationChanged();
        }

        /// <summary>New device data for the catalog entry, named after it and unique among the devices.</summary>
        private IDeviceData CreateDeviceData(IDeviceInformation deviceInformation)
        {
            IDomainObjectManager domainObjectManager = ObjectStore.DomainObjectManager;
            if (domainObjectManager == null)
            {
                throw new InvalidOperationException(Properties.Messages.DomainObjectManagerIsNotAvailable);
            }
            IDeviceData deviceData = domainObjectManager.CreateDomainObject(typeof(IDeviceData)) as IDeviceData;
            if (deviceData == null)
            {
                string message = Properties.Messages.CreatingDeviceDataFailed;
                Tracing.TraceEventError(0, message);
                throw new InvalidOperationException(message);
            }
            deviceData.Uuid = deviceInformation.Uuid;
            deviceData.DeviceTypeId = deviceInformation.DeviceTypeId;
            deviceData.SubDeviceType = deviceInformation.SubDeviceType;
            // As the channels are named: "Name", then "Name(2)", "Name(3)" ...
            string name = deviceInformation.DisplayName;
            for (int number = 2; GetDeviceByName(name) != null; number++)
            {
                name = deviceInformation.DisplayName + "(" + number + ")";
            }
            deviceData.DisplayName = name;
            return deviceData;
        }

        public virtual void ChangeCommunicationOrder(IDevice communication, int index)
        {
            int oldIndex = mCommunications.IndexOf(communication);
            if (oldIndex < 0)
            {
                throw new InvalidOperationException(Properties.Messages.CommunicationIsNotContained);
            }
            if (index == oldIndex)
            {
                return;
            }
            mCommunications.Remove(communication);
            mCommunications.Insert(index, communication);
            ConfigurationData.Move((IDeviceData)communication.DeviceData, index);
            OnConfigurationChanged();
        }

        public virtual void ChangeDeviceOrder(IDevice device, int index)
        {
            device.Parent.ChangeDeviceOrder(device, index);
            OnConfigurationChanged();
        }

        public virtual bool IsAllowToDeleteDevice(IDevice device)
        {
            return mDeviceContainerConfiguration.IsAllowToDeleteDevice(device);
        }

        public virtual void DeleteDevice(IDevice device)
        {
            // The container removes the device's DTM with those under it; the data goes with its holder.
            mDeviceContainerConfiguration.DeleteDevice(device);
            IDeviceData deviceData = (IDeviceData)device.DeviceData;
            if (device.Parent == null)
            {
                mCommunications.Remove(device);
                ConfigurationData.Communications.Remove(deviceData);
            }
            else
            {
                device.Parent.DeleteDevice(device);
                ((IChannelData)device.Parent.ChannelData).Devices.Remove(deviceData);
            }
            foreach (IDevice child in device.Children)
            {
                child.Dispose();
            }
            device.Dispose();
            if (mLastDevice == device)
            {
                mLastDevice = null;
            }
            OnConfigurationChanged();
        }
        #endregion

        #region Connect / scan
        public virtual void Connect(IDevice device)
        {
            mDeviceContainerConfiguration.Connect(device.SystemTag);
        }

        public virtual void Disconnect(IDevice device)
        {
            mDeviceContainerConfiguration.Disconnect(device.SystemTag);
        }

        public virtual void PrepareToScan()
        {
            foreach (IDevice device in AllDevices)
            {
                foreach (IChannel channel in device.Channels)
                {
                    channel.ClearProgress();
                }
            }
        }

        public virtual bool Scan(IChannel channel)
        {
            mScanningChannel = channel;
            channel.NotifyScanStart();
            bool started = mDeviceContainerConfiguration.Scan(ChannelPath(channel));
            if (!started)
            {
                channel.NotifyScanCancel();
                mScanningChannel = null;
            }
            return started;
        }

        public virtual bool CancelScan(IChannel channel)
        {
            bool result = mDeviceContainerConfiguration.CancelScan(ChannelPath(channel));
            channel.NotifyScanCancel();
            mScanningChannel = null;
            return result;
        }

        /// <summary>The container's path of a channel: the system tag of its device, '/', the channel tag.</summary>
        private static string ChannelPath(IChannel channel)
        {
            return channel.Parent.SystemTag + "/" + channel.ChannelTag;
        }
        #endregion

        #region Upload / download / compare
        public virtual void PrepareToUploadDownload()
        {
            foreach (IDevice device in AllDevices)
            {
                device.ClearProgress();
            }
        }

        public virtual void DownloadAllParameters(IDevice device)
        {
            CheckNotInProgress(device, Properties.Messages.DownloadInProgress);
            device.NotifyDownloadStart(Request(mDeviceContainerConfiguration.DownloadParams(device.SystemTag, string.Empty), Properties.Messages.DownloadRequestFailed));
        }

        public virtual void DownloadParameters(IDevice device, IList<IParameter> parameters)
        {
            CheckNotInProgress(device, Properties.Messages.DownloadInProgress);
            if (device.IsDownloadMultiSelectable)
            {
                // One request for all: the paths joined by '|'.
                string id = mDeviceContainerConfiguration.DownloadParams(device.SystemTag, JoinPaths(parameters));
                device.NotifyDownloadStart(Request(id, Properties.Messages.DownloadRequestFailed), parameters);
            }
            else
            {
                // One request a parameter: the device's timer asks for the next when one has finished.
                device.NotifyDownloadStart(parameters, new TimerCallback(DownloadNextParameter));
            }
        }

        private void DownloadNextParameter(object state)
        {
            IDevice device = (IDevice)state;
            IList<IParameter> parameters = device.DownloadParameters;
            if (parameters.Count > 0)
            {
                string id = mDeviceContainerConfiguration.DownloadParams(device.SystemTag, parameters[0].Path);
                if (string.IsNullOrEmpty(id))
                {
                    Tracing.TraceEventError(0, Properties.Messages.DownloadRequestFailed);
                    device.NotifyDownloadFinished(false);
                    OnDownloadFinished(device);
                }
                else
                {
                    device.NotifyDownloadStart(id);
                }
            }
        }

        public virtual void UploadAllParameters(IDevice device)
        {
            CheckNotInProgress(device, Properties.Messages.UploadInProgress);
            device.NotifyUploadStart(Request(mDeviceContainerConfiguration.UploadParams(device.SystemTag, string.Empty), Properties.Messages.UploadRequestFailed));
        }

        public virtual void UploadParameters(IDevice device, IList<IParameter> parameters)
        {
            CheckNotInProgress(device, Properties.Messages.UploadInProgress);
            if (device.IsDownloadMultiSelectable)
            {
                string id = mDeviceContainerConfiguration.UploadParams(device.SystemTag, JoinPaths(parameters));
                device.NotifyUploadStart(Request(id, Properties.Messages.UploadRequestFailed), parameters);
            }
            else
            {
                device.NotifyUploadStart(parameters, new TimerCallback(UploadNextParameter));
            }
        }

        private void UploadNextParameter(object state)
        {
            IDevice device = (IDevice)state;
            IList<IParameter> parameters = device.UploadParameters;
            if (parameters.Count > 0)
            {
                string id = mDeviceContainerConfiguration.UploadParams(device.SystemTag, parameters[0].Path);
                if (string.IsNullOrEmpty(id))
                {
                    Tracing.TraceEventError(0, Properties.Messages.UploadRequestFailed);
                    device.NotifyUploadFinished(false);
                    OnUploadFinished(device);
                }
                else
                {
                    device.NotifyUploadStart(id);
                }
            }
        }

        public virtual bool CancelUploadDownload(IDevice device)
        {
            string id = device.DownloadId ?? device.UploadId;
            bool result = string.IsNullOrEmpty(id) || mDeviceContainerConfiguration.CancelLoadParams(device.SystemTag, id);
            device.NotifyUploadDownloadCancel();
            return result;
        }

        public virtual void CompareAllParameters(IDevice device)
        {
            CheckNotInProgress(device, Properties.Messages.CompareInProgress);
            device.NotifyCompareStart(device.SystemTag);
            Fdt_EnumeratorEntry[] unmatched = null;
            try
            {
                unmatched = mDeviceContainerConfiguration.CompareOnlineDataSet(device.SystemTag);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, Properties.Messages.CompareFailed + " " + ex.Message);
            }
            device.NotifyCompareFinished(unmatched != null);
            CompareResult[] results = null;
            if (unmatched != null)
            {
                results = new CompareResult[unmatched.Length];
                for (int i = 0; i < unmatched.Length; i++)
                {
                    results[i].ParameterName = unmatched[i].name;
                    results[i].Descriptor = unmatched[i].descriptor;
                }
            }
            EventHandler<DeviceCompareFinishedEventArgs> handler = CompareFinished;
            if (handler != null)
            {
                handler(this, new DeviceCompareFinishedEventArgs(device, results));
            }
        }

        public virtual bool IsParameterDownloadable(IDevice device)
        {
            return mDeviceContainerConfiguration.IsDownloadable(device.SystemTag);
        }

        private static void CheckNotInProgress(IDevice device, string message)
        {
            if (device.IsInProgress)
            {
                throw new InvalidOperationException(message);
            }
        }

        /// <summary>The invoke id of a started request; none means the container refused it.</summary>
        private static string Request(string invokeId, string message)
        {
            if (string.IsNullOrEmpty(invokeId))
            {
                Tracing.TraceEventError(0, message);
                throw new InvalidOperationException(message);
            }
            return invokeId;
        }

        private static string JoinPaths(IList<IParameter> parameters)
        {
            List<string> paths = new List<string>();
            foreach (IParameter parameter in parameters)
            {
                paths.Add(parameter.Path);
            }
            return string.Join("|", paths.ToArray());
        }
        #endregion

        #region Device container events
        private void WithDevice(string systemTag, Action<IDevice> action)
        {
            IDevice device = GetDeviceBySystemTag(systemTag);
            if (device != null)
            {
                action(device);
            }
        }

        private void DeviceContainer_DownloadFinished(object sender, UploadDownloadFinishedEventArgs e)
        {
            WithDevice(e.Id, device =>
            {
                device.NotifyDownloadFinished(e.Success);
                // A run of one request a parameter has finished when its last parameter has.
                if (device.DownloadParameters.Count == 0)
                {
                    OnDownloadFinished(device);
                }
            });
        }

        private void DeviceContainer_UploadFinished(object sender, UploadDownloadFinishedEventArgs e)
        {
            WithDevice(e.Id, device =>
            {
                device.NotifyUploadFinished(e.Success);
                if (device.UploadParameters.Count == 0)
                {
                    OnUploadFinished(device);
                }
            });
        }

        private void OnDownloadFinished(IDevice device)
        {
            EventHandler<DeviceUploadDownloadFinishedEventArgs> handler = DownloadFinished;
            if (handler != null)
            {
                handler(this, new DeviceUploadDownloadFinishedEventArgs(device));
            }
        }

        private void OnUploadFinished(IDevice device)
        {
            EventHandler<DeviceUploadDownloadFinishedEventArgs> handler = UploadFinished;
            if (handler != null)
            {
                handler(this, new DeviceUploadDownloadFinishedEventArgs(device));
            }
        }

        private void DeviceContainer_OnlineStatusChanged(object sender, DtmNotificationEventArgs e)
        {
            WithDevice(e.SystemTag, device =>
            {
                device.UpdateStatus(device.IsConnected ? DeviceStatusTypes.Online : DeviceStatusTypes.None);
                EventHandler<OnlineStatusChangedEventArgs> handler = OnlineStatusChanged;
                if (handler != null)
                {
                    handler(this, new OnlineStatusChangedEventArgs(device));
                }
            });
        }

        private void DeviceContainer_DeviceStatusUpdated(object sender, DeviceStatusUpdatedEventArgs e)
        {
            WithDevice(e.SystemTag, device =>
            {
                EventHandler<OnlineStatusChangedEventArgs> handler = DeviceStatusChanged;
                if (device.UpdateStatus(e.DeviceStatus) && handler != null)
                {
                    handler(this, new OnlineStatusChangedEventArgs(device));
                }
            });
        }

        private void DeviceContainer_ScanFinished(object sender, ScanFinishedEventArgs e)
        {
            IChannel channel = mScanningChannel;
            if (channel != null)
            {
                channel.NotifyScanFinish();
            }
            mScanningChannel = null;
            EventHandler<ScanFinishedEventArgs> handler = ScanFinished;
            if (handler != null)
            {
                handler(this, e);
            }
        }

        private void OnConfigurationChanged()
        {
            EventHandler handler = ConfigurationChanged;
            if (handler != null)
            {
                handler(this, EventArgs.Empty);
            }
        }
        #endregion
    }
}
