/*
 * Removes one association link as a command: the Association property is set first, and execution
 * then hands the work to the link's own Remove.
 */
using System;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStore.Model;

using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.StructureProvider
{
    public class RemoveAssociationCommand : CommandBase
    {
        #region Attributes

        /// <summary>
        /// Set through Association; it stays null until assigned, which makes execution fail.
        /// </summary>
        private IAssociationRoleObject obj;

        #endregion

        #region Constructors

        public RemoveAssociationCommand(IObjectStore objectStore) : base(objectStore)
        {
        }

        #endregion

        #region Methods

        public override string CommandName
        {
            get { return Resources.RemoveAssociationCommand; }
        }

        public IAssociationRoleObject Association
        {
            get
            {
                return obj;
            }
            set
            {
                obj = value;
            }
        }

        /// <summary>
        /// An unset Association stops the run here with InvalidOperationException instead of
        /// reaching Remove.
        /// </summary>
        protected override void DoExecute()
        {
            if (obj == null)
            {
                throw new InvalidOperationException("Object is null.");
            }
            obj.Remove();
        }

        #endregion
    }
}
