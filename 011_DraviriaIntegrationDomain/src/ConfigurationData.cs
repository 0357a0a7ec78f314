namespace Draviria.IntegrationDomain
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Runtime.Serialization;
    using Syritia.Internal.ObjectStore.Data;
    using Syritia.Internal.ObjectStore.DomainObjects;
    using Syritia.Internal.ObjectStore.Model;
    using Syritia.Internal.ObjectStore.Model.Design;
    using Syritia.ObjectStore;
    using Syritia.ObjectStore.DomainObjects;

    /// <summary>
    /// The class implements providing information object in configuration.
    /// </summary>
    [Serializable]
    public class ConfigurationData : DomainObject, IConfigurationData
    {
        /// <summary>
        /// Key under which the object store keeps the device children of this configuration. The
        /// Communications list is addressed by this string, so renaming it detaches children
        /// already saved under the old key.
        /// </summary>
        private const string CompositionNameCommunications = "Communications";

        #region Constructor
        /// <summary>
        /// Initializes a new instance of the ConfigurationData class.
        /// This method is called when the object is serialized.
        /// </summary>
        public ConfigurationData()
        {
        }

        /// <summary>
        /// Initializes a new instance of the ConfigurationData class.
        /// This method is called when the object is deserialized.
        /// </summary>
        /// <param name="root">Root object that owns the information managed class.</param>
        /// <param name="container">Storage available to store the information management class.</param>
        /// <param name="id">Amawt instance ID of the information management class.</param>
        /// <param name="name">Amawt instance name of the information management class.</param>
        /// <param name="index">Generation order object ID in the parent object.</param>
        /// <param name="switches">Indicates a dirty state of the information management class.</param>
        /// <param name="parent">Timing information management class to generate.</param>
        public ConfigurationData(AutomationRoot root, AutomationComposite container, int id, string name, int index, short switches, AutomationComposite parent)
            : base(root, container, id, name, index, switches, parent)
        {
        }

        /// <summary>
        /// Initializes a new instance of the ConfigurationData class.
        /// </summary>
        /// <param name="root">The root of a ConfigurationData instance.</param>
        /// <param name="name">The instance name of a ConfigurationData instance.</param>
        /// <param name="args">The parameter object to pass to the back listener at the time of initialization.</param>
        public ConfigurationData(AutomationRoot root, string name, InitializeArgs args)
            : base(root, name, args)
        {
        }

        /// <summary>
        /// Initializes a new instance of the ConfigurationData class.
        /// </summary>
        /// <param name="original">Source information management class to pass to a parameter to the copy constructor.</param>
        /// <param name="parent">Object instance to store and manage the instance of the object to create.</param>
        /// <param name="args">Parameter object to copy to the back listener at the time.</param>
        public ConfigurationData(ConfigurationData original, AutomationComposite parent, CopyArguments args)
            : base(original, parent, args)
        {
        }

        /// <summary>
        /// Initializes a new instance of the ConfigurationData class.
        /// </summary>
        /// <param name="original">ConfigurationData was passed in the copy constructor says original instance.</param>
        public ConfigurationData(ConfigurationData original)
            : base(original)
        {
        }

        /// <summary>
        /// Initializes a new instance of the ConfigurationData class.
        /// This method is called in the process of deserialization.
        /// </summary>
        /// <param name="info">A <see cref="SerializationInfo"/> contains the information required to serialize the ConfigurationData.</param>
        /// <param name="context">A <see cref="StreamingContext"/> contains the source and destination of the serialized stream associated with the ConfigurationData.</param>
        public ConfigurationData(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
        #endregion

        #region Property
        /// <summary>
        /// Gets the name of the object to be displayed to the user in the tree.
        /// </summary>
        [DefaultName]
        [LocalizedDisplayName("DisplayName")]
        public virtual string DisplayName
        {
            // Read-only and culture-dependent: the text comes from the resource class at each
            // read. The value is not stored and can differ between sessions with different UI
            // cultures.
            get
            {
                return Draviria.IntegrationDomain.Properties.Strings.Configuration;
            }
        }
        #endregion

        #region IConfiguration Member
        /// <summary>
        /// It is defined as a set of comprehensive configuration information management class.
        /// </summary>
        /// <remarks>
        /// This property does not serialize composite because you want to be able to process added before storing the management class.
        /// In the relation tree, not displayed as a child node this property.
        /// </remarks>
        [Composition]
        [Browsable(false)]
        public virtual IList<IDeviceData> Communications
        {
            // Each read builds a fresh wrapper over the stored composition rather than caching a
            // list. Identity checks on two reads of this property therefore compare different
            // wrapper objects even when the contents are the same.
            get
            {
                return new CompositionList<IDeviceData>(this, CompositionNameCommunications);
            }
        }

        /// <summary>
        /// Moved within the sequence.
        /// <param name="communication">Information management class to be moved.</param>
        /// <param name="index">Index after movement.</param>
        /// </summary>
        /// <remarks>
        /// Make sure to specify a value that convert the index for processing to Move () at the time of the move, because a specified index.
        /// Such as before, -1 is set to the time of the upward movement.
        /// </remarks>
        public virtual void Move(IDeviceData communication, int index)
        {
            // The 'as' cast cannot yield null here, because the getter always returns a
            // CompositionList. Changing that getter to return another IList type would make the
            // next line throw.
            CompositionList<IDeviceData> deviceDatas = this.Communications as CompositionList<IDeviceData>;
            // If the item is not in the list, IndexOf returns -1. That is below any non-negative
            // index, so such a call takes the downward branch.
            int oldIndex = deviceDatas.IndexOf(communication);

            //Move() method is where you can specify the last target index to move to.
            if (oldIndex < index)
            {
                deviceDatas.Move(communication, deviceDatas, index + 1);
            }
            else
            {
                deviceDatas.Move(communication, deviceDatas, index);
            }
        }
        #endregion

        #region IDomainObject Member
        /// <summary>
        /// Gets the object name of the application.
        /// </summary>
        [Browsable(false)]
        public override string Name
        {
            // Overridden only to hide the name from the property grid through Browsable(false);
            // reading and writing are left to the base.
            get
            {
                return base.Name;
            }

            set
            {
                base.Name = value;
            }
        }

        /// <summary>
        /// Acquires a hierarchical array of object names that the context in which the object belongs.
        /// </summary>
        [Browsable(false)]
        [TypeConverter(typeof(SystemPathConverter))]
        public string[] SystemPath
        {
            // Exposes the base path under a SystemPathConverter for display. Not browsable, and
            // there is no setter, so callers cannot change the path through here.
            get
            {
                return base.SystemPath;
            }
        }

        /// <summary>
        /// Gets the type of the object referenced by the back office.
        /// </summary>
        [Browsable(false)]
        public override Type InterfaceType
        {
            // The store uses this interface type to identify the object. It must stay
            // IConfigurationData, or lookups by interface will not find this class.
            get
            {
                return typeof(IConfigurationData);
            }
        }
        #endregion

        #region Method
        /// <summary>
        /// Create and return a copy of the C# of management of information classes.
        /// </summary>
        /// <returns>Copy of the management class that will be created in this method.</returns>
        public override AutomationObject Clone()
        {
            // Clone goes through the one-argument copy constructor, so the copy has no parent
            // assigned by this call.
            return new ConfigurationData(this);
        }

        /// <summary>
        /// Duplicate the contents of the specified instance to the member of the management class.
        /// </summary>
        /// <param name="memento">Instance of information management classes of the copy source copying the contents.</param>
        protected override void SetState(AutomationObject memento)
        {
            // Delegates only to the base, since there is no local state to copy. If fields are
            // added, they must be copied here as the monitor classes do.
            base.SetState(memento);
        }

        /// <summary>
        /// Creates a new instance of the information management class.
        /// </summary>
        /// <param name="root">Root object that own the information management class.</param>
        /// <param name="container">Storage having ownership.</param>
        /// <param name="instanceID">Amawt instance ID of the information management class.</param>
        /// <param name="name">Amawt instance name of the information management class.</param>
        /// <param name="index">Generation order object ID in the parent object.</param>
        /// <param name="switches">Indicates a dirty state of the information management class.</param>
        /// <param name="parent">Parent of the information management class.</param>
        /// <returns>Returns a copy of the information management class was created.</returns>
        public override AutomationObject Create(AutomationRoot root, AutomationComposite container, int instanceID, string name, int index, short switches, AutomationComposite parent)
        {
            // Factory used by the store when loading. It must construct this exact type so that
            // reloaded objects keep their class.
            return new ConfigurationData(root, container, instanceID, name, index, switches, parent);
        }

        /// <summary>
        /// Creates a new instance of the information management class.
        /// </summary>
        /// <param name="original">Information management classes that have been copied.</param>
        /// <param name="parent">Object to generate and store information management classes.</param>
        /// <param name="args">Parameter to pass to porters procedure.</param>
        /// <returns>Returns instance of copying information management class was created.</returns>
        public override AutomationObject Create(AutomationObject original, AutomationComposite parent, CopyArguments args)
        {
            // The cast throws InvalidCastException if the original is of another type. Callers
            // must pass a ConfigurationData.
            return new ConfigurationData((ConfigurationData)original, parent, args);
        }

        /// <summary>
        /// Creates a new instance of the information management class.
        /// </summary>
        /// <param name="root">Root object that own the information management class.</param>
        /// <param name="name">Amawt instance name of the information management class.</param>
        /// <param name="args">Parameters to pass the initial procedure.</param>
        /// <returns>Returns an instance of the information management class was created.</returns>
        public override AutomationObject Create(AutomationRoot root, string name, InitializeArgs args)
        {
            // Factory for fresh, unsaved instances created by name.
            return new ConfigurationData(root, name, args);
        }

        /// <summary>
        /// Add and store the information to the serialization.
        /// </summary>
        /// <param name="info">In this method you want to store it information required to serialize the ConfigurationData.</param>
        /// <param name="context">In this method you want to store it contains the source and destination of the serialized stream associated with the ConfigurationData.</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Nothing beyond the base is serialized; the children live in the composition, not in
            // fields.
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// This method is called when the object is deserialized.
        /// If required processing when [Reading] is set to the properties, this method overrides the method.
        /// </summary>
        /// <param name="reader">To read the value to read field-dependent method.</param>
        protected override void OnReading(IFieldReader reader)
        {
            // There are no fields to read, so only the base runs. Fields added later must be read
            // here by the same keys used in OnWriting.
            base.OnReading(reader);
        }

        /// <summary>
        /// This method is called when the object is serialized.
        /// If required processing when [Writing] is set to the properties, this method overrides the method.
        /// </summary>
        /// <param name="writer">To write a value that you want to write in the field using the methods.</param>
        protected override void OnWriting(IFieldWriter writer)
        {
            // Must stay symmetric with OnReading. Anything written here without a matching read is
            // lost on reload.
            base.OnWriting(writer);
        }
        #endregion
    }
}
