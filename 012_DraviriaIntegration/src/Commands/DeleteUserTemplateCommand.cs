namespace Draviria.Integration.Commands
{
    using Syritia.ObjectStore;
    using Draviria.IntegrationDomain;

    /// <summary>
    /// Represents the DeleteUserTemplate command.
    /// </summary>
    public class DeleteUserTemplateCommand : CommandBase
    {
        /// <summary>
        /// Defines the template folder which to be added.
        /// </summary>
        private IUserTemplateStoreDataCollection templateFolder;

        /// <summary>
        /// Defines the collection to be added.
        /// </summary>
        private IUserTemplateStoreData templateData;

        /// <summary>
        /// Initializes a new instance of the <see cref="DeleteUserTemplateCommand"/> class.
        /// </summary>
        /// <param name="objectStore">The objectStore.</param>
        /// <param name="collection">Root folder of the user template store</param>
        public DeleteUserTemplateCommand(IObjectStore objectStore, IUserTemplateStoreDataCollection collection)
            : base(objectStore)
        {
            templateFolder = collection;
        }

        #region Overrides of OperationBase

        /// <summary>
        /// Gets the name of the command.
        /// </summary>
        public override string CommandName
        {
            get
            {
                return "DeleteUserTemplate";
            }
        }

        #endregion

        /// <summary>
        /// Sets the UserTemplate container to be deleted.
        /// </summary>
        public IUserTemplateStoreData Template
        {
            set
            {
                this.templateData = value;
            }
        }

        /// <summary>
        /// Performs the action represented by this operation.
        /// </summary>
        protected override void DoExecute()
        {
            // Without a folder the command is a no-op even if a template was set.
            if (this.templateFolder != null)
            {
                // Remove private data from DtmPrivateDataPersist
                var target = this.templateData as IPersistPropertyData;
                // Private persisted data is removed before the template item; templateData need
                // not implement IPersistPropertyData, in which case null is passed here.
                this.templateFolder.Owner.DtmPrivateDataPersist.Remove(target);

                // Remove templateData
                this.templateFolder.Items.Remove(templateData);
            }
        }
    }
}
