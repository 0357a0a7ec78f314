namespace Draviria.Integration.Commands
{
    using Syritia.ObjectStore;
    using Draviria.IntegrationDomain;

    /// <summary>
    /// Represents the DeleteProgram command.
    /// </summary>
    public class DeleteProgramCommand : CommandBase
    {
        /// <summary>
        /// Defines the DeviceData for finding ProgramCollectionData.
        /// </summary>
        private IDeviceData mDeviceData;

        /// <summary>
        /// Defines the ProgramData to be deleted.
        /// </summary>
        private IProgramData mProgramData;

        /// <summary>
        /// Initializes a new instance of the <see cref="DeleteProgramCommand"/> class.
        /// </summary>
        /// <param name="objectStore">The objectStore.</param>
        public DeleteProgramCommand(IObjectStore objectStore) : base(objectStore)
        {
        }

        #region Overrides of OperationBase

        /// <summary>
        /// Gets the name of the command.
        /// </summary>
        public override string CommandName
        {
            get
            {
                return "DeleteProgram";
            }
        }

        #endregion

        /// <summary>
        /// Gets or sets the DeviceData for finding ProgramCollectionData.
        /// </summary>
        public IDeviceData DeviceData
        {
            get
            {
                return mDeviceData;
            }
            set
            {
                mDeviceData = value;
            }
        }
        
        /// <summary>
        /// Gets or sets the ProgramData to be deleted.
        /// </summary>
        public IProgramData DeleteProgramData
        {
            get
            {
                return mProgramData;
            }
            set
            {
                mProgramData = value;
            }
        }

        /// <summary>
        /// Performs the action represented by this operation.
        /// </summary>
        protected override void DoExecute()
        {
            // If either property is unset the command does nothing rather than failing.
            if ((mDeviceData != null) && (mProgramData != null))
            {
                foreach (IProgramCollectionData programCollectionData in mDeviceData.ProgramCollection)
                {
                    // The program is removed from every collection of the device, not just the
                    // first one that holds it; collections that do not contain it are left
                    // unchanged.
                    programCollectionData.Items.Remove(mProgramData);
                }
            }
        }
    }
}
