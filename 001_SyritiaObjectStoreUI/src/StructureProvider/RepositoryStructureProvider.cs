using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections.Generic;

using Syritia.ObjectStore;
using Syritia.ObjectStore.Model;

namespace Syritia.ObjectStoreUI.StructureProvider
{
    /// <summary>
    /// Represent a sample of a IStructureProvider.
    /// </summary>
    [Obsolete]
    public class RepositoryStructureProvider : StructureProvider<IObject>
    {

        #region Methods

        /// <summary>
        /// Gets the children from an object.
        /// </summary>
        public override IList<IObject> GetChildren(IObject nodeObj)
        {
            // Leaf objects return an empty array rather than null, so callers can always
            // enumerate.
            if (nodeObj == null)
            {
                throw new ArgumentNullException("nodeObj");
            }

            IComposite composite = nodeObj as IComposite;
            if (composite == null)
            {
                return new IObject[0];
            }

            return composite.Children;
        }

        /// <summary>
        /// Gets the display name.
        /// </summary>
        public override string GetDisplayName(IObject nodeObj)
        {
            if (nodeObj == null)
            {
                throw new ArgumentNullException("nodeObj");
            }

            IProperty prop = nodeObj as IProperty;
            // Only properties with both a value and a value type get the "name : type = value
            // unit" form; e.g. "Width : Double = 3 mm".
            if ((prop != null) && (prop.Value != null) && (prop.ValueType != null))
            {
                return string.Format("{0} : {1} = {2} {3}", prop.DisplayName, prop.ValueType.Name, prop.Value, prop.Unit);
            }

            return nodeObj.ToString();
        }


        /// <summary>
        /// Gets the editable display name.
        /// </summary>
        public override string GetEditableDisplayName(IObject nodeObj)
        {
            if (nodeObj == null)
            {
                throw new ArgumentNullException("nodeObj");
            }

            return nodeObj.ToString();
        }

        /// <summary>
        /// Sets the editable display name. And [re]Gets the display name.
        /// </summary>
        public override string SetDisplayName(IObject nodeObj, string value)
        {
            if (nodeObj == null)
            {
                throw new ArgumentNullException("nodeObj");
            }

            // A null name leaves the object unchanged but still returns the current display name.
            if (value != null)
            {
                DefaultNameAttribute.SetValue(nodeObj, value);
            }

            return GetDisplayName(nodeObj);
        }

        /// <summary>
        /// Check if the object has children.
        /// </summary>
        public override bool HasChildren(IObject nodeObj)
        {
            IComposite composite = nodeObj as IComposite;
            // Non-composites never report children.
            return (composite != null) && composite.HasChildren();
        }

