/*
 * Creates an empty user template collection domain object and links it both ways with the device
 * data given to the constructor. If the object store has no domain object manager, execution logs
 * an error and throws InvalidOperationException. If the device data is null, it does nothing.
 */
using System;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Draviria.IntegrationDomain;
using Draviria.Integration.Properties;

namespace Draviria.Integration.Commands
{
    /// <summary>
    /// ユーザテンプレートコレクションの新規作成命令
    /// </summary>
    public class CreateNewUserTemplateCollectionCommand : CommandBase
    {
        /// <summary>
        /// May be null, in which case DoExecute creates nothing.
        /// </summary>
        private IDeviceData parentData;    // 親

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="objectStore"></param>
        /// <param name="deviceData"></param>
        public CreateNewUserTemplateCollectionCommand(IObjectStore objectStore, IDeviceData deviceData)
            : base(objectStore)
        {
            this.parentData = deviceData;
        }

        /// <summary>
        /// 命令名
        /// </summary>
        public override string CommandName
        {
            get
            {
                return "CreateNewTemplateCollection";
            }
        }

        /// <summary>
        /// ユーザテンプレートコレクション作成
        /// </summary>
        protected override void DoExecute()
        {
            IDomainObjectManager manager = this.ObjectStore.DomainObjectManager;

            // The manager is checked before the parent, so a missing manager throws even when
            // parentData is null.
            if (manager == null)
            {
                string message = Messages.DomainObjectManagerIsNotAvailable;
                Tracing.TraceEventError(0, message);
                throw new InvalidOperationException(message);
            }

            if (this.parentData != null)
            {
                // Because of the 'as' cast, a null result or an object of another type leaves
                // collection null, and the command then finishes without linking anything or
                // reporting it.
                IUserTemplateStoreDataCollection collection = manager.CreateDomainObject(typeof(IUserTemplateStoreDataCollection)) as IUserTemplateStoreDataCollection;

                if (collection != null)
                {
                    // Both directions are set: the collection's Owner points to the device, and
                    // the device's UserTemplateDataCollection points to the collection.
                    collection.Owner = parentData;
                    parentData.UserTemplateDataCollection = collection;
                }
            }
        }
    }
}
