namespace Draviria.Integration
{
    using System;

    /// <summary>
    /// Specifies the DTM notification message received from IDeviceCollection.DeviceStatusUpdated.
    /// </summary>
    public class DeviceProgressEventArgs : EventArgs
    {
        /// <summary>
        /// Defines the SystemTag of the Device.
        /// </summary>
        private string mSystemTag;

        /// <summary>
        /// Defines the device title.
        /// </summary>
        private string mTitle;

        /// <summary>
        /// Defines the Device's current progress.
        /// </summary>
        private short mCurrentPercent;

        /// <summary>
        /// Defines whether the progress is visible.
        /// </summary>
        private bool mVisible;

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceProgressEventArgs"/> class.
        /// </summary>
        /// <param name="systemTag">System tag of the device of the device associated to this event.</param>
        /// <param name="title">Title to be displayed in the feedback dialog.</param>
        /// <param name="currentPercent">Current progress of the device.</param>
        /// <param name="visible">Flag to indicate whether this progress notification is visible.</param>
        public DeviceProgressEventArgs(string systemTag, string title, short currentPercent, bool visible)
        {
            mSystemTag = systemTag;
            mTitle = title;
            // The percentage is not range-checked; callers must keep it within whatever the
            // display expects.
            mCurrentPercent = currentPercent;
            mVisible = visible;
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
        /// Gets the title of the communication function.
        /// </summary>
        public string Title
        {
            get
            {
                return mTitle;
            }
        }

        /// <summary>
        /// Gets the current progress of the Device.
        /// </summary>
        public short CurrentPercent
        {
            get
            {
                return mCurrentPercent;
            }
        }

        /// <summary>
        /// Gets a value indicating whether the Device is visible.
        /// </summary>
        public bool Visible
        {
            get
            {
                return mVisible;
            }
        }
    }
}
