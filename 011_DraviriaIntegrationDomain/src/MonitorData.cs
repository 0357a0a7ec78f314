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
    /// The class that implements providing device information set in the monitor.
    /// </summary>
    [Serializable]
    public class MonitorData : DomainObject, IMonitorData
    {
        /// <summary>
        /// Keys shared by the change events, runtime serialization and the store's reader and
        /// writer. Changing any of them breaks saved monitors.
        /// </summary>
        private const string PropertyNameDisplayName = "DisplayName";
        private const string PropertyNameDescription = "Description";
        private const string PropertyNameMonitorType = "MonitorType";
        private const string PropertyNameInterval = "Interval";
        private const string PropertyNameScalePartitionNumber = "ScalePartitionNumber";
        private const string PropertyNameDisplayTimeSpan = "DisplayTimeSpan";
        /// <summary>
        /// Store key for the child monitor items. It must match the name the items were saved
        /// under.
        /// </summary>
        private const string CompositionNameItems = "Items";

        /// <summary>
        /// Strings start empty rather than null, and the enum and the three integers start at their
        /// zero values.
        /// </summary>
        private string mDisplayName = string.Empty;
        private string mDescription = string.Empty;
        private MonitorTypes mMonitorType;
        private int mInterval;
        private int mScalePartitionNumber;
        private int mDisplayTimeSpan;

        /// <summary>
        /// Initializes a new instance of the MonitorData class.
        /// This method is called when the object is serialized.
        /// </summary>
        public MonitorData()
            : base()
        {
        }

        /// <summary>
        /// Initializes a new instance of the MonitorData class.
        /// This method is called when the object is deserialized.
        /// </summary>
        /// <param name="root">Root object that owns the information managed class.</param>
        /// <param name="container">Storage available to store the information management class.</param>
        /// <param name="id">Amawt instance ID of the information management class.</param>
        /// <param name="name">Amawt instance name of the information management class.</param>
        /// <param name="index">Generation order object ID in the parent object.</param>
        /// <param name="switches">Indicates a dirty state of the information management class.</param>
        /// <param name="parent">Timing information management class to generate.</param>
        public MonitorData(AutomationRoot root, AutomationComposite container, int id, string name, int index, short switches, AutomationComposite parent)
            : base(root, container, id, name, index, switches, parent)
        {
        }

        /// <summary>
        /// Initializes a new instance of the MonitorData class.
        /// </summary>
        /// <param name="root">The root of a MonitorData instance.</param>
        /// <param name="name">The instance name of a MonitorData instance.</param>
        /// <param name="args">The parameter object to pass to the back listener at the time of initialization.</param>
        public MonitorData(AutomationRoot root, string name, InitializeArgs args)
            : base(root, name, args)
        {
        }

        /// <summary>
        /// Initializes a new instance of the MonitorData class.
        /// </summary>
        /// <param name="original">Source information management class to pass to a parameter to the copy constructor.</param>
        /// <param name="parent">Object instance to store and manage the instance of the object to create.</param>
        /// <param name="args">Parameter object to copy to the back listener at the time.</param>
        public MonitorData(MonitorData original, AutomationComposite parent, CopyArguments args)
            : base(original, parent, args)
        {
            // Runs on a fresh object whose fields are defaults, so only non-default source values
            // raise change events.
            this.SetState(original);
        }

        /// <summary>
        /// Initializes a new instance of the MonitorData class.
        /// </summary>
        /// <param name="original">MonitorData was passed in the copy constructor says original instance.</param>
        public MonitorData(MonitorData original)
            : base(original)
        {
            // Without this call, Clone would lose the display name, the description and the timing
            // settings.
            this.SetState(original);
        }

        /// <summary>
        /// Initializes a new instance of the MonitorData class.
        /// This method is called in the process of deserialization.
        /// </summary>
        /// <param name="info">A <see cref="SerializationInfo"/> contains the information required to serialize the MonitorData.</param>
        /// <param name="context">A <see cref="StreamingContext"/> contains the source and destination of the serialized stream associated with the MonitorData.</param>
        public MonitorData(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            this.mDisplayName = info.GetString(PropertyNameDisplayName);
            this.mDescription = info.GetString(PropertyNameDescription);
            this.mMonitorType = (MonitorTypes)info.GetValue(PropertyNameMonitorType, typeof(MonitorTypes));
            this.mInterval = info.GetInt32(PropertyNameInterval);
            this.mScalePartitionNumber = info.GetInt32(PropertyNameScalePartitionNumber);
            this.mDisplayTimeSpan = info.GetInt32(PropertyNameDisplayTimeSpan);
        }

        #region Property
        /// <summary>
        /// Gets or sets the display name of the monitor. 
        /// </summary>
        [ReadOnly(true)]
        [DefaultName]
        [LocalizedDisplayName("DisplayName")]
        [Persistent]
        public virtual string DisplayName
        {
            // Marked read-only for the property grid, but code can still assign it. Assignment
            // raises no change event; only SetState does.
            get { return this.mDisplayName; }
            set { this.mDisplayName = value; }
        }

        /// <summary>
        /// Gets or sets the description of monitor.
        /// </summary>
        [Persistent]
        [Browsable(false)]
        public virtual string Description
        {
            get
            {
                return this.mDescription;
            }

            set
            {
                // Unlike the other setters here, Description goes through SetField with its
                // property key, so the base handles the assignment and any change reporting for
                // it.
                this.SetField(PropertyNameDescription, ref this.mDescription, value);
            }
        }

        /// <summary>
        /// Gets or sets the display type of the monitor.
        /// </summary>
        [Persistent]
        [Browsable(false)]
        public virtual MonitorTypes MonitorType
        {
            get
            {
                return this.mMonitorType;
            }

            set
            {
                // Plain assignment. Any MonitorTypes value, including one that is not defined in
                // the enum, is stored as given.
                this.mMonitorType = value;
            }
        }

        /// <summary>
        /// Gets or sets the device information acquisition interval of monitor. 
        /// </summary>
        [Persistent]
        [Browsable(false)]
        public virtual int Interval
        {
            get
            {
                return this.mInterval;
            }

            // Assigned without a range check, so zero and negative intervals are accepted.
            set
            {
                this.mInterval = value;
            }
        }

        /// <summary>
        /// Gets or sets the number of gradations calibration of the monitor. 
        /// </summary>
        [Persistent]
        [Browsable(false)]
        public virtual int ScalePartitionNumber
        {
            get
            {
                return this.mScalePartitionNumber;
            }

            // No lower bound is enforced, so a partition count of 0 is stored as is.
            set
            {
                this.mScalePartitionNumber = value;
            }
        }

        /// <summary>
        /// Gets or sets the time series display time width of the monitor.
        /// </summary>
        [Persistent]
        [Browsable(false)]
        public virtual int DisplayTimeSpan
        {
            get
            {
                return this.mDisplayTimeSpan;
            }

            // Stored as a raw int with no check on sign or size.
            set
            {
                this.mDisplayTimeSpan = value;
            }
        }

        /// <summary>
        /// Gets the information management class inspection branch.
        /// </summary>
        /// <remarks>
        /// This property does not serialize composite because you want to be able to process added before storing the management class.
        /// </remarks>
        [Composition]
        [Browsable(false)]
        public virtual IList<IMonitorItemData> Items
        {
            // Each read returns a new wrapper over the stored Items composition. The children are
            // reached through the store, not held in a field, and are not copied by SetState.
            get
            {
                return new CompositionList<IMonitorItemData>(this, CompositionNameItems);
            }
        }
        #endregion

        #region IDomainObject Members
        /// <summary>
        /// Gets the object name of the application.
        /// </summary>
        [Browsable(false)]
        public override string Name
        {
            // Hidden from the grid; behaviour is the base's.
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
            // Display-only path with a converter; read-only here.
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
            get
            {
                // Must remain IMonitorData for lookups by interface.
                return typeof(IMonitorData);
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
            // Uses the copying constructor, so the six fields carry over. The child items are not
            // touched by SetState.
            return new MonitorData(this);
        }

        /// <summary>
        /// Duplicate the contents of the specified instance to the member of the management class.
        /// </summary>
        /// <param name="memento">Instance of information management classes of the copy source copying the contents.</param>
        protected override void SetState(AutomationObject memento)
        {
            // The base state goes first, then this class's fields.
            base.SetState(memento);

            // A memento of any other type becomes null through the cast, and the typed overload
            // then throws on field access.
            this.SetState(memento as MonitorData);
        }

        /// <summary>
        /// This method assigns the specified value to the member of the specified instance of the management class.
        /// </summary>
        /// <param name="original">Instance of the management class from which the source member values ​​are copied.</param>
        private void SetState(MonitorData original)
        {
            // Compare-then-assign keeps events to real changes only. Restoring an equal state
            // stays silent.
            if (this.mDisplayName != original.mDisplayName)
            {
                this.mDisplayName = original.mDisplayName;
                this.OnPropertyChanged(PropertyNameDisplayName);
            }

            // Assigns the field directly rather than through SetField, so the event comes only
            // from the explicit OnPropertyChanged call below.
            if (this.mDescription != original.mDescription)
            {
                this.mDescription = original.mDescription;
                this.OnPropertyChanged(PropertyNameDescription);
            }

            // Enum values compare by their underlying number.
            if (this.mMonitorType != original.mMonitorType)
            {
                this.mMonitorType = original.mMonitorType;
                this.OnPropertyChanged(PropertyNameMonitorType);
            }
            
            if (this.mInterval != original.mInterval)
            {
                this.mInterval = original.mInterval;
                this.OnPropertyChanged(PropertyNameInterval);
            }

            if (this.mScalePartitionNumber != original.mScalePartitionNumber)
            {
                this.mScalePartitionNumber = original.mScalePartitionNumber;
                this.OnPropertyChanged(PropertyNameScalePartitionNumber);
            }

            if (this.mDisplayTimeSpan != original.mDisplayTimeSpan)
            {
                this.mDisplayTimeSpan = original.mDisplayTimeSpan;
                this.OnPropertyChanged(PropertyNameDisplayTimeSpan);
            }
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
            // Load factory; must create this exact type.
            return new MonitorData(root, container, instanceID, name, index, switches, parent);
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
            // Throws InvalidCastException if the original is not a MonitorData.
            return new MonitorData((MonitorData)original, parent, args);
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
            // Fresh monitors created this way start with empty text and zeros.
            return new MonitorData(root, name, args);
        }

        /// <summary>
        /// Add and store the information to the serialization.
        /// </summary>
        /// <param name="info">In this method you want to store it information required to serialize the MonitorData.</param>
        /// <param name="context">In this method you want to store it contains the source and destination of the serialized stream associated with the MonitorData.</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // The enum is stored with its enum type so that it is read back as MonitorTypes rather
            // than as a bare number.
            base.GetObjectData(info, context);
            info.AddValue(PropertyNameDisplayName, this.mDisplayName, typeof(string));
            info.AddValue(PropertyNameDescription, this.mDescription, typeof(string));
            info.AddValue(PropertyNameMonitorType, this.mMonitorType, typeof(MonitorTypes));
            info.AddValue(PropertyNameInterval, this.mInterval, typeof(int));
            info.AddValue(PropertyNameScalePartitionNumber, this.mScalePartitionNumber, typeof(int));
            info.AddValue(PropertyNameDisplayTimeSpan, this.mDisplayTimeSpan, typeof(int));
        }

        /// <summary>
        /// This method is called when the object is deserialized.
        /// If required processing when [Reading] is set to the properties, this method overrides the method.
        /// </summary>
        /// <param name="reader">To read the value to read field-dependent method.</param>
        protected override void OnReading(IFieldReader reader)
        {
            base.OnReading(reader);
            // Each key read here must be present in the stored data. The read order need not match
            // the write order, since values are fetched by key.
            this.mDisplayName = reader.ReadValue<string>(PropertyNameDisplayName);
            this.mDescription = reader.ReadValue<string>(PropertyNameDescription);
            this.mMonitorType = reader.ReadValue<MonitorTypes>(PropertyNameMonitorType);
            this.mInterval = reader.ReadValue<int>(PropertyNameInterval);
            this.mScalePartitionNumber = reader.ReadValue<int>(PropertyNameScalePartitionNumber);
            this.mDisplayTimeSpan = reader.ReadValue<int>(PropertyNameDisplayTimeSpan);
        }

        /// <summary>
        /// This method is called when the object is serialized.
        /// If required processing when [Writing] is set to the properties, this method overrides the method.
        /// </summary>
        /// <param name="writer">To write a value that you want to write in the field using the methods.</param>
        protected override void OnWriting(IFieldWriter writer)
        {
            base.OnWriting(writer);
            // Writes exactly the keys that OnReading reads; the two methods must be kept in step.
            writer.Write(PropertyNameDisplayName, this.mDisplayName);
            writer.Write(PropertyNameDescription, this.mDescription);
            writer.Write(PropertyNameMonitorType, this.mMonitorType);
            writer.Write(PropertyNameInterval, this.mInterval);
            writer.Write(PropertyNameScalePartitionNumber, this.mScalePartitionNumber);
            writer.Write(PropertyNameDisplayTimeSpan, this.mDisplayTimeSpan);
        }
        #endregion
    }    
}
