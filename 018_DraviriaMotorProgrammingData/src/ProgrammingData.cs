/*
 * Defines a stored program record that the object store creates, copies, clones, restores and
 * saves. Description, DataString and DataBool are assigned through SetField and restored field by
 * field in SetState. ProgramSource, ModifiedTime, ToolVersion and ProgramName are plain fields
 * that only the copy constructors and the read/write methods handle. OnWriting and OnReading store
 * all seven values under their name constants, while GetObjectData and the serialization
 * constructor carry only the first three. Rows exposes the child row objects that the store holds
 * under the Rows key.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

using Syritia.Internal.ObjectStore.DomainObjects;
using Syritia.Internal.ObjectStore.Model;
using Syritia.Internal.ObjectStore.Model.Design;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStore.Model.Design;
using Draviria.IntegrationDomain;

using Draviria.MotorProgrammingData.Properties;


using System.Runtime.Serialization;
namespace Draviria.MotorProgrammingData
{
    /// <summary>
    /// ProgrammingData
    /// </summary>
    [Serializable]
    public class ProgrammingData : DomainObject, IProgrammingData, IProgramData
    {
        /// <summary>
        /// Leaves every field at its initializer: empty strings and false.
        /// </summary>
        public ProgrammingData()
        {
        }

        public ProgrammingData(AutomationRoot root, string name, InitializeArgs args)
            : base(root, name, args)
        {
        }

        public ProgrammingData(ProgrammingData original, AutomationComposite parent, CopyArguments args)
            : base(original, parent, args)
        {
            // This call binds to the private ProgrammingData overload, not the virtual one, so
            // base state is left to the base copy constructor. The fields still hold their empty
            // or false initial values, so an event is raised only for each field whose original
            // differs; for example, an original Description of "A" raises one event for
            // Description, and an original DataBool of false raises none.
            SetState(original);
            // SetState does not handle these four, so they are copied here directly and raise no
            // change event.
            mProgramSource = original.mProgramSource;
            mModifiedTime = original.mModifiedTime;
            mToolVersion = original.mToolVersion;
            mProgramName = original.mProgramName;
        }

        public ProgrammingData(ProgrammingData original)
            : base(original)
        {
            // Same copy steps as the constructor above; Clone reaches this constructor.
            SetState(original);
            mProgramSource = original.mProgramSource;
            mModifiedTime = original.mModifiedTime;
            mToolVersion = original.mToolVersion;
            mProgramName = original.mProgramName;
        }

        public ProgrammingData(AutomationRoot root, AutomationComposite container, int id, string name, int index, short switches, AutomationComposite parent)
            : base(root, container, id, name, index, switches, parent)
        {
        }

        public ProgrammingData(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // The keys match those written by GetObjectData; the other four string fields keep
            // their empty initial values.
            mDescription = info.GetString(PropertyNameDescription);
            mDataString = info.GetString(PropertyNameDataString);
            mDataBool = info.GetBoolean(PropertyNameDataBool);
        }

    //*************************************
    // Properties.

    private const string PropertyNameDisplayName = "DisplayName";

		[DefaultName]
        [ReadOnly(true)]
        public virtual string DisplayName
        {
            // Always returns the resource string, and the empty setter discards any assigned
            // value.
            get { return Strings.ProgramName; }
            set {}
        }

		private const string PropertyNameDescription = "Description";
		private string mDescription = string.Empty;
        [Persistent]
		public virtual string Description
		{
		    get { return mDescription; }
		    // The name constant passed to SetField is the same key that SetState announces and
		    // that OnWriting and OnReading use.
		    set { SetField(PropertyNameDescription, ref mDescription, value);  }
		}

		private const string PropertyNameDataString = "DataString";
		private string mDataString = string.Empty;
        [Browsable(false)]
        [Persistent]
		public virtual string DataString
		{
		    get { return mDataString; }
		    set { SetField(PropertyNameDataString, ref mDataString, value); }
		}

		private const string PropertyNameDataBool = "DataBool";
		private bool mDataBool = false;
        [Persistent]
        [Browsable(false)]
		public virtual bool DataBool
		{
		    get { return mDataBool; }
		    set { SetField(PropertyNameDataBool, ref mDataBool, value); }
		}

		private const string PropertyNameRows = "Rows";
        [Composition]
        [Browsable(false)]
        public virtual IList<IProgrammingRowData> Rows
        {
            // A new CompositionList is built on every get, bound to this object and the Rows key,
            // so two reads do not return the same list reference.
            get { return new CompositionList<IProgrammingRowData>(this, PropertyNameRows); }
        }

        /// <summary>
        /// ModifiedTime, ProgramSource, ToolVersion and ProgramName share one pattern: their
        /// setters assign directly without SetField, so setting them raises no property change from
        /// this class.
        /// </summary>
        private const string PropertyModifiedTime = "ModifiedTime";
        private string mModifiedTime = string.Empty;
        [ReadOnly(true)]
        [Composition]
        [Browsable(true)]
        public virtual string ModifiedTime 
        {
            get { return mModifiedTime; }
            set { mModifiedTime = value; }
        } 

        private const string PropertyProgramSource = "Source";
        private string mProgramSource = string.Empty;
        [Composition]
        [Browsable(false)]
        public virtual string ProgramSource 
        {
            get { return mProgramSource; }
            set { mProgramSource = value; }
        } 

        private const string PropertyToolVersion = "ToolVersion";
        private string mToolVersion = string.Empty;
        [ReadOnly(true)]
        [Composition]
        [Browsable(true)]
        public virtual string ToolVersion 
        {
            get { return mToolVersion; }
            set { mToolVersion = value; }
        } 

        private const string PropertyProgramName = "ProgramName";
        private string mProgramName = string.Empty;
        [Browsable(true)]
        [Composition]
        [ReadOnly(true)]
        public virtual string ProgramName 
        {
            get { return mProgramName; }
            set { mProgramName = value; }
        } 

        [Browsable(false)]
        public override string Name
        {
            // Overridden only to hide Name from property grids; get and set defer to the base.
            get { return base.Name; }
            set { base.Name = value; }
        }

        //*************************************
        // Operational data

        [Browsable(false)]
        [TypeConverter(typeof(SystemPathConverter))]
        public string[] SystemPath
        {
            // SystemPath is declared without override, so it hides the base member, and these
            // attributes apply only when it is accessed through this type.
            get
            {
                return base.SystemPath;
            }
        }
        
        [Browsable(false)]
        public override System.Type InterfaceType
        {
            // Reports IProgrammingData, not IProgramData, as the interface type.
            get { return typeof(IProgrammingData); }
        }
        
        //*************************************
        // Copy
        

        public override AutomationObject Clone()
        {
                // Goes through the single-argument copy constructor, so all seven fields are
                // copied.
                return new ProgrammingData(this);
               }
        
        protected override void SetState(AutomationObject memento)
        {
            // The memento must be a ProgrammingData: the as-cast gives null for any other type,
            // and the typed overload dereferences it at once.
            base.SetState(memento);
            SetState(memento as ProgrammingData);
        }

        /// <summary>
        /// Only fields that actually differ are copied and announced, so restoring an identical
        /// state raises no change events. ProgramSource, ModifiedTime, ToolVersion and ProgramName
        /// are not copied here but by the copy constructors, so a restored state keeps its own
        /// values for those four.
        /// </summary>
        private void SetState(ProgrammingData original)
        {
            if (mDescription != original.mDescription)
            {
                mDescription = original.mDescription;
                OnPropertyChanged(PropertyNameDescription);
            }
            if (mDataString != original.mDataString)
            {
                mDataString = original.mDataString;
                OnPropertyChanged(PropertyNameDataString);
            }
            if (mDataBool != original.mDataBool)
            {
                mDataBool = original.mDataBool;
                OnPropertyChanged(PropertyNameDataBool);
            }
        }
        
        //*************************************
        // Overrides
        
        
        public override AutomationObject Create(AutomationRoot root, AutomationComposite container, int instanceID, string name, int index, short switches, AutomationComposite parent)
        {
            // Each factory override maps to the constructor with the same arguments.
            return new ProgrammingData(root, container, instanceID, name, index, switches, parent);
        }
        
        public override AutomationObject Create(AutomationObject original, AutomationComposite parent, CopyArguments args)
        {
            // The cast throws InvalidCastException if original is not a ProgrammingData.
            return new ProgrammingData((ProgrammingData)original, parent, args);
        }
        
        public override AutomationObject Create(AutomationRoot root, string name, InitializeArgs args)
        {
            return new ProgrammingData(root, name, args);
        }

        
        /// <summary>
        /// Only Description, DataString and DataBool go into serialization info, and the
        /// serialization constructor reads them back.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue(PropertyNameDescription, mDescription, typeof(string));
            info.AddValue(PropertyNameDataString, mDataString, typeof(string));
            info.AddValue(PropertyNameDataBool, mDataBool, typeof(bool));
        }

		protected override void OnReading(Syritia.Internal.ObjectStore.Data.IFieldReader reader)
		{
			base.OnReading(reader);
			// Reads use the same keys as OnWriting; ProgramSource is stored under the key Source,
			// not under its property name.
			mDescription = reader.ReadValue<string>(PropertyNameDescription);
			mDataString = reader.ReadValue<string>(PropertyNameDataString);
			mDataBool = reader.ReadValue<bool>(PropertyNameDataBool);
			mProgramSource = reader.ReadValue<string>(PropertyProgramSource);
			mModifiedTime = reader.ReadValue<string>(PropertyModifiedTime);
			mToolVersion = reader.ReadValue<string>(PropertyToolVersion);
			mProgramName = reader.ReadValue<string>(PropertyProgramName);
		}
		
		protected override void OnWriting(Syritia.Internal.ObjectStore.Data.IFieldWriter writer)
		{
			base.OnWriting(writer);
			writer.Write(PropertyNameDescription, mDescription);
			writer.Write(PropertyNameDataString, mDataString);
			writer.Write(PropertyNameDataBool, mDataBool);
			// The Source key here must stay in step with the key read in OnReading.
			writer.Write(PropertyProgramSource, mProgramSource);
			writer.Write(PropertyModifiedTime, mModifiedTime);
			writer.Write(PropertyToolVersion, mToolVersion);
			writer.Write(PropertyProgramName, mProgramName);
		}
    }
}
