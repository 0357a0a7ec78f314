namespace Draviria.Integration
{
    using System;

    /// <summary>
    /// Specifies the DTM ActiveX Control message received from <see cref="IConfiguration.ReceiveDtmMessage"/> from
    /// <see cref="IDtmProperty.SendDtmMessage"/> or <see cref="IConfiguration.SendDtmMessage"/> of the ActiveX Control
    /// side.
    /// </summary>
    public class DtmActiveXControlEventArgs : EventArgs
    {
        /// <summary>
        /// Defines the InvokeID of the invokable method.
        /// </summary>
        private string mInvokeID;

        /// <summary>
        /// Initializes a new instance of the <see cref="DtmActiveXControlEventArgs"/> class.
        /// </summary>
        /// <param name="invokeID">Id to be active.</param>
        public DtmActiveXControlEventArgs(string invokeID)
        {
            // The invoke ID is kept as given, with no validation.
            mInvokeID = invokeID;
        }

        /// <summary>
        /// Gets InvokeID: the invokable method ID.
        /// </summary>
        public string InvokeID
        {
            get
            {
                return mInvokeID;
            }
        }
    }
}