        /// <summary>
        /// Check if the data can be moved inside the node.
        /// </summary>
        public override bool CanMove(IDataObject dataObject, IObject target, InsertMode mode)
        {
            /// The drop target can be a composite or the parent of the node
            IComposite destinationComposite;
            // AsChild drops into the target itself; sibling modes drop into the target's parent,
            // which is null for a root.
            if (mode == InsertMode.AsChild)
            {
                destinationComposite = target as IComposite;
            }
            else
            {
                destinationComposite = target.Parent;
            }

            if (destinationComposite != null)
            {
                /// Get the descriptors of selected items
                ObjectDescriptor[] descriptors = ObjectStore.ClipboardManager.GetDropData(dataObject);
                if (descriptors == null)
                {
                    return false;
                }
                // Each dragged object must be movable, or the whole drop is refused.
                foreach (ObjectDescriptor descriptor in descriptors)
                {
                    IObject obj = (IObject)(ObjectStore.ClipboardManager.GetObject(descriptor));
                    if (!destinationComposite.CanMove(obj, destinationComposite, -1, null))
                    {
                        return false;
                    }
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Check if the data can be copied inside the node.
        /// </summary>
        public override bool CanCopy(IDataObject dataObject, IObject target, InsertMode mode)
        {
            /// The drop target can be a composite or the parent of the node
            IComposite destinationComposite;
            if (mode == InsertMode.AsChild)
            {
                destinationComposite = target as IComposite;
            }
            else
            {
                destinationComposite = target.Parent;
            }

            if (destinationComposite != null)
            {
                /// Get the descriptors of selected items
                ObjectDescriptor[] descriptors = ObjectStore.ClipboardManager.GetDropData(dataObject);
                if (descriptors == null)
                {
                    return false;
                }
                // Copy checks only that the destination accepts each item's type, not the objects
                // themselves.
                foreach (ObjectDescriptor descriptor in descriptors)
                {
                    /// Ckeck if the dest can accept the item
                    if (!destinationComposite.CanAdd(descriptor.ObjectType, null))
                    {
                        return false;
                    }
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Check if the selected data can be linked inside the node.
        /// </summary>
        public override bool CanLink(IDataObject dataObject, IObject target, InsertMode mode)
        {
            return false;
        }

        /// <summary>
        /// Check if the object can be deleted.
        /// </summary>
        public override bool CanDelete(IObject nodeObj)
        {
            // Root objects have no parent and cannot be deleted.
            return (nodeObj != null) && (nodeObj.Parent != null) && nodeObj.Parent.CanRemove(nodeObj, null);
        }

        /// <summary>
        /// Check if the object can be renamed.
        /// </summary>
        public override bool CanRename(IObject nodeObj)
        {
            return true;
        }

        /// <summary>
        /// Move selected data inside the node.
        /// </summary>
        public override bool Move(IDataObject dataObject, IObject target, InsertMode mode)
        {
            if ((dataObject == null) || (target == null))
            {
                return false;
            }

            // Any failure is reported as false rather than thrown to the tree control.
            try
            {
                MoveCommand command = new MoveCommand(ObjectStore);
                command.Descriptors = ObjectStore.ClipboardManager.GetDropData(dataObject);
                /// The drop target is a composite
                if (mode == InsertMode.AsChild)
                {
                    // The cast throws for a non-composite target and is caught, yielding false.
                    command.Parent = (IComposite)target;
                    command.Index = -1;
                }
                /// The drop target is an node. So I get the parent of the node.
                else
                {
                    if (mode == InsertMode.AboveSibling)
                    {
                        command.Parent = target.Parent;
                        // IndexOf gives the target's position, so the moved items are placed before
                        // it.
                        command.Index = target.Parent.IndexOf(target);
                    }
                    else
                    {
                        command.Parent = target.Parent;
                        command.Index = target.Parent.IndexOf(target) + 1;
                    }
                }
                command.Execute();
                return true;

            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Copy selected data inside the node.
        /// </summary>
        public override bool Copy(IDataObject dataObject, IObject target, InsertMode mode)
        {
            if ((dataObject == null) || (target == null))
            {
                return false;
            }


            try
            {
                // Copies are created from the descriptors and inserted into the destination.
                AddCommand command = new AddCommand(ObjectStore);
                command.Descriptors = ObjectStore.ClipboardManager.GetDropData(dataObject);
                /// The drop target is a composite
                if (mode == InsertMode.AsChild)
                {
                    command.Parent = (IComposite)target;
                    command.Index = -1;
                }
                /// The drop target is an node. So I get the parent of the node.
                else
                {
                    if (mode == InsertMode.AboveSibling)
                    {
                        command.Parent = target.Parent;
                        // Above a sibling: insert at the target's own position, shifting it down.
                        command.Index = target.Parent.IndexOf(target);
                    }
                    else
                    {
                        command.Parent = target.Parent;
                        // Below a sibling: insert right after the target.
                        command.Index = target.Parent.IndexOf(target) + 1;
                    }
                }
                command.Execute();
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Delete an object.
        /// </summary>
        public override bool Delete(IObject nodeObj)
        {
            // Objects without a parent cannot be removed from the tree.
            if ((nodeObj == null) || (nodeObj.Parent == null))
            {
                return false;
            }

            try
            {
                RemoveCommand command = new RemoveCommand(ObjectStore);
                command.Object = nodeObj;
                command.Execute();

                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Link selected data inside the node.
        /// </summary>
        public override bool Link(IDataObject dataObject, IObject target, InsertMode mode)
        {
            return false;
        }

        /// <summary>
        /// Add event handlers to the node to support observer pattern.
        /// </summary>
        public override void NodeAdded(IObject nodeObj, PropertyChangedEventHandler propertyChangedEventHandler, ListChangedEventHandler listChangedEventHandler)
        {
            nodeObj.PropertyChanged += propertyChangedEventHandler;

            IComposite composite = nodeObj as IComposite;
            if (composite != null)
            {
                composite.ListChanged += listChangedEventHandler;
            }
        }

        /// <summary>
        /// Remove event handlers inside the node to support observer pattern.
        /// </summary>
        public override void NodeRemoved(IObject nodeObj, PropertyChangedEventHandler propertyChangedEventHandler, ListChangedEventHandler listChangedEventHandler)
        {
            nodeObj.PropertyChanged -= propertyChangedEventHandler;

            IComposite composite = nodeObj as IComposite;
            if (composite != null)
            {
                composite.ListChanged -= listChangedEventHandler;
            }
        }

        #endregion

        /// <summary>
        /// Insert an object in composite.
        /// </summary>
        [Obsolete]
        public class AddCommand : CommandBase
        {
            #region Attributes
            
            private ObjectDescriptor[] descriptors;
            private IComposite parent;
            private int index;

            #endregion

            #region Constructors

            /// <summary>
            /// Initializes a new instance of the <see cref="AddCommand"/> class.
            /// </summary>
            /// <param name="objectStore"></param>
            public AddCommand(IObjectStore objectStore) : base(objectStore)
            {
            }

            #endregion

            #region Methods

            public override string CommandName
            {
                get { return Syritia.ObjectStoreUI.Properties.Resources.AddCommandName; }
            }

            public override string CommandDescription
            {
                get { return Syritia.ObjectStoreUI.Properties.Resources.AddCommandDescription; }
            }

            /// <summary>
            /// Gets or sets the list of descriptors to copy or move.
            /// </summary>
            public ObjectDescriptor[] Descriptors
            {
                get { return descriptors; }
                set { descriptors = value; }
            }

            /// <summary>
            /// Gets or sets the composite to copy or move item to.
            /// </summary>
            public IComposite Parent
            {
                get { return parent; }
                set { parent = value; }
            }


            /// <summary>
            /// Gets or sets the index where the item will be inserted.
            /// </summary>
            public int Index
            {
                get { return index; }
                set { index = value; }
            }

            /// <summary>
            /// Execute the command.
            /// </summary>
            protected override void DoExecute()
            {
                if (parent == null)
                {
                    throw new InvalidOperationException("Parent is null.");
                }

                if (descriptors == null)
                {
                    throw new InvalidOperationException("Descriptors is null.");
                }

                // Index equal to Count means append; a negative index means Add.
                if (index > parent.Count)
                {
                    throw new InvalidOperationException("Index out of range.");
                }

                foreach (ObjectDescriptor descriptor in descriptors)
                {
                    /// Get the object to add.
                    IObject obj = (IObject)(ObjectStore.ClipboardManager.GetObject(descriptor, parent.Root));
                    if (obj == null)
                    {
                        throw new System.InvalidOperationException("Descriptors contains invalid items.");
                    }

                    if (index >= 0)
                    {
                        // Post-increment keeps the added items in their original order.
                        parent.Insert(index++, obj);
                    }
                    else
                    {
                        parent.Add(obj);
                    }
                }
            }

            #endregion

        }

        /// <summary>
        /// Move items in composite.
        /// </summary>
        [Obsolete]
        public class MoveCommand : CommandBase
        {
            #region Attributes
            
            private ObjectDescriptor[] descriptors;
            private IComposite parent;
            private int index;

            #endregion

            #region Constructors

            /// <summary>
            /// Initializes a new instance of the <see cref="MoveCommand"/> class.
            /// </summary>
            /// <param name="objectStore"></param>
            public MoveCommand(IObjectStore objectStore) : base(objectStore)
            {
            }

            #endregion

            #region Methods

            public override string CommandName
            {
                get { return Syritia.ObjectStoreUI.Properties.Resources.MoveCommandName; }
            }

            public override string CommandDescription
            {
                get { return Syritia.ObjectStoreUI.Properties.Resources.MoveCommandDescription; }
            }

            /// <summary>
            /// Gets or sets the list of descriptors to copy or move.
            /// </summary>
            public ObjectDescriptor[] Descriptors
            {
                get { return descriptors; }
                set { descriptors = value; }
            }

            /// <summary>
            /// Gets or sets the composite to copy or move item to.
            /// </summary>
            public IComposite Parent
            {
                get { return parent; }
                set { parent = value; }
            }

            /// <summary>
            /// Gets or sets the index where the item will be inserted.
            /// </summary>
            public int Index
            {
                get { return index; }
                set { index = value; }
            }


            /// <summary>
            /// Execute the command.
            /// </summary>
            protected override void DoExecute()
            {
                if (parent == null)
                {
                    throw new InvalidOperationException("Parent is null.");
                }

                if (descriptors == null)
                {
                    throw new InvalidOperationException("Descriptors is null.");
                }

                if (index > parent.Count)
                {
                    throw new InvalidOperationException("Index out of range.");
                }

                foreach (ObjectDescriptor descriptor in Descriptors)
                {
                    /// Get the object to move.
                    IObject obj = (IObject)(ObjectStore.ClipboardManager.GetObject(descriptor));
                    if (obj == null)
                    {
                        throw new System.InvalidOperationException("Descriptors contains invalid items.");
                    }

                    // Post-increment keeps the moved items consecutive in their original order.
                    if (index >= 0)
                    {
                        obj.Parent.Move(obj, Parent, index++);
                    }
                    else
                    {
                        // With no index, each object is moved to the current end of the
                        // destination.
                        obj.Parent.Move(obj, Parent, Parent.Count);
                    }

                }
            }

            #endregion
        }

        /// <summary>
        /// Remove an object.
        /// </summary>
        [Obsolete]
        public class RemoveCommand : CommandBase
        {
            #region Attributes
            
            private IObject obj;

            #endregion

            #region Constructors

            /// <summary>
            /// Initializes a new instance of the <see cref="RemoveCommand"/> class.
            /// </summary>
            /// <param name="objectStore"></param>
            public RemoveCommand(IObjectStore objectStore) : base(objectStore)
            {
            }

            #endregion

            public override string CommandName
            {
                get { return Syritia.ObjectStoreUI.Properties.Resources.RemoveCommandName; }
            }

            public override string CommandDescription
            {
                get { return Syritia.ObjectStoreUI.Properties.Resources.RemoveCommandDescription; }
            }

            /// <summary>
            /// Gets or sets the object to remove.
            /// </summary>
            public IObject Object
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
            /// Execute the command.
            /// </summary>
            protected override void DoExecute()
            {
                if (obj == null)
                {
                    throw new InvalidOperationException("Object is null.");
                }
                obj.Remove();
            }
        }
    }
}
