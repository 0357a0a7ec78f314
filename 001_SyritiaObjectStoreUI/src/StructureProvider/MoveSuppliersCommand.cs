/*
 * Moves the supplier ends of association links, picked out by clipboard descriptors, to a new
 * consumer through one of its association properties. Setup works like the child-moving command: a
 * list-based constructor, a single-link constructor or the setters. DoExecute checks these
 * settings, resolves the association property and the destination list, then handles each link in
 * order. When the link's current association is a list, that list's Move does the transfer.
 * Otherwise the old single reference is cleared and the supplier is inserted, added or assigned on
 * the new side directly.
 */
using System;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStore.Model;

using Syritia.ObjectStoreUI.Properties;
using System.Reflection;
using System.Collections.Generic;
using System.Collections;

namespace Syritia.ObjectStoreUI.StructureProvider
{
    public class MoveSuppliersCommand : CommandBase
    {
        #region Attributes

        /// <summary>
        /// Each descriptor must resolve to an IAssociationRoleObject, whose Consumer, Supplier and
        /// AssociationInfo describe the link's current association.
        /// </summary>
        private ObjectDescriptor[] descriptors;
        private IDomainObject newConsumer;
        private string newAssociationName;
        /// <summary>
        /// Insert position; this field is advanced in place, so after a run with a non-negative
        /// start, Index points just past the last supplier placed.
        /// </summary>
        private int index;
        /// <summary>
        /// Resolved from NewAssociationName on the first execution when null, and kept afterwards.
        /// </summary>
        private PropertyInfo newAssociation;
        private IDomainObjectList destinationList;

        #endregion

        #region Constructors

        public MoveSuppliersCommand(IObjectStore objectStore)
            : base(objectStore)
        {
        }

        public MoveSuppliersCommand(IObjectStore objectStore, ObjectDescriptor[] descriptors, IDomainObjectList destinationList, int index)
            : base(objectStore)
        {
            this.descriptors = descriptors;
            this.destinationList = destinationList;
            // The consumer and association name come from the list's owner and name.
            this.newConsumer = destinationList.Context;
            this.newAssociationName = destinationList.Name;
            this.index = index;
        }

        public MoveSuppliersCommand(IObjectStore objectStore, ObjectDescriptor descriptor, IDomainObject newConsumer, PropertyInfo newAssociation)
            : base(objectStore)
        {
            this.descriptors = new ObjectDescriptor[] { descriptor };
            this.newConsumer = newConsumer;
            this.newAssociation = newAssociation;
            this.newAssociationName = newAssociation.Name;
            // -1 means no position: a list destination then uses Add, or the list Move with -1,
            // and a single-valued one uses SetValue.
            this.index = -1;
        }

        public MoveSuppliersCommand(IObjectStore objectStore, ObjectDescriptor[] descriptors, IList<IDomainObject> destinationList, int index)
            :this(objectStore, descriptors, (IDomainObjectList)destinationList, index)
        {
        }

        #endregion

        #region Methods

        public override string CommandName
        {
            get { return Resources.MoveCommandName; }
        }

        public override string CommandDescription
        {
            get { return Resources.MoveCommandDescription; }
        }

        public ObjectDescriptor[] Descriptors
        {
            get { return descriptors; }
            set { descriptors = value; }
        }

        public IDomainObject NewConsumer
        {
            get { return newConsumer; }
            set { newConsumer = value; }
        }

        public string NewAssociationName
        {
            get { return newAssociationName; }
            set { newAssociationName = value; }
        }

        public int Index
        {
            get { return index; }
            set { index = value; }
        }

        protected override void DoExecute()
        {
            if (descriptors == null)
            {
                throw new InvalidOperationException("Descriptors is null.");
            }
            if (newConsumer == null)
            {
                throw new InvalidOperationException("NewConsumer is null.");
            }
            if (string.IsNullOrEmpty(newAssociationName))
            {
                throw new InvalidOperationException("NewAssociationName is null or empty.");
            }

            if (newAssociation == null)
            {
                newAssociation = DomainObjectsHelper.GetProperty(newConsumer.InterfaceType, newAssociationName);
            }
            // The property must be recognised as an association by DomainObjectsHelper; it is not
            // enough that it exists.
            if ((newAssociation == null)||(!DomainObjectsHelper.IsAssociation(newAssociation)))
            {
                throw new InvalidOperationException("NewAssociationName is not an association.");
            }

            if (destinationList == null)
            {
                destinationList = newAssociation.GetValue(newConsumer, null) as IDomainObjectList;
            }
            // A single-valued association holds one supplier, so only one descriptor can move into
            // it.
            if ((destinationList == null)&&(descriptors.Length > 1))
            {
                throw new InvalidOperationException("Descriptors has invalid length.");
            }
            // Example: with 2 suppliers in the destination, index 2 appends at the end and 3 is
            // rejected; negative values pass.
            if ((destinationList != null)&&(index > destinationList.Count))
            {
                throw new InvalidOperationException("Index out of range.");
            }

            IClipboardManager clipboardManager = ObjectStore.ClipboardManager;
            foreach (ObjectDescriptor descriptor in Descriptors)
            {
                IAssociationRoleObject obj = clipboardManager.GetObject(descriptor) as IAssociationRoleObject;
                if (obj == null)
                {
                    throw new InvalidOperationException("Descriptors contains invalid items.");
                }

                // Reads the link's current association on its consumer; a list result means a
                // many-valued association, and anything else leads to the single-valued branch.
                IDomainObjectList list = obj.AssociationInfo.GetValue(obj.Consumer, null) as IDomainObjectList;
                if (list != null)
                {
                    if (destinationList != null)
                    {
                        // It is the supplier object, not the link, that moves between the lists.
                        list.Move(obj.Supplier, destinationList, index);
                        if (index >= 0)
                        {
                            index++;
                        }
                    }
                    else
                    {
                        list.Move(obj.Supplier, newConsumer, newAssociation);
                    }
                }
                else
                {
                    if (destinationList != null)
                    {
                        // The old single reference is cleared before the supplier is placed, so
                        // the old consumer no longer points at it.
                        obj.AssociationInfo.SetValue(obj.Consumer, null, null);
                        if (index >= 0)
                        {
                            // The post-increment keeps descriptor order: a start of 1 with two
                            // links inserts at 1 and then at 2.
                            destinationList.Insert(index++, obj.Supplier);
                        }
                        else
                        {
                            destinationList.Add(obj.Supplier);
                        }
                    }
                    else
                    {
                        obj.AssociationInfo.SetValue(obj.Consumer, null, null);
                        // Single-valued on both sides: clear the old reference, then assign the
                        // supplier to the new consumer's property.
                        newAssociation.SetValue(newConsumer, obj.Supplier, null);
                    }
                }
            }
        }

        #endregion
    }
}
