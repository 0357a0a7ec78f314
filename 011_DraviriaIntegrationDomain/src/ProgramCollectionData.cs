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
    /// The class that implements providing information programs.
    /// </summary>
    [Serializable]
    public class ProgramCollectionData : DomainObject, IProgramCollectionData
    {
        /// <summary>
        /// Store key for the program children. Renaming it detaches programs that are already
        /// saved.
        /// </summary>
        private const string CompositionNameItems = "Items";

        #region Constructor
        /// <summary>
        /// Initializes a new instance of the ProgramCollectionData class.
        /// This method is called when the object is serialized.
        /// </summary>
        public ProgramCollectionData()
        {
        }

        /// <summary>
        /// Initializes a new instance of the ProgramCollectionData class.
        /// This method is called when the object is deserialized.
        /// </summary>
        /// <param name="root">Root object that owns the information managed class.</param>
        /// <param name="container">Storage available to store the information management class.</param>
        /// <param name="id">Amawt instance ID of the information management class.</param>
        /// <param name="name">Amawt instance name of the information management class.</param>
        /// <param name="index">Generation order object ID in the parent object.</param>
        /// <param name="switches">Indicates a dirty state of the information management class.</param>
        /// <param name="parent">Timing information management class to generate.</param>
        public ProgramCollectionData(AutomationRoot root, AutomationComposite container, int id, string name, int index, short switches, AutomationComposite parent)
            : base(root, container, id, name, index, switches, parent)
        {
        }

        /// <summary>
        /// Initializes a new instance of the ProgramCollectionData class.
        /// </summary>
        /// <param name="root">The root of a ProgramCollectionData instance.</param>
        /// <param name="name">The instance name of a ProgramCollectionData instance.</param>
        /// <param name="args">The parameter object to pass to the back listener at the time of initialization.</param>
        public ProgramCollectionData(AutomationRoot root, string name, InitializeArgs args)
            : base(root, name, args)
        {
        }

        /// <summary>
        /// Initializes a new instance of the ProgramCollectionData class.
        /// </summary>
        /// <param name="original">Source information management class to pass to a parameter to the copy constructor.</param>
        /// <param name="parent">Object instance to store and manage the instance of the object to create.</param>
        /// <param name="args">Parameter object to copy to the back listener at the time.</param>
        public ProgramCollectionData(ProgramCollectionData original, AutomationComposite parent, CopyArguments args)
            : base(original, parent, args)
        {
            // Calls the private typed overload, which is empty, so it neither copies data nor
            // raises events.
            this.SetState(original);
        }

        /// <summary>
        /// Initializes a new instance of the ProgramCollectionData class.
        /// </summary>
        /// <param name="original">ProgramCollectionData was passed in the copy constructor says original instance.</param>
        public ProgramCollectionData(ProgramCollectionData original)
            : base(original)
        {
            // Same as above. The copy's content comes entirely from the base.
            this.SetState(original);
        }

        /// <summary>
        /// Initializes a new instance of the ProgramCollectionData class.
        /// This method is called in the process of deserialization.
        /// </summary>
        /// <param name="info">A <see cref="SerializationInfo"/> contains the information required to serialize the ProgramCollectionData.</param>
        /// <param name="context">A <see cref="StreamingContext"/> contains the source and destination of the serialized stream associated with the ProgramCollectionData.</param>
        public ProgramCollectionData(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
        #endregion

        #region Property
        /// <summary>
        /// Gets the name of the object to be displayed to the user in the tree.
        /// </summary>
        [LocalizedDisplayName("DisplayName")]
        [DefaultName]
        public virtual string DisplayName
        {
            get
            {
                // Culture-dependent text read from the resources on every access. The value is
                // never stored.
                return Draviria.IntegrationDomain.Properties.Strings.Program;
            }
        }
        #endregion

        #region IProgramCollection Members
        /// <summary>
        /// Gets the information management class of the program.
        /// </summary>
        [Composition]
        [Browsable(false)]
        public virtual IList<IProgramData> Items
        {
            // A fresh wrapper on each read over the stored Items composition. The programs live in
            // the store, not in a field of this class.
            get
            {
                return new CompositionList<IProgramData>(this, CompositionNameItems);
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
            // Display-only path with a converter.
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
                // Must stay IProgramCollectionData so that the store resolves this class.
                return typeof(IProgramCollectionData);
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
            // The copy has no parent assigned by this call.
            return new ProgramCollectionData(this);
        }

        /// <summary>
        /// Duplicate the contents of the specified instance to the member of the management class.
        /// </summary>
        /// <param name="memento">Instance of information management classes of the copy source copying the contents.</param>
        protected override void SetState(AutomationObject memento)
        {
            // The base state goes first. The typed call that follows does nothing today, but it
            // marks where fields added to this class would be copied.
            base.SetState(memento);
            // A memento of any other type gives null here, which the empty overload tolerates.
            // That stops holding true once the overload reads fields.
            this.SetState(memento as ProgramCollectionData);
        }

        /// <summary>
        /// This method assigns the specified value to the member of the specified instance of the management class.
        /// </summary>
        /// <param name="original">Instance of the management class from which the source member values ​​are copied.</param>
        private void SetState(ProgramCollectionData original)
        {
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
            // Load factory; must build this exact type.
            return new ProgramCollectionData(root, container, instanceID, name, index, switches, parent);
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
            // Throws InvalidCastException for any other type of original.
            return new ProgramCollectionData((ProgramCollectionData)original, parent, args);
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
            // Factory for fresh instances created by name.
            return new ProgramCollectionData(root, name, args);
        }

        /// <summary>
        /// Add and store the information to the serialization.
        /// </summary>
        /// <param name="info">In this method you want to store it information required to serialize the ProgramCollectionData.</param>
        /// <param name="context">In this method you want to store it contains the source and destination of the serialized stream associated with the ProgramCollectionData.</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Only the base is serialized; the programs are held in the composition.
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// This method is called when the object is deserialized.
        /// If required processing when [Reading] is set to the properties, this method overrides the method.
        /// </summary>
        /// <param name="reader">To read the value to read field-dependent method.</param>
        protected override void OnReading(IFieldReader reader)
        {
            // Base read only. Fields added later must be read here by the same keys used in
            // OnWriting.
            base.OnReading(reader);
        }

        /// <summary>
        /// This method is called when the object is serialized.
        /// If required processing when [Writing] is set to the properties, this method overrides the method.
        /// </summary>
        /// <param name="writer">To write a value that you want to write in the field using the methods.</param>
        protected override void OnWriting(IFieldWriter writer)
        {
            // Must stay symmetric with OnReading.
            base.OnWriting(writer);
        }
        #endregion
    }
}
