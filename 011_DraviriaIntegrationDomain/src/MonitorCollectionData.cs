/*
 * Groups monitor entries as a domain object: the entries live in a composition list named "Items",
 * and the display name comes from the localized resource strings. The class adds no persisted
 * fields of its own, so copying, serialization, reading and writing all leave the work to the base
 * object. The Create overloads let the object store build instances from an id, from a name with
 * arguments, or from an existing object.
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
    [Serializable()]
    public class MonitorCollectionData : DomainObject, IMonitorCollectionData
    {
        /// <summary>
        /// The composition name that the Items getter passes to CompositionList.
        /// </summary>
        private const string CompositionNameItems = "Items";
        #region Constructors
        public MonitorCollectionData()
        {
        }
        public MonitorCollectionData(AutomationRoot root, AutomationComposite container, Int32 id, string name, int index, Int16 switches, AutomationComposite parent)
            : base(root, container, id, name, index, switches, parent)
        {
        }
        public MonitorCollectionData(AutomationRoot root, string name, InitializeArgs args)
            : base(root, name, args)
        {
        }
        /// <summary>
        /// SetState has no fields of its own to copy, so the copy holds only what the base
        /// constructor copies.
        /// </summary>
        public MonitorCollectionData(MonitorCollectionData original, AutomationComposite parent, CopyArguments args)
            : base(original, parent, args)
        {
            SetState(original);
        }
        public MonitorCollectionData(MonitorCollectionData original)
            : base(original)
        {
            SetState(original);
        }
        public MonitorCollectionData(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
        #endregion
        #region Public Properties

		/// <summary>
		/// Read-only; every read goes through the resource lookup in Strings.Monitor, so the value
		/// follows Strings.Culture, or the current UI culture when that is not set.
		/// </summary>
		[DefaultName]
		[LocalizedDisplayName("DisplayName")]
		public virtual string DisplayName
        {
            get { return Draviria.IntegrationDomain.Properties.Strings.Monitor; }
		}

        [Composition]
        [Browsable(false)]
        public virtual IList<IMonitorData> Items
        {
            // Returns a new wrapper on each get; the monitor entries themselves are held through
            // the composition, not in this class.
            get { return new CompositionList<IMonitorData>(this, CompositionNameItems); }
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
            get { return typeof(IMonitorCollectionData); }
        }
        #endregion

        #region Clone
        public override AutomationObject Clone()
        {
            return new MonitorCollectionData(this);
        }
        #endregion

        #region SetState

        /// <summary>
        /// The base restores its part first; the typed overload that follows has nothing to copy.
        /// </summary>
        protected override void SetState(AutomationObject memento)
        {
            base.SetState(memento);
            SetState(memento as MonitorCollectionData);
        }
        private void SetState(MonitorCollectionData original)
        {
        }
        #endregion
        #region Factory
        public override AutomationObject Create(AutomationRoot root, AutomationComposite container, int instanceID, string name, int index, short switches, AutomationComposite parent)
        {
            return new MonitorCollectionData(root, container, instanceID, name, index, switches, parent);
        }
        /// <summary>
        /// The cast throws InvalidCastException when original is not a MonitorCollectionData.
        /// </summary>
        public override AutomationObject Create(AutomationObject original, AutomationComposite parent, CopyArguments args)
        {
            return new MonitorCollectionData((MonitorCollectionData)original, parent, args);
        }
        public override AutomationObject Create(AutomationRoot root, string name, InitializeArgs args)
        {
            return new MonitorCollectionData(root, name, args);
        }
        #endregion

        #region
        /// <summary>
        /// There is no data of its own to add, so serialization is left entirely to the base.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }
        #endregion

        #region
        /// <summary>
        /// OnReading and OnWriting only forward to the base, so the store reads and writes the same
        /// fields for this type as for the base object.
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
