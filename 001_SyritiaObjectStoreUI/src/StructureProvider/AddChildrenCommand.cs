using System;
using System.Collections.Generic;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStore.Model;
using System.Reflection;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.StructureProvider
{
    /// <summary>
    /// the command for copying of clipboard items to an composition.
    /// </summary>
    public class AddChildrenCommand : CommandBase
    {
        #region Fields
        private ObjectDescriptor[] descriptors;
        private IDomainObject parent;
        private string compositionName;
        /// <summary>
        /// Any negative value appends. Zero up to the list's Count inserts at that position.
        /// </summary>
        private int index;

        /// <summary>
        /// Set only by the PropertyInfo constructor. Otherwise it is looked up from CompositionName
        /// on first execution.
        /// </summary>
        private PropertyInfo composition;
        /// <summary>
        /// Null means the composition holds a single object, which is then assigned through the
        /// property.
        /// </summary>
        private IDomainObjectList compositionList;
        #endregion Fields


        #region Properties
        /// <summary>
        /// Gets the name of the command.
        /// </summary>
        /// <value>The name of the command.</value>
        public override string CommandName
        {
            get { return Resources.CopyCommandName; }
        }

        /// <summary>
        /// Gets the description of the command.
        /// </summary>
        /// <value>The description of the command.</value>
        public override string CommandDescription
        {
            get { return Resources.CopyCommandDescription; }
        }

        /// <summary>
        /// Gets or sets the object which is the context of the composition.
        /// </summary>
        /// <value>The parent object.</value>
        public IDomainObject Parent
        {
            get { return parent; }
            set { parent = value; }
        }

        /// <summary>
        /// Gets or sets the name of the composition.
        /// </summary>
        /// <value>The name of the composition.</value>
        public string CompositionName
        {
            get { return compositionName; }
            set { compositionName = value; }
        }

        /// <summary>
        /// Gets or sets the current index of the <see cref="IDomainObjectList"/> semantic.
        /// If set to -1 it appends childs.
        /// </summary>
        /// <value>The composition index.</value>
        public int Index
        {
            get { return index; }
            set { index = value; }
        }

        /// <summary>
        /// Gets or sets the descriptor collection to be pasted.
        /// </summary>
        /// <value>The descriptor collection.</value>
        public ObjectDescriptor[] Descriptors
        {
            get { return descriptors; }
            set { descriptors = value; }
        }
        #endregion Properties

        #region Ctors
        /// <summary>
        /// Initializes a new instance of the <see cref="AddChildrenCommand"/> class.
        /// </summary>
        /// <param name="objectStore">The objectStore.</param>
        public AddChildrenCommand(IObjectStore objectStore)
            : base(objectStore)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="AddChildrenCommand"/> class.
        /// </summary>
        /// <param name="objectStore">The object store.</param>
        /// <param name="descriptors">The descriptors.</param>
        /// <param name="compositionList">The composition list.</param>
        /// <param name="index">The index.</param>
        public AddChildrenCommand(IObjectStore objectStore, ObjectDescriptor[] descriptors, IList<IDomainObject> compositionList, int index)
            : this(objectStore, descriptors, (IDomainObjectList)compositionList, index)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="AddChildrenCommand"/> class.
        /// </summary>
        /// <param name="objectStore">The object store.</param>
        /// <param name="descriptors">The descriptors.</param>
        /// <param name="compositionList">The composition list.</param>
        /// <param name="index">The index.</param>
        public AddChildrenCommand(IObjectStore objectStore, ObjectDescriptor[] descriptors, IDomainObjectList compositionList, int index)
            : base(objectStore)
        {
            this.descriptors = descriptors;
            this.compositionList = compositionList;
            // Parent and composition name come from the list. A list without a Context makes
            // DoExecute throw.
            this.parent = compositionList.Context;
            this.compositionName = compositionList.Name;
            this.index = index;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="AddChildrenCommand"/> class.
        /// </summary>
        /// <param name="objectStore">The objectStore.</param>
        /// <param name="descriptor">The descriptor.</param>
        /// <param name="parent">The parent.</param>
        /// <param name="composition">The composition.</param>
        public AddChildrenCommand(IObjectStore objectStore, ObjectDescriptor descriptor, IDomainObject parent, PropertyInfo composition)
            : base(objectStore)
        {
            // Single-descriptor form. Index -1 makes a list-valued composition append the object.
            this.descriptors = new ObjectDescriptor[] { descriptor };
            this.parent = parent;
            this.compositionName = composition.Name;
            this.composition = composition;
            this.index = -1;
        }
        #endregion Ctors

        #region Execution logic
        /// <summary>
        /// Does perform command execution.
        /// </summary>
        protected override void DoExecute()
        {
            if (this.descriptors == null)
                throw new InvalidOperationException("Descriptors is null.");
            if (this.parent == null)
                throw new InvalidOperationException("Parent is null.");
            if (string.IsNullOrEmpty(this.compositionName))
                throw new InvalidOperationException("CompositionName is null or empty.");

            // The property has to be resolved before its list can be read from the parent.
            if (this.composition == null)
                this.composition = DomainObjectsHelper.GetProperty(this.parent.InterfaceType, this.compositionName);
            if (this.composition == null)
                throw new InvalidOperationException("CompositionName is invalid");

            if (this.compositionList == null)
                this.compositionList = composition.GetValue(parent, null) as IDomainObjectList;
            // A single-valued composition takes one object, since each assignment would replace
            // the last. An empty Descriptors array passes and changes nothing.
            if (this.compositionList == null && this.descriptors.Length > 1)
                throw new InvalidOperationException("Descriptors has invalid length.");
            // Equal to Count is allowed and inserts at the end.
            if (this.compositionList != null && this.index > this.compositionList.Count)
                throw new InvalidOperationException("Index out of range.");

            IClipboardManager clipBoardManager = this.ObjectStore.ClipboardManager;
            foreach (ObjectDescriptor   descriptor in this.Descriptors)
            {
                // Descriptors are resolved against the root of the parent's object tree. An
                // association role contributes its Supplier.
                object descriptedObj = clipBoardManager.GetObject(descriptor, DomainObjectsHelper.GetRoot(parent));
                IDomainObject objToAdd = descriptedObj as IDomainObject;
                if (objToAdd == null) {
                    IAssociationRoleObject role = descriptedObj as IAssociationRoleObject;
                    if ( role != null) {
                        objToAdd = role.Supplier;
                    }
                }
                // Objects added for earlier descriptors remain in the composition when this
                // throws.
                if (objToAdd == null)
                    throw new InvalidOperationException("Descriptors contains invalid items.");

                if (this.compositionList != null)
                {
                    if (this.index >= 0)
                        this.compositionList.Insert(this.index++, objToAdd);
                    else
                        this.compositionList.Add(objToAdd);
                }
                else
                    this.composition.SetValue(this.parent, objToAdd, null);
            }
        }
        #endregion Execution logic
    }
}
