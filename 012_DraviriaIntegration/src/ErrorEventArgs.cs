namespace Draviria.Integration
{
    using System;

    /// <summary>
    /// Specifies the DTM error message received from IDeviceCollection.CommunicationManager.
    /// </summary>
    public class ErrorEventArgs : EventArgs
    {
        /// <summary>
        /// Defines the Id of the upload/download function.
        /// </summary>
        private string mId;

        /// <summary>
        /// Defines the error message.
        /// </summary>
        private string mMessage;

        /// <summary>
        /// Initializes a new instance of the <see cref="ErrorEventArgs"/> class.
        /// </summary>
        /// <param name="id">Id of the device to Error.</param>
        /// <param name="message">String message from error.</param>
        public ErrorEventArgs(string id, string message)
        {
            // Both values are stored unchanged; either may be null.
            mId = id;
            mMessage = message;
        }

        /// <summary>
        /// Gets the Id of the communication function.
        /// </summary>
        public string Id
        {
            get
            {
                return mId;
            }
        }

        /// <summary>
        /// Gets the error message string of the communication function.
        /// </summary>
        public string Message
        {
            get
            {
                return mMessage;
            }
        }
    }
}
