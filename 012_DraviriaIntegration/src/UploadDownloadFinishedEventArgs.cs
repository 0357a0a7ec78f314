namespace Draviria.Integration
{
    using System;

    /// <summary>
    /// Specifies the DTM notification message received from IDeviceCollection.DeviceStatusUpdated.
    /// </summary>
    public class UploadDownloadFinishedEventArgs : EventArgs
    {
        /// <summary>
        /// Defines the Id of the upload/download function.
        /// </summary>
        private string mId;

        /// <summary>
        /// Defines whether communication succeeds or not.
        /// </summary>
        private bool mSuccess;

        /// <summary>
        /// Initializes a new instance of the <see cref="UploadDownloadFinishedEventArgs"/> class.
        /// </summary>
        /// <param name="id">Id from upload/download process.</param>
        /// <param name="message">Message result from upload/download process.</param>
        public UploadDownloadFinishedEventArgs(string id, string message)
        {
            mId = id;
            // Only the exact text "True" counts as success; bool.ToString gives that
            // capitalisation, so "true" or "TRUE" yield false.
            if (message == true.ToString())
            {
                mSuccess = true;
            }
            else
            {
                mSuccess = false;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="UploadDownloadFinishedEventArgs"/> class.
        /// </summary>
        /// <param name="id">Id from upload/download process.</param>
        /// <param name="success">Flag to indicate whether upload/download is done or still running.</param>
        public UploadDownloadFinishedEventArgs(string id, bool success)
        {
            mId = id;
            // The flag is taken directly, with no string parsing.
            mSuccess = success;
        }

        /// <summary>
        /// Gets the Id of the upload/download function.
        /// </summary>
        public string Id
        {
            get
            {
                return mId;
            }
        }

        /// <summary>
        /// Gets the Success flag of the communication function.
        /// </summary>
        public bool Success
        {
            get
            {
                return mSuccess;
            }
        }
    }
}
