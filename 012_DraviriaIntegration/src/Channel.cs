using System;
using System.Collections.Generic;
using System.ComponentModel;
using Draviria.IntegrationDomain;
using Draviria.DeviceContainer;
using Draviria.DeviceSchema;
using System.Windows.Forms;

namespace Draviria.Integration
{
    /// <summary>
    /// Represents a channel in the device configuration.
    /// </summary>
    public class Channel : IChannel
    {
        private IChannelData mChannelData;
        private ChannelProxy mChannelProxy;
        private bool mIsScanning;
        private string mProgressTitle;
        private short mProgressCurrentPercent;
        private bool mProgressVisible;
        private IDevice mParent;
        private List<IDevice> mDevices;

        /// <summary>
        /// Initializes a new instance of the <see cref="Channel"/> class.
        /// </summary>
        /// <param name="channelData">The channel data.</param>
        /// <param name="serviceProvider">The service provider.</param>
        /// <param name="parent">The network that contains current channel.</param>
        public Channel(IChannelData channelData, IServiceProvider serviceProvider, IDevice parent)
        {
            // Save the given arguments.
            mChannelData = channelData;
            // The parent must not be null, since its SystemTag is read below to find the system
            // DTM.
            mParent = parent;

            // Initialize the fields.
            mProgressTitle = string.Empty;

            // Retrieve the device container configuration.
            IDeviceContainerConfiguration DeviceContainerConfiguration
                = (IDeviceContainerConfiguration)
                serviceProvider.GetService(typeof(IDeviceContainerConfiguration));
            if (DeviceContainerConfiguration == null)
            {
                // Throw an exception.
                string message = Properties.Messages.DeviceContainerConfigurationIsNotAvailable;
                Tracing.TraceEventError(Tracing.TraceID.Channel,
                    message);
                throw new InvalidOperationException(message);
            }

            // Initialize the channel proxy.
            try
            {
                // Any failure while looking up the system DTM or its channel leaves the proxy null
                // instead of failing construction, so later use of the proxy must allow for null.
                IDeviceTool systemDtm = DeviceContainerConfiguration.GetDevice(mParent.SystemTag);
                if (systemDtm == null)
                {
                    mChannelProxy = null;
                }
                else
                {
                    mChannelProxy = systemDtm.DtmChannels[mChannelData.ChannelTag];
                }
            }
            catch
            {
                mChannelProxy = null;
            }

            // Initialize the list of devices.
            mDevices = new List<IDevice>();
            // Device data whose Device could not be built is collected here and removed after the
            // loop, because removing it from the collection while enumerating it would break the
            // foreach.
            List<IDeviceData> deviceDataList = new List<IDeviceData>();
            foreach (IDeviceData deviceData in mChannelData.Devices)
            {
                try
                {
                    // Each failing device is traced and reported in a message box one at a time,
                    // so several bad devices show several dialogs during construction.
                    mDevices.Add(new Device(deviceData, serviceProvider, mParent, this, null));
                }
                catch(Exception ex)
                {
                    deviceDataList.Add(deviceData);
                    Tracing.TraceEventError(Tracing.TraceID.Channel,
                        ex.Message);

                    string applicationName;
                    IConfiguration configuration
                        = (IConfiguration)serviceProvider.GetService(typeof(IConfiguration));
                    // The application name is looked up only when the configuration service is the
                    // concrete Configuration type; otherwise the dialog title is left empty.
                    Configuration config = configuration as Configuration;
                    if (config != null)
                    {
                        applicationName = CommonResources.GetApplicationName(serviceProvider);
                    }
                    else
                    {
                        applicationName = string.Empty;
                    }

                    MessageBox.Show(ex.Message, applicationName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            {
                // Dropping the failed entries keeps the channel data in step with mDevices, so the
                // same index refers to the same device in both lists.
                foreach(IDeviceData deviceData in deviceDataList)
                {
                    mChannelData.Devices.Remove(deviceData);
                }
            }
        }

        /// <summary>
        /// Gets or sets the channel tag.
        /// </summary>
        /// <value>The channel tag.</value>
        public virtual string ChannelTag
        {
            get
            {
                // Return the channel tag of the channel data.
                return mChannelData.ChannelTag;
            }
            set
            {
                // Set the channel tag of the channel data.
                mChannelData.ChannelTag = value;
            }
        }


        /// <summary>
        /// Gets or sets the display name.
        /// </summary>
        /// <value>The display name of the device configuration.</value>
        public virtual string DisplayName
        {
            get
            {
                // Return the display name of the channel data.
                return mChannelData.DisplayName;
            }
            set
            {
                // Set the display name of the channel data.
                mChannelData.DisplayName = value;
            }
        }

        /// <summary>
        /// Gets the supported protocol names.
        /// </summary>
        /// <value>The supported protocol names.</value>
        public virtual IList<string> SupportedProtocolNames
        {
            get
            {
                // Returns an empty list when the channel proxy could not be resolved in the
                // constructor, because mChannelProxy is then null.
                if (mChannelProxy == null)
                {
                    return new List<string>();
                }
                IDictionary<string, string> protocolNameDictionary = mChannelProxy.SupportProtocols;
                IList<string> protocolNameList = new List<string>(protocolNameDictionary.Values);
                return protocolNameList;
            }
        }

        /// <summary>
        /// Gets the channel data of the mChannelData.
        /// </summary>
        /// <value>The channel data.</value>
        public virtual object ChannelData
        {
            get
            {
                // Return the channel data of the channel data.
                return mChannelData;
            }
        }

        /// <summary>
        /// Gets the parent.
        /// </summary>
        /// <value>The parent.</value>
        public virtual IDevice Parent
        {
            get
            {
                return mParent;
            }
        }

        /// <summary>
        /// Gets a value indicating whether this instance is scanning.
        /// </summary>
        /// <value><c>true</c> if this instance is scanning; otherwise, <c>false</c>.</value>
        public virtual bool IsScanning
        {
            get
            {
                return mIsScanning;
            }
        }

        /// <summary>
        /// Gets the progress title.
        /// </summary>
        /// <value>The progress title.</value>
        public virtual string ProgressTitle
        {
            get
            {
                return mProgressTitle;
            }
        }

        /// <summary>
        /// Gets the progress current percent.
        /// </summary>
        /// <value>The progress current percent.</value>
        public virtual short ProgressCurrentPercent
        {
            get
            {
                return mProgressCurrentPercent;
            }
        }

        /// <summary>
        /// Gets a value indicating whether [progress visible].
        /// </summary>
        /// <value><c>true</c> if [progress visible]; otherwise, <c>false</c>.</value>
        public virtual bool ProgressVisible
        {
            get
            {
                return mProgressVisible;
            }
        }

        /// <summary>
        /// Gets the devices.
        /// </summary>
        /// <value>The devices.</value>
        public virtual IList<IDevice> Devices
        {
            get
            {
                // Create a child devices object.
                return mDevices.AsReadOnly();
            }
        }

        /// <summary>
        /// Adds the device.
        /// </summary>
        /// <param name="device">The device.</param>
        public virtual void AddDevice(IDevice device)
        {
            // This changes only the device list and not the channel data, unlike
            // ChangeDeviceOrder, which updates both.
            mDevices.Add(device);
        }

        /// <summary>
        /// Inserts the device.
        /// </summary>
        /// <param name="index">The index.</param>
        /// <param name="device">The device.</param>
        public virtual void InsertDevice(int index, IDevice device)
        {
            mDevices.Insert(index, device);
        }

        /// <summary>
        /// Changes the device order.
        /// </summary>
        /// <param name="device">The device.</param>
        /// <param name="index">The index.</param>
        public virtual void ChangeDeviceOrder(IDevice device, int index)
        {
            // The index is the final position after the device has been taken out. For example,
            // moving the item at 0 to index 2 in [A,B,C] gives [B,C,A].
            int oldIndex = mDevices.IndexOf(device);
            if (oldIndex < 0)
            {
                throw new InvalidOperationException(Properties.Messages.DeviceIsNotContainedInChannel);
            }

            // Nothing moves when the device is already at the target index, so the channel data is
            // not touched.
            if (index == oldIndex)
            {
                return;
            }

            mDevices.Remove(device);
            mDevices.Insert(index, device);

            // The channel data is moved to the same index so its order matches mDevices; this
            // relies on both lists having the same order before the move.
            mChannelData.Move((IDeviceData)device.DeviceData, index);
        }

        /// <summary>
        /// Deletes the device.
        /// </summary>
        /// <param name="device">The device.</param>
        public virtual void DeleteDevice(IDevice device)
        {
            // Only the in-memory list is changed here; the channel data keeps its entry.
            mDevices.Remove(device);
        }

        /// <summary>
        /// Notifies the scan start.
        /// </summary>
        public virtual void NotifyScanStart()
        {
            // Set the is scanning flag.
            mIsScanning = true;

            // Clear the progress information.
            mProgressTitle = string.Empty;
            // A scan starts with the progress hidden and at zero until NotifyProgress reports a
            // value.
            mProgressCurrentPercent = 0;
            mProgressVisible = false;
        }

        /// <summary>
        /// Notifies the scan finish.
        /// </summary>
        public virtual void NotifyScanFinish()
        {
            // Set the is scanning flag.
            mIsScanning = false;

            // Set the progress current percent.
            mProgressCurrentPercent = 100;
        }

        /// <summary>
        /// Clears the progress.
        /// </summary>
        public virtual void ClearProgress()
        {
            // Clear the progress information.
            mProgressTitle = string.Empty;
            mProgressCurrentPercent = 0;
            mProgressVisible = false;
        }

        /// <summary>
        /// Notifies the progress.
        /// </summary>
        /// <param name="title">The title.</param>
        /// <param name="currentPercent">The current percent.</param>
        /// <param name="visible">if set to <c>true</c> [visible].</param>
        public virtual void NotifyProgress(string title, short currentPercent, bool visible)
        {
            // Set the progress information.
            mProgressTitle = title;
            mProgressCurrentPercent = currentPercent;
            mProgressVisible = visible;
        }

        /// <summary>
        /// Notifies the scan cancel.
        /// </summary>
        public virtual void NotifyScanCancel()
        {
            // Clear the progress information.
            mIsScanning = false;
            // Unlike a finished scan, a cancelled scan resets the percent to 0 and hides the
            // progress.
            mProgressTitle = string.Empty;
            mProgressCurrentPercent = 0;
            mProgressVisible = false;
        }

        /// <summary>
        /// Returns the display name.
        /// </summary>
        /// <returns>
        /// <see cref="DisplayName"/>.
        /// </returns>
        public override string ToString()
        {
            return DisplayName;
        }

    }
}
