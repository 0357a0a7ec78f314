/*
 * Represents a parameter list as a domain object with no fields and no compositions of its own.
 * Its only visible data is a localized display name read from the Parameter resource string. Its
 * copy constructors do not call a SetState of their own, so construction, copying, serialization,
 * reading and writing all fall to the base object. The Create overloads let the object store build
 * instances from an id, from a name with arguments, or from an existing object.
 */
using System;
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
    public class ParameterListData : DomainObject, IParameterListData
    {
        #region Constructors
        public ParameterListData()
        {
        }
        public ParameterListData(AutomationRoot root, AutomationComposite container, Int32 id, string name, int index, Int16 switches, AutomationComposite parent)
            : base(root, container, id, name, index, switches, parent)
        {
        }
        public ParameterListData(AutomationRoot root, string name, InitializeArgs args)
            : base(root, name, args)
        {
        }
        /// <summary>
        /// Both copy constructors rely entirely on the base to copy state.
        /// </summary>
        public ParameterListData(ParameterListData original, AutomationComposite parent, CopyArguments args)
            : base(original, parent, args)
        {
        }
        public ParameterListData(ParameterListData original)
            : base(original)
        {
        }
        public ParameterListData(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
        #endregion
        #region Public Properties

		/// <summary>
		/// Not virtual, unlike the display names of the sibling collections; each read looks up
		/// Strings.Parameter, so the value follows Strings.Culture or the current UI culture.
		/// </summary>
		[DefaultName]
		[LocalizedDisplayName("DisplayName")]
        public string DisplayName
        {
            get { return Draviria.IntegrationDomain.Properties.Strings.Parameter; }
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
        /// <summary>
        /// Reports IParameterListData as this object's interface type.
        /// </summary>
        [Browsable(false)]
        public override Type InterfaceType
        {
            get { return typeof(IParameterListData); }
        }
        #endregion

        #region Clone
        public override AutomationObject Clone()
        {
            return new ParameterListData(this);
        }
        #endregion

        #region SetState

        /// <summary>
        /// Only the base state is restored; this type has no typed overload.
        /// </summary>
        protected override void SetState(AutomationObject memento)
        {
            base.SetState(memento);
        }
        #endregion
        #region Factory
        public override AutomationObject Create(AutomationRoot root, AutomationComposite container, int instanceID, string name, int index, short switches, AutomationComposite parent)
        {
            return new ParameterListData(root, container, instanceID, name, index, switches, parent);
        }
        /// <summary>
        /// The cast throws InvalidCastException when original is not a ParameterListData.
        /// </summary>
        public override AutomationObject Create(AutomationObject original, AutomationComposite parent, CopyArguments args)
        {
            return new ParameterListData((ParameterListData)original, parent, args);
        }
        public override AutomationObject Create(AutomationRoot root, string name, InitializeArgs args)
        {
            return new ParameterListData(root, name, args);
        }
        #endregion

        #region
        /// <summary>
        /// Serialization adds nothing beyond what the base writes.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }
        #endregion

        #region
        /// <summary>
        /// OnReading and OnWriting only forward to the base, so nothing of this type's own is
        /// stored.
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
