/*
 * Defines one stored row of user data that implements IProgrammingRowData, the element type of the
 * Rows list on programming data. Its single field, UserData, follows the same pattern as the
 * parent: it is assigned through SetField and restored in SetState, with a change event only when
 * the value differs. It is written and read by OnWriting and OnReading, and carried by
 * GetObjectData and the serialization constructor.
 */
using System;
using System.ComponentModel;

using Syritia.Internal.ObjectStore.DomainObjects;
using Syritia.Internal.ObjectStore.Model;
using Syritia.Internal.ObjectStore.Model.Design;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStore.Model.Design;

using System.Runtime.Serialization;
namespace Draviria.MotorProgrammingData
{
    /// <summary>
    /// ProgrammingRowData
    /// </summary>
    [Serializable]
    public class ProgrammingRowData : DomainObject, IProgrammingRowData
    {
        public ProgrammingRowData()
        {
        }

        public ProgrammingRowData(AutomationRoot root, string name, InitializeArgs args)
            : base(root, name, args)
        {
        }

        public ProgrammingRowData(ProgrammingRowData original, AutomationComposite parent, CopyArguments args)
            : base(original, parent, args)
        {
            // Binds to the private typed SetState. UserData starts empty, so an event fires only
            // when the original's UserData is not empty; for example, "x" raises one event and ""
            // raises none.
            SetState(original);
        }

        public ProgrammingRowData(ProgrammingRowData original)
            : base(original)
        {
            SetState(original);
        }

        public ProgrammingRowData(AutomationRoot root, AutomationComposite container, int id, string name, int index, short switches, AutomationComposite parent)
            : base(root, container, id, name, index, switches, parent)
        {
        }

        public ProgrammingRowData(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Uses the same key that GetObjectData writes.
            mUserData = info.GetString(PropertyNameUserData);
        }


		private const string PropertyNameUserData = "UserData";

		private string mUserData = string.Empty;
        [Persistent]
		public virtual string UserData
		{
		    get { return mUserData; }
		    // SetField receives the same name constant that SetState announces and that the
		    // read/write methods use.
		    set { SetField(PropertyNameUserData, ref mUserData, value); }
		}

        [Browsable(false)]
        [TypeConverter(typeof(SystemPathConverter))]
        public string[] SystemPath
        {
            get
            {
                // Declared without override, so it hides the base member, and the attributes apply
                // only through this type.
                return base.SystemPath;
            }
        }

        [Browsable(false)]
        public override Type InterfaceType
        {
            // Reports the row interface as the interface type.
            get { return typeof(IProgrammingRowData); }
        }

        public override AutomationObject Clone()
        {
            // Copies UserData through the single-argument copy constructor.
            return new ProgrammingRowData(this);
        }

        protected override void SetState(AutomationObject memento)
        {
            // The memento must be a ProgrammingRowData; for any other type the as-cast yields
            // null, which the typed overload dereferences.
            base.SetState(memento);
            SetState(memento as ProgrammingRowData);
        }

        private void SetState(ProgrammingRowData original)
        {
            // String inequality compares contents, so an equal value copied from another instance
            // raises no event.
            if (mUserData != original.mUserData)
            {
                mUserData = original.mUserData;
                OnPropertyChanged(PropertyNameUserData);
            }
        }

        public override AutomationObject Create(AutomationRoot root, AutomationComposite container, int instanceID, string name, int index, short switches, AutomationComposite parent)
        {
            return new ProgrammingRowData(root, container, instanceID, name, index, switches, parent);
        }
        public override AutomationObject Create(AutomationObject original, AutomationComposite parent, CopyArguments args)
        {
            // The cast throws InvalidCastException when original is another type.
            return new ProgrammingRowData((ProgrammingRowData)original, parent, args);
        }
        public override AutomationObject Create(AutomationRoot root, string name, InitializeArgs args)
        {
            return new ProgrammingRowData(root, name, args);
        }

        /// <summary>
        /// The serialization constructor reads UserData back from the info.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue(PropertyNameUserData, mUserData, typeof(string));
        }

		protected override void OnReading(Syritia.Internal.ObjectStore.Data.IFieldReader reader)
		{
			base.OnReading(reader);
			// Must use the same key as OnWriting.
			mUserData = reader.ReadValue<string>(PropertyNameUserData);
		}
		
		protected override void OnWriting(Syritia.Internal.ObjectStore.Data.IFieldWriter writer)
		{
			base.OnWriting(writer);
			writer.Write(PropertyNameUserData, mUserData);
		}
    }
}
