/*
 * Moves one or more domain objects, picked out by clipboard descriptors, under a new parent
 * through one of that parent's composition properties. A constructor or the setters fill in the
 * target. DoExecute, the override run by CommandBase, checks these settings and, when they are
 * absent, resolves the composition property and the destination list from the parent. It then
 * moves each object in descriptor order. An object leaves its current place through its source
 * list's Move, or through the store's DomainObjectManager when the source is not a list.
 */
using System;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStore.Model;

using Syritia.ObjectStoreUI.Properties;
using System.Reflection;
using System.Collections.Generic;

namespace Syritia.ObjectStoreUI.StructureProvider
{
    public class MoveChildrenCommand : CommandBase
    {
        #region Attributes

        /// <summary>
        /// Descriptors of the objects to move; they are resolved to live objects through the
        /// clipboard manager only when the command executes.
        /// </summary>
        private ObjectDescriptor[] descriptors;
        /// <summary>
        /// Insert position in the destination list; a negative value passes the range check and is
        /// handed to every Move call unchanged.
        /// </summary>
        private int index;
        private IDomainObject newParent;
        private string newCompositionName;
        /// <summary>
        /// Composition property on the new parent; the list constructors leave it null, and
        /// DoExecute fills it from NewCompositionName and keeps it for later runs.
        /// </summary>
        private PropertyInfo newComposition;
        /// <summary>
        /// Target list; it stays null when the composition holds a single object rather than a
        /// list, which limits a run to one descriptor.
        /// </summary>
        private IDomainObjectList destinationList;

        #endregion

        #region Constructors

        public MoveChildrenCommand(IObjectStore objectStore) : base(objectStore)
        {
        }

        public MoveChildrenCommand(IObjectStore objectStore, ObjectDescriptor[] descriptors, IDomainObjectList destinationList, int index)
            : base(objectStore)
        {
            this.descriptors = descriptors;
            this.destinationList = destinationList;
            // The list carries its owner and property name, so the parent and composition name
            // come from it and the property itself is looked up later.
            this.newParent = destinationList.Context;
            this.newCompositionName = destinationList.Name;
            this.index = index;
        }

        public MoveChildrenCommand(IObjectStore objectStore, ObjectDescriptor descriptor, IDomainObject newParent, PropertyInfo newComposition)
            : base(objectStore)
        {
            this.descriptors = new ObjectDescriptor[] { descriptor };
            this.newParent = newParent;
            this.newComposition = newComposition;
            this.newCompositionName = newComposition.Name;
            // -1 marks no explicit position for the single-object case.
            this.index = -1;
        }

        /// <summary>
        /// The cast throws InvalidCastException unless the given list also implements
        /// IDomainObjectList.
        /// </summary>
        public MoveChildrenCommand(IObjectStore objectStore, ObjectDescriptor[] descriptors, IList<IDomainObject> destinationList, int index)
            : this(objectStore, descriptors, (IDomainObjectList)destinationList, index)
        {
        }

        #endregion

        #region Methods

        public override string CommandName
        {
            get { return Resources.MoveChildrenCommandName; }
        }

        public override string CommandDescription
        {
            get { return Resources.MoveChildrenCommandDescription; }
        }

        public ObjectDescriptor[] Descriptors
        {
            get { return descriptors; }
            set { descriptors = value; }
        }

        public IDomainObject NewParent
        {
            get { return newParent; }
            set { newParent = value; }
        }

        public string NewCompositionName
        {
            get { return newCompositionName; }
            set { newCompositionName = value; }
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
            if (newParent == null)
            {
                throw new InvalidOperationException("NewConsumer is null.");
            }
            if (string.IsNullOrEmpty(newCompositionName))
            {
                throw new InvalidOperationException("NewCompositionName is null or empty.");
            }

            if (newComposition == null)
            {
                // Looked up by name on the parent's interface type, so the name must match a
                // property declared there.
                newComposition = DomainObjectsHelper.GetProperty(newParent.InterfaceType, newCompositionName);
            }
            if ((newComposition == null) || (!DomainObjectsHelper.IsComposition(newComposition)))
            {
                throw new InvalidOperationException("NewCompositionName is not an association.");
            }

            if (destinationList == null)
            {
                destinationList = newComposition.GetValue(newParent, null) as IDomainObjectList;
            }
            // A non-list composition holds one child, so several descriptors cannot all move into
            // it.
            if ((destinationList == null) && (descriptors.Length > 1))
            {
                throw new InvalidOperationException("Descriptors has invalid length.");
            }
            // Index equal to Count is accepted and places the objects at the end; for example,
            // Count 3 allows 0 to 3 and rejects 4.
            if ((destinationList != null) && (index > destinationList.Count))
            {
                throw new InvalidOperationException("Index out of range.");
            }

            IClipboardManager clipboardManager = ObjectStore.ClipboardManager;
            // A local copy, so the Index property keeps its value after the run.
            int position = index;
            foreach (ObjectDescriptor descriptor in Descriptors)
            {
                IDomainObject obj = clipboardManager.GetObject(descriptor) as IDomainObject;
                if (obj == null)
                {
                    throw new InvalidOperationException("Descriptors contains invalid items.");
                }

                // The source side is found from the object's own parent property, read on
                // obj.Parent; it may be a list or a single-valued composition.
                PropertyInfo compositionProperty = DomainObjectsHelper.GetParentProperty(obj);
                IDomainObjectList list = compositionProperty.GetValue(obj.Parent, null) as IDomainObjectList;
                if (list != null)
                {
                    if (destinationList != null)
                    {
                        // A non-negative position is advanced after each move to keep the group's order.
                        list.Move(obj, destinationList, position);
                        // Example: a start of 2 with three descriptors moves them to positions 2,
                        // 3 and 4.
                        if (position >= 0)
                        {
                            position++;
                        }
                    }
                    else
                    {
                        // Single-valued destination: the object is placed through the composition
                        // property on newParent instead of at an index.
                        list.Move(obj, newParent, newComposition);
                    }
                }
                else
                {
                    if (destinationList != null)
                    {
                        // The source is not a list, so the store's DomainObjectManager does the
                        // move, using the same position rule as the list branch.
                        ObjectStore.DomainObjectManager.Move(obj, destinationList, position);
                        if (position >= 0)
                        {
                            position++;
                        }
                    }
                    else
                    {
                        ObjectStore.DomainObjectManager.Move(obj, newParent, newComposition);
                    }
                }
            }
        }

        #endregion
    }
}
