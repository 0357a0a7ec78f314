namespace Draviria.Integration
{
    using System;

    /// <summary>
    /// Specifies the DTM notification message received from <see cref="IDeviceCollection"/>.DeviceStatusUpdated.
    /// </summary>
    public class DeviceStatusUpdatedEventArgs : EventArgs
    {
        /// <summary>
        /// Defines the SystemTag of the Device.
        /// </summary>
        private string mSystemTag;

        /// <summary>
        /// Defines the status of the device.
        /// </summary>
        private DeviceStatusTypes mDeviceStatus;

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceStatusUpdatedEventArgs"/> class.
        /// </summary>
        /// <param name="systemTag">System tag of the device.</param>
        /// <param name="deviceStatus">Indicates the status of the device.</param>
        public DeviceStatusUpdatedEventArgs(string systemTag, string deviceStatus)
        {
            mSystemTag = systemTag;
            // Matching is case-insensitive against the enum member names, so "READY" and "ready"
            // both map to Ready.
            if (string.Compare(deviceStatus, DeviceStatusTypes.Ready.ToString(), StringComparison.InvariantCultureIgnoreCase) == 0)
            {
                mDeviceStatus = DeviceStatusTypes.Ready;
            }
            else if (string.Compare(deviceStatus, nameof(DeviceStatusTypes.Connected), StringComparison.InvariantCultureIgnoreCase) == 0)
            {
                mDeviceStatus = DeviceStatusTypes.Connected;
            }
            else if (string.Compare(deviceStatus, DeviceStatusTypes.Uploading.ToString(), StringComparison.InvariantCultureIgnoreCase) == 0)
            {
                mDeviceStatus = DeviceStatusTypes.Uploading;
            }
            else if (string.Compare(deviceStatus, DeviceStatusTypes.Downloading.ToString(), StringComparison.InvariantCultureIgnoreCase) == 0)
            {
                mDeviceStatus = DeviceStatusTypes.Downloading;
            }
            else
            {
                // Any other text, including null or empty, becomes Unknown rather than throwing.
                mDeviceStatus = DeviceStatusTypes.Unknown;
            }
        }

        /// <summary>
        /// Gets the SystemTag of the Device.
        /// </summary>
        public string SystemTag
        {
            get
            {
                return mSystemTag;
            }
        }

        /// <summary>
        /// Gets the DeviceStatus of the Device.
        /// </summary>
        public DeviceStatusTypes DeviceStatus
        {
            get
            {
                return mDeviceStatus;
            }
        }
    }
}
