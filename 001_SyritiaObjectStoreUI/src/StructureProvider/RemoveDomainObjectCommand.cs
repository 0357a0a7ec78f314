/*
 * Removes one domain object as a command: the Object property is set first, and execution then
 * hands the work to the object's own Remove.
 */
using System;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStore.Model;

using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.StructureProvider
{
    public class RemoveDomainObjectCommand : CommandBase
    {
        #region Attributes
        
        /// <summary>
        /// Set through Object; it stays null until assigned, which makes execution fail.
        /// </summary>
        private IDomainObject obj;

        #endregion

        #region Constructors

        public RemoveDomainObjectCommand(IObjectStore objectStore) : base(objectStore)
        {
        }

        #endregion

        #region Methods

        public override string CommandName
        {
            get { return Resources.RemoveDomainObjectCommand; }
        }

        public IDomainObject Object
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
        /// An unset Object stops the run here with InvalidOperationException instead of reaching
        /// Remove.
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
