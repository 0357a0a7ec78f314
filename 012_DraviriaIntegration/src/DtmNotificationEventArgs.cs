namespace Draviria.Integration
{
    using System;

    /// <summary>
    /// Specifies the DTM notification message received from IDeviceCollection.DeviceStatusUpdated.
    /// </summary>
    public class DtmNotificationEventArgs : EventArgs
    {
        /// <summary>
        /// Defines the SystemTag of the Device.
        /// </summary>
        private string mSystemTag;

        /// <summary>
        /// Initializes a new instance of the <see cref="DtmNotificationEventArgs"/> class.
        /// </summary>
        /// <param name="systemTag">System tag of the device.</param>
        public DtmNotificationEventArgs(string systemTag)
        {
            // The tag is stored as given; null is not rejected.
            mSystemTag = systemTag;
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
    }
}
