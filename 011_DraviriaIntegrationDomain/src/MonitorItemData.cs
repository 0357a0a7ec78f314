namespace Draviria.IntegrationDomain
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Runtime.Serialization;
    using Syritia.Internal.ObjectStore.Data;
    using Syritia.Internal.ObjectStore.DomainObjects;
    using Syritia.Internal.ObjectStore.Model;
    using Syritia.Internal.ObjectStore.Model.Design;
    using Syritia.ObjectStore.DomainObjects;

    /// <summary>
    /// The class that implements providing collected data item in monitor.
    /// </summary>
    [Serializable]
    public class MonitorItemData : DomainObject, IMonitorItemData
    {
        /// <summary>
        /// These keys are shared by change notification, runtime serialization and the store's
        /// field reader and writer. Renaming one breaks loading of data already saved under the old
        /// name and misnames the change event.
        /// </summary>
        private const string PropertyNameDeviceName = "DeviceName";
        private const string PropertyNameParameterId = "ParameterId";
        private const string PropertyNameTransformCoefficient = "TransformCoefficient";
        private const string PropertyNameDisplayUnit = "DisplayUnit";
        private const string PropertyNameDisplayColor = "DisplayColor";
        private const string PropertyNameMinValue = "MinValue";
        private const string PropertyNameMaxValue = "MaxValue";
        private const string PropertyNameOffset = "Offset";

        /// <summary>
        /// Text fields start as empty strings, not null. The string comparisons in SetState and the
        /// writers therefore see a value even on a fresh item.
        /// </summary>
        private string mDeviceName = string.Empty;
        private string mParameterId = string.Empty;
        /// <summary>
        /// A coefficient of 1 by default, so a new item applies no scaling until it is set. The
        /// other decimals default to 0, so a fresh item has an equal MinValue and MaxValue of 0 and
        /// no offset.
        /// </summary>
        private decimal mTransformCoefficient = 1;
        private string mDisplayUnit = string.Empty;
        /// <summary>
        /// Defaults to black. The field is a value type, so copies in SetState and serialization
        /// carry the colour itself.
        /// </summary>
        private Color mDisplayColor = Color.Black;
        private decimal mMinValue;
        private decimal mMaxValue;
        private decimal mOffset;

        /// <summary>
        /// Initializes a new instance of the MonitorItemData class.
        /// This method is called when the object is serialized.
        /// </summary>
        public MonitorItemData()
            : base()
        {
        }

        /// <summary>
        /// Initializes a new instance of the MonitorItemData class.
        /// This method is called when the object is deserialized.
        /// </summary>
        /// <param name="root">Root object that owns the information managed class.</param>
        /// <param name="container">Storage available to store the information management class.</param>
        /// <param name="id">Amawt instance ID of the information management class.</param>
        /// <param name="name">Amawt instance name of the information management class.</param>
        /// <param name="index">Generation order object ID in the parent object.</param>
        /// <param name="switches">Indicates a dirty state of the information management class.</param>
        /// <param name="parent">Timing information management class to generate.</param>
        public MonitorItemData(AutomationRoot root, AutomationComposite container, int id, string name, int index, short switches, AutomationComposite parent)
            : base(root, container, id, name, index, switches, parent)
        {
        }

        /// <summary>
        /// Initializes a new instance of the MonitorItemData class.
        /// </summary>
        /// <param name="root">The root of a MonitorItemData instance.</param>
        /// <param name="name">The instance name of a MonitorItemData instance.</param>
        /// <param name="args">The parameter object to pass to the back listener at the time of initialization.</param>
        public MonitorItemData(AutomationRoot root, string name, InitializeArgs args)
            : base(root, name, args)
        {
        }

        /// <summary>
        /// Initializes a new instance of the MonitorItemData class.
        /// </summary>
        /// <param name="original">Source information management class to pass to a parameter to the copy constructor.</param>
        /// <param name="parent">Object instance to store and manage the instance of the object to create.</param>
        /// <param name="args">Parameter object to copy to the back listener at the time.</param>
        public MonitorItemData(MonitorItemData original, AutomationComposite parent, CopyArguments args)
            : base(original, parent, args)
        {
            // Runs after the base constructor, so this object's fields still hold their defaults.
            // Only fields whose source value differs from the default raise a change event.
            this.SetState(original);
        }

        /// <summary>
        /// Initializes a new instance of the MonitorItemData class.
        /// </summary>
        /// <param name="original">MonitorItemData was passed in the copy constructor says original instance.</param>
        public MonitorItemData(MonitorItemData original)
            : base(original)
        {
            // Same field copy as the parented constructor. Without it, Clone would return an item
            // reset to the default coefficient, colour and range.
            this.SetState(original);
        }

        /// <summary>
        /// Initializes a new instance of the MonitorItemData class.
        /// This method is called in the process of deserialization.
        /// </summary>
        /// <param name="info">A <see cref="SerializationInfo"/> contains the information required to serialize the MonitorItemData.</param>
        /// <param name="context">A <see cref="StreamingContext"/> contains the source and destination of the serialized stream associated with the MonitorItemData.</param>
        public MonitorItemData(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            this.mDeviceName = info.GetString(PropertyNameDeviceName);
            this.mParameterId = info.GetString(PropertyNameParameterId);
            this.mTransformCoefficient = info.GetDecimal(PropertyNameTransformCoefficient);
            this.mDisplayUnit = info.GetString(PropertyNameDisplayUnit);
            this.mDisplayColor = (Color)info.GetValue(PropertyNameDisplayColor, typeof(Color));
            this.mMinValue = info.GetDecimal(PropertyNameMinValue);
            this.mMaxValue = info.GetDecimal(PropertyNameMaxValue);
            this.mOffset = info.GetDecimal(PropertyNameOffset);
        }

        #region Property
        /// <summary>
        /// Gets or sets the device name of the destination device.
        /// </summary>
        [ReadOnly(true)]
        [LocalizedDisplayName("DisplayName")]
        [Persistent]
        public virtual string DeviceName
        {
            // The setter assigns directly and raises no change notification. Only SetState
            // announces changes to this field.
            get { return this.mDeviceName; }
            set { this.mDeviceName = value; }
        }

        /// <summary>
        /// Gets or sets the parameter ID of the destination device.
        /// </summary>
        [Persistent]
        [Browsable(false)]
        public virtual string ParameterId
        {
            get
            {
                return this.mParameterId;
            }

            set
            {
                // The identifier is stored verbatim, with no check on content or emptiness.
                this.mParameterId = value;
            }
        }

        /// <summary>
        /// Gets or sets the conversion coefficient to value to be displayed.
        /// </summary>
        [Persistent]
        [Browsable(false)]
        public virtual decimal TransformCoefficient
        {
            get
            {
                return this.mTransformCoefficient;
            }

            // Assigned without validation, so zero or negative coefficients are accepted as given.
            set
            {
                this.mTransformCoefficient = value;
            }
        }
        
        /// <summary>
        /// Gets or sets the collect data display units.
        /// </summary>
        [Persistent]
        [Browsable(false)]
        public virtual string DisplayUnit
        {
            get { return this.mDisplayUnit; }
            set { this.mDisplayUnit = value; }
        }

        /// <summary>
        /// Gets or sets the collect data display color.
        /// </summary>
        [Persistent]
        [Browsable(false)]
        public virtual Color DisplayColor
        {
            // Hidden from the grid but persisted, so it is kept across save and reload.
            get { return this.mDisplayColor; }
            set { this.mDisplayColor = value; }
        }

        /// <summary>
        /// Gets or sets the minimum value of the display collected data.
        /// </summary>
        [Persistent]
        [Browsable(false)]
        public virtual decimal MinValue
        {
            get
            {
                return this.mMinValue;
            }

            // MinValue and MaxValue are set independently; nothing here keeps MinValue at or below
            // MaxValue.
            set
            {
                this.mMinValue = value;
            }
        }

        /// <summary>
        /// Gets or sets the maximum value of the display collected data.
        /// </summary>
        [Persistent]
        [Browsable(false)]
        public virtual decimal MaxValue
        {
            get
            {
                return this.mMaxValue;
            }

            set
            {
                this.mMaxValue = value;
            }
        }

        /// <summary>
        /// Gets or sets the offset value to value to be displayed.
        /// </summary>
        [Persistent]
        [Browsable(false)]
        public virtual decimal Offset
        {
            get
            {
                return this.mOffset;
            }

            // Stored as given, with no link to the coefficient or the range.
            set
            {
                this.mOffset = value;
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
            // Hidden from the property grid; behaviour is the base's.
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
            // Display-only path, converted by SystemPathConverter and not editable here.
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
                // Must stay IMonitorItemData so that the store resolves this class by its
                // interface.
                return typeof(IMonitorItemData);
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
            // Copies via the one-argument constructor, which runs SetState, so all eight display
            // and scaling fields carry over.
            return new MonitorItemData(this);
        }

        /// <summary>
        /// Duplicate the contents of the specified instance to the member of the management class.
        /// </summary>
        /// <param name="memento">Instance of information management classes of the copy source copying the contents.</param>
        protected override void SetState(AutomationObject memento)
        {
            // The base state is restored first, then this class's fields, so listeners see the
            // base changes before the field changes.
            base.SetState(memento);

            // The 'as' cast gives null for any other type, and the typed overload then throws on
            // the first field access. The memento must be a MonitorItemData.
            this.SetState(memento as MonitorItemData);
        }

        /// <summary>
        /// This method assigns the specified value to the member of the specified instance of the management class.
        /// </summary>
        /// <param name="original">Instance of the management class from which the source member values ​​are copied.</param>
        private void SetState(MonitorItemData original)
        {
            // Each field is compared first and notified only on change. Restoring an identical
            // memento therefore raises no events, and every event names the key of the field that
            // changed.
            if (this.mDeviceName != original.mDeviceName)
            {
                this.mDeviceName = original.mDeviceName;
                this.OnPropertyChanged(PropertyNameDeviceName);
            }

            if (this.mParameterId != original.mParameterId)
            {
                this.mParameterId = original.mParameterId;
                this.OnPropertyChanged(PropertyNameParameterId);
            }

            // Decimal equality compares numeric value, so 1.0 and 1.00 count as equal and no event
            // is raised between them.
            if (this.mTransformCoefficient != original.mTransformCoefficient)
            {
                this.mTransformCoefficient = original.mTransformCoefficient;
                this.OnPropertyChanged(PropertyNameTransformCoefficient);
            }
            if (this.mDisplayUnit != original.mDisplayUnit)
            {
                this.mDisplayUnit = original.mDisplayUnit;
                this.OnPropertyChanged(PropertyNameDisplayUnit);
            }
            // Color equality compares the stored colour data, not just the visible shade. Two
            // colours that look the same can still differ here and raise an event.
            if (this.mDisplayColor != original.mDisplayColor)
            {
                this.mDisplayColor = original.mDisplayColor;
                this.OnPropertyChanged(PropertyNameDisplayColor);
            }
            if (this.mMinValue != original.mMinValue)
            {
                this.mMinValue = original.mMinValue;
                this.OnPropertyChanged(PropertyNameMinValue);
            }
            if (this.mMaxValue != original.mMaxValue)
            {
                this.mMaxValue = original.mMaxValue;
                this.OnPropertyChanged(PropertyNameMaxValue);
            }
            if (this.mOffset != original.mOffset)
            {
                this.mOffset = original.mOffset;
                this.OnPropertyChanged(PropertyNameOffset);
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
            // Load factory. It must build a MonitorItemData so that the store's OnReading override
            // above runs for reloaded items.
            return new MonitorItemData(root, container, instanceID, name, index, switches, parent);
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
            // Throws InvalidCastException if the original is not a MonitorItemData.
            return new MonitorItemData((MonitorItemData)original, parent, args);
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
            // New items created this way start from the field defaults: coefficient 1, black, and
            // zero range and offset.
            return new MonitorItemData(root, name, args);
        }

        /// <summary>
        /// Add and store the information to the serialization.
        /// </summary>
        /// <param name="info">In this method you want to store it information required to serialize the MonitorItemData.</param>
        /// <param name="context">In this method you want to store it contains the source and destination of the serialized stream associated with the MonitorItemData.</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // The base data goes first, then the eight fields under their shared keys. Each value
            // is tagged with its declared type so that the reader gets the exact type back.
            base.GetObjectData(info, context);
            info.AddValue(PropertyNameDeviceName, this.mDeviceName, typeof(string));
            info.AddValue(PropertyNameParameterId, this.mParameterId, typeof(string));
            info.AddValue(PropertyNameTransformCoefficient, this.mTransformCoefficient, typeof(decimal));
            info.AddValue(PropertyNameDisplayUnit, this.mDisplayUnit, typeof(string));
            info.AddValue(PropertyNameDisplayColor, this.mDisplayColor, typeof(Color));
            info.AddValue(PropertyNameMinValue, this.mMinValue, typeof(decimal));
            info.AddValue(PropertyNameMaxValue, this.mMaxValue, typeof(decimal));
            info.AddValue(PropertyNameOffset, this.mOffset, typeof(decimal));
        }

        /// <summary>
        /// This method is called when the object is deserialized.
        /// If required processing when [Reading] is set to the properties, this method overrides the method.
        /// </summary>
        /// <param name="reader">To read the value to read field-dependent method.</param>
        protected override void OnReading(IFieldReader reader)
        {
            base.OnReading(reader);
            // Reads by key, not position, but every key must exist in the stored data. A field
            // added later needs handling for older data that lacks it.
            this.mDeviceName = reader.ReadValue<string>(PropertyNameDeviceName);
            this.mParameterId = reader.ReadValue<string>(PropertyNameParameterId);
            this.mTransformCoefficient = reader.ReadValue<decimal>(PropertyNameTransformCoefficient);
            this.mDisplayUnit = reader.ReadValue<string>(PropertyNameDisplayUnit);
            this.mDisplayColor = reader.ReadValue<Color>(PropertyNameDisplayColor);
            this.mMinValue = reader.ReadValue<decimal>(PropertyNameMinValue);
            this.mMaxValue = reader.ReadValue<decimal>(PropertyNameMaxValue);
            this.mOffset = reader.ReadValue<decimal>(PropertyNameOffset);
        }

        /// <summary>
        /// This method is called when the object is serialized.
        /// If required processing when [Writing] is set to the properties, this method overrides the method.
        /// </summary>
        /// <param name="writer">To write a value that you want to write in the field using the methods.</param>
        protected override void OnWriting(IFieldWriter writer)
        {
            // Writes the same eight keys that OnReading expects. Adding a field here without
            // reading it, or the reverse, breaks the round trip.
            base.OnWriting(writer);
            writer.Write(PropertyNameDeviceName, this.mDeviceName);
            writer.Write(PropertyNameParameterId, this.mParameterId);
            writer.Write(PropertyNameTransformCoefficient, this.mTransformCoefficient);
            writer.Write(PropertyNameDisplayUnit, this.mDisplayUnit);
            writer.Write(PropertyNameDisplayColor, this.mDisplayColor);
            writer.Write(PropertyNameMinValue, this.mMinValue);
            writer.Write(PropertyNameMaxValue, this.mMaxValue);
            writer.Write(PropertyNameOffset, this.mOffset);
        }
        #endregion
    }
}
