using System;
using System.Collections.Generic;
using System.Reflection;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.StructureProvider
{
    /// <summary>
    /// Links objects as suppliers of a consumer's association: each dropped object (or the supplier of a dropped
    /// role object) is inserted into the association list, or set as the single association.
    /// </summary>
    public class AddSuppliersCommand : CommandBase
    {
        private ObjectDescriptor[] descriptors;
        private IDomainObject consumer;
        private string associationName;
        private int index;
        private PropertyInfo association;
        private IDomainObjectList destinationList;

        public AddSuppliersCommand(IObjectStore objectStore)
            : base(objectStore)
        {
        }

        public AddSuppliersCommand(IObjectStore objectStore, ObjectDescriptor[] descriptors, IDomainObjectList destinationList, int index)
            : base(objectStore)
        {
            this.descriptors = descriptors;
            this.destinationList = destinationList;
            this.consumer = destinationList.Context;
            this.associationName = destinationList.Name;
            this.index = index;
        }

        public AddSuppliersCommand(IObjectStore objectStore, ObjectDescriptor[] descriptors, IList<IDomainObject> destinationList, int index)
            : this(objectStore, descriptors, (IDomainObjectList)destinationList, index)
        {
        }

        public AddSuppliersCommand(IObjectStore objectStore, ObjectDescriptor descriptor, IDomainObject consumer, PropertyInfo association)
            : base(objectStore)
        {
            this.descriptors = new ObjectDescriptor[] { descriptor };
            this.consumer = consumer;
            this.association = association;
            this.associationName = association.Name;
            this.index = -1;
        }

        public override string CommandName
        {
            get { return Resources.AddSuppliersCommandName; }
        }

        public override string CommandDescription
        {
            get { return Resources.AddSuppliersCommandDescription; }
        }

        public ObjectDescriptor[] Descriptors
        {
            get { return descriptors; }
            set { descriptors = value; }
        }

        public IDomainObject Consumer
        {
            get { return consumer; }
            set { consumer = value; }
        }

        public string AssociationName
        {
            get { return associationName; }
            set { associationName = value; }
        }

        public int Index
        {
            get { return index; }
            set { index = value; }
        }

        protected override void DoExecute()
        {
            if (descriptors == null)
                throw new InvalidOperationException("Descriptors is null.");
            if (consumer == null)
                throw new InvalidOperationException("Consumer is null.");
            if (string.IsNullOrEmpty(associationName))
                throw new InvalidOperationException("AssociationName is null or empty.");
            if (association == null)
                association = DomainObjectsHelper.GetProperty(consumer.InterfaceType, associationName);
            if (association == null || !DomainObjectsHelper.IsAssociation(association))
                throw new InvalidOperationException("AssociationName is not an association.");
            if (destinationList == null)
                destinationList = association.GetValue(consumer, null) as IDomainObjectList;
            if (destinationList == null && descriptors.Length > 1)
                throw new InvalidOperationException("Descriptors has invalid length.");
            if (destinationList != null && index > destinationList.Count)
                throw new InvalidOperationException("Index out of range.");

            IClipboardManager clipboardManager = ObjectStore.ClipboardManager;
            foreach (ObjectDescriptor descriptor in descriptors)
            {
                // A dropped role object links its supplier.
                object obj = clipboardManager.GetObject(descriptor);
                IDomainObject supplier = obj as IDomainObject;
                IAssociationRoleObject role = obj as IAssociationRoleObject;
                if (supplier == null && role != null)
                    supplier = role.Supplier;
                if (supplier == null)
                    throw new InvalidOperationException("Descriptors contains invalid items.");

                if (destinationList == null)
                    association.SetValue(consumer, supplier, null);
                else if (index >= 0)
                    destinationList.Insert(index++, supplier);
                else
                    destinationList.Add(supplier);
            }
        }
    }
}
