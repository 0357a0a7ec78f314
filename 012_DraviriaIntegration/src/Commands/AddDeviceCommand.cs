namespace Draviria.Integration.Commands
{
    using Syritia.ObjectStore;

    /// <summary>
    /// Represents the AddDevice command.
    /// </summary>
    public class AddDeviceCommand : CommandBase
    {
        /// <summary>
        /// Defines the configuration of the DTM.
        /// </summary>
        private IConfiguration mConfiguration;

        /// <summary>
        /// Defines the DTM configuration of the device to be added.
        /// </summary>
        private IDeviceInformation mDeviceInformation;

        /// <summary>
        /// Defines the parent device of the device to be added.
        /// </summary>
        private IDevice mParentDevice;

        /// <summary>
        /// Defines the parent channel of the device to be added.
        /// </summary>
        private IChannel mParentChannel;

        /// <summary>
        /// Initializes a new instance of the <see cref="AddDeviceCommand"/> class.
        /// </summary>
        /// <param name="objectStore">The objectStore.</param>
        /// <param name="configuration">Defines the configuration of the DTM.</param>
        public AddDeviceCommand(IObjectStore objectStore, IConfiguration configuration) : base(objectStore)
        {
            // The configuration is fixed at construction; only the device information and parent
            // placement are supplied later through properties.
            mConfiguration = configuration;
        }

        #region Overrides of OperationBase

        /// <summary>
        /// Gets the name of the command.
        /// </summary>
        public override string CommandName
        {
            get
            {
                return "AddDevice";
            }
        }

        #endregion

        /// <summary>
        /// Gets or sets the DTM configuration of the device to be added.
        /// </summary>
        public IDeviceInformation DeviceInformation
        {
            get
            {
                return mDeviceInformation;
            }
            set
            {
                mDeviceInformation = value;
            }
        }

        /// <summary>
        /// Gets or sets the parent device of the device to be added.
        /// </summary>
        public IDevice ParentDevice
        {
            get
            {
                return mParentDevice;
            }
            set
            {
                mParentDevice = value;
            }
        }

        /// <summary>
        /// Gets or sets the parent channel of the device to be added.
        /// </summary>
        public IChannel ParentChannel
        {
            get
            {
                return mParentChannel;
            }
            set
            {
                mParentChannel = value;
            }
        }

        /// <summary>
        /// Performs the action represented by this operation.
        /// </summary>
        protected override void DoExecute()
        {
            // All three values are passed as they stand at execution time, so DeviceInformation,
            // ParentDevice and ParentChannel must be set before the command runs; no null check is
            // made here.
            mConfiguration.AddDevice(mDeviceInformation, mParentDevice, mParentChannel);
        }
    }
}
