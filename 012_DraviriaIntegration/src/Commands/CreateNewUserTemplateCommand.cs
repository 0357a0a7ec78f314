/*
 * Creates a new user template inside a given template folder when run as a command, and exposes
 * the created item through Template afterward. DoExecute builds the object through the object
 * store's domain object manager and links it to the folder. It then gives the template a numbered
 * display name, adds it to the folder's items, and registers it as a persisted property on the
 * folder owner's private data list. Template stays null if the folder is null or if the created
 * object is not an IUserTemplateStoreData.
 */
using System;

using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Draviria.Integration;
using Draviria.IntegrationDomain;
using Draviria.Integration.Properties;

namespace Draviria.Integration.Commands
{
    public class CreateNewUserTemplateCommand : CommandBase
    {
        IUserTemplateStoreDataCollection templateFolder = null;
        IUserTemplateStoreData templateData = null;

        public CreateNewUserTemplateCommand(IObjectStore objectStore, IUserTemplateStoreDataCollection collection) :
            base(objectStore)
        {
            this.templateFolder = collection;
        }

        public override string CommandName
        {
            get { return "CreateNewTemplate"; }
        }

        public IUserTemplateStoreData Template
        {
            get { return this.templateData; }
        }

        /// <summary>
        /// Traces an error and throws InvalidOperationException when the object store offers no
        /// domain object manager, before any template is created.
        /// </summary>
        protected override void DoExecute()
        {
            IDomainObjectManager domainObjectManager = this.ObjectStore.DomainObjectManager;
            if (null == domainObjectManager)
            {
                string mes = Messages.DomainObjectManagerIsNotAvailable;
                Tracing.TraceEventError(0, mes);
                throw new InvalidOperationException(mes);
            }

            if (templateFolder != null)
            {
                // TemplateデータをDomainObject定義から作成
                this.templateData = domainObjectManager.CreateDomainObject(typeof(IPersistPropertyData)) as IUserTemplateStoreData;
                if (this.templateData != null)
                {
                    // 作成したテンプレートデータに所有テンプレートフォルダを登録する
                    this.templateData.Owner = this.templateFolder;
                    // The suffix is taken from the folder's NextDefaultNumber and formatted into
                    // the DisplayNames.UserTemplateName pattern to build the display name.
                    this.templateData.SuffixNum = this.templateFolder.NextDefaultNumber;
                    this.templateData.DisplayName = String.Format(DisplayNames.UserTemplateName, this.templateData.SuffixNum);
                    this.templateFolder.Items.Add(this.templateData);

                    // 作成したテンプレートを DTMプロパティに登録する
                    IPersistPropertyData property = this.templateData as IPersistPropertyData;
                    property.Key = "String";
                    property.Value = "";
                    this.templateFolder.Owner.DtmPrivateDataPersist.Add(property);
                }
            }
        }
    }
}
