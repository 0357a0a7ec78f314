/*
 * Holds a device's user template entries. The entries are kept in an in-memory List rather than a
 * CompositionList, and an Owner reference can be attached from outside. NextDefaultNumber derives
 * the next default suffix from the last entry in that list. Neither the list nor the owner takes
 * part in SetState, GetObjectData, OnReading or OnWriting, so copies and restored instances start
 * with an empty list and no owner.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.Serialization;
using System.Diagnostics.CodeAnalysis;

using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStore.QueryObjects;
using Syritia.Internal.ObjectStore.Data;
using Syritia.Internal.ObjectStore.Data.Xml;
using Syritia.Internal.ObjectStore.Media;
using Syritia.Internal.ObjectStore.Model;
using Syritia.Internal.ObjectStore.Model.Design;
using Syritia.Internal.ObjectStore.DomainObjects;
using Syritia.Internal.ObjectStore.QueryObjects;

namespace Draviria.IntegrationDomain
{
    internal class UserTemplateStoreDataCollection : DomainObject, IUserTemplateStoreDataCollection
    {
        private const string CompositionNameItems = "Items";
        /// <summary>
        /// Assigned from outside through Owner; it is not persisted and not copied.
        /// </summary>
        private IDeviceData mOwner;
        #region Constructors
        public UserTemplateStoreDataCollection()
        {
        }
        public UserTemplateStoreDataCollection(AutomationRoot root, AutomationComposite container, Int32 id, string name, int index, Int16 switches, AutomationComposite parent)
            : base(root, container, id, name, index, switches, parent)
        {
        }
        public UserTemplateStoreDataCollection(AutomationRoot root, string name, InitializeArgs args)
            : base(root, name, args)
        {
        }
        /// <summary>
        /// The typed SetState is empty, so a copy starts with its own new empty list and no owner.
        /// </summary>
        public UserTemplateStoreDataCollection(UserTemplateStoreDataCollection original, AutomationComposite parent, CopyArguments args)
            : base(original, parent, args)
        {
            SetState(original);
        }
        public UserTemplateStoreDataCollection(UserTemplateStoreDataCollection original)
            : base(original)
        {
            SetState(original);
        }
        public UserTemplateStoreDataCollection(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
        #endregion
        #region Public Properties
        [Browsable(false)]
        public virtual IDeviceData Owner
        {
            get { return this.mOwner; }
            set { this.mOwner = value; }
        }

        /// <summary>
        /// Each read looks up Strings.UserTemplate, so the value follows Strings.Culture or the
        /// current UI culture.
        /// </summary>
        [DefaultName]
        [LocalizedDisplayName("DisplayName")]
        public virtual string DisplayName
        {
            get { return Draviria.IntegrationDomain.Properties.Strings.UserTemplate; }
        }

        /// <summary>
        /// Returns the same List instance on every get, so callers who add or remove entries change
        /// this collection directly. The order of entries matters for NextDefaultNumber.
        /// </summary>
        [Composition]
        [Browsable(false)]
        public virtual IList<IUserTemplateStoreData> Items
        {
            get { return this.templates; }
        }
        /// <summary>
        /// Created fresh for each instance by the field initializer, including instances built by
        /// the copy and deserialization constructors.
        /// </summary>
        IList<IUserTemplateStoreData> templates = new List<IUserTemplateStoreData>();

        /// <summary>
        /// Returns 1 when the list is empty; otherwise it returns the SuffixNum of the last entry
        /// plus 1. Only the last entry is looked at, not the largest suffix. Example: suffixes 1,
        /// 5, 2 in that order give 3, and a list whose last suffix is 4 gives 5.
        /// </summary>
        [Browsable(false)]
        public virtual int NextDefaultNumber
        {
            get
            {
                int result = 1; // no item exists
                if (this.templates.Count > 0)
                {
                    result = this.templates[this.templates.Count - 1].SuffixNum + 1; // Suffix increment
                }
                return result;
            }
        }
        #endregion
        #region Common
        [Browsable(false)]
        public override string Name
        {
            get { return base.Name; }
            set { base.Name = value; }
        }

        [TypeConverter(typeof(SystemPathConverter))]
        [Browsable(false)]
        public string[] SystemPath
        {
            get { return base.SystemPath; }
        }
        [Browsable(false)]
        public override Type InterfaceType
        {
            get { return typeof(IUserTemplateStoreDataCollection); }
        }
        #endregion

        #region Clone
        public override AutomationObject Clone()
        {
            return new UserTemplateStoreDataCollection(this);
        }
        #endregion

        #region SetState

        /// <summary>
        /// The base restores its part first; the typed overload that follows copies nothing.
        /// </summary>
        protected override void SetState(AutomationObject memento)
        {
            base.SetState(memento);
            SetState(memento as UserTemplateStoreDataCollection);
        }
        private void SetState(UserTemplateStoreDataCollection original)
        {
        }
        #endregion
        #region Factory
        public override AutomationObject Create(AutomationRoot root, AutomationComposite container, int instanceID, string name, int index, short switches, AutomationComposite parent)
        {
            return new UserTemplateStoreDataCollection(root, container, instanceID, name, index, switches, parent);
        }
        /// <summary>
        /// The cast throws InvalidCastException when original is not a
        /// UserTemplateStoreDataCollection.
        /// </summary>
        public override AutomationObject Create(AutomationObject original, AutomationComposite parent, CopyArguments args)
        {
            return new UserTemplateStoreDataCollection((UserTemplateStoreDataCollection)original, parent, args);
        }
        public override AutomationObject Create(AutomationRoot root, string name, InitializeArgs args)
        {
            return new UserTemplateStoreDataCollection(root, name, args);
        }
        #endregion

        #region
        /// <summary>
        /// Serialization adds nothing beyond what the base writes, so the template list and the
        /// owner are not saved.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }
        #endregion

        #region
        /// <summary>
        /// OnReading and OnWriting only forward to the base, so the template list is neither stored
        /// nor restored by the object store.
        /// </summary>
        protected override void OnReading(IFieldReader reader)
        {
            base.OnReading(reader);
        }

        protected override void OnWriting(IFieldWriter writer)
        {
            base.OnWriting(writer);
        }
        #endregion
    }
}
