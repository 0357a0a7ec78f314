namespace Draviria.Integration.Commands
{
    using Syritia.ObjectStore;

    /// <summary>
    /// Represents the AddCommunication command.
    /// </summary>
    public class AddCommunicationCommand : CommandBase
    {
        /// <summary>
        /// Defines the configuration of the DTM.
        /// </summary>
        private IConfiguration mConfiguration;

        /// <summary>
        /// Defines the DTM configuration of the communication to be added.
        /// </summary>
        private IDeviceInformation mDeviceInformation;

        /// <summary>
        /// Initializes a new instance of the <see cref="AddCommunicationCommand"/> class.
        /// </summary>
        /// <param name="objectStore">The objectStore.</param>
        /// <param name="configuration">Defines the configuration of the DTM.</param>
        public AddCommunicationCommand(IObjectStore objectStore, IConfiguration configuration) : base(objectStore)
        {
            // The configuration is captured once here; DoExecute adds the communication to this
            // same instance, so the command must be built against the configuration that should
            // receive it.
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
                return "AddCommunication";
            }
        }

        #endregion

        /// <summary>
        /// Gets or sets the DTM configuration of the communication to be added.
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
        /// Performs the action represented by this operation.
        /// </summary>
        protected override void DoExecute()
        {
            // DeviceInformation must be assigned before execution; the value is passed through as
            // set, including null, with no check in this command.
            mConfiguration.AddCommunication(mDeviceInformation);
        }
    }
}
