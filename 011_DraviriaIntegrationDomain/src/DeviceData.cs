/*
 * Holds one device entry in the object store: identity strings (Uuid, DeviceTypeId,
 * SubDeviceType), a display name and description, a private byte block, and child lists reached
 * through named compositions. The private bytes can be set from a Stream through DtmPrivateData or
 * as an array through DtmPrivateDataStream. Both serialization paths, GetObjectData with the
 * SerializationInfo constructor and OnWriting with OnReading, store the bytes as a Base64 string.
 * Copies go through the copy constructors into SetState, which moves the display name, description
 * and bytes across and raises a change notification for each field that differs. DeviceKey joins
 * the three identity strings into one key.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.Serialization;
using System.IO;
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
    public class DeviceData : DomainObject, IDeviceData
    {
        /// <summary>
        /// Each property name is used as a key in SerializationInfo, as a field name for the reader
        /// and writer, and in change notifications, so renaming one stops stored data written under
        /// the old name from being read back.
        /// </summary>
        private const string PropertyNameUuid = "Uuid";
        private const string PropertyNameDeviceTypeId = "DeviceTypeId";
        private const string PropertyNameSubDeviceType = "SubDeviceType";
        private const string PropertyNameDisplayName = "DisplayName";
        private const string PropertyNameDescription = "Description";
        private const string PropertyNameDtmPrivateDataStream = "DtmPrivateDataStream";

        /// <summary>
        /// Each composition getter below builds its list from this object and one of these names.
        /// </summary>
        private const string CompositionNameDtmPrivateDataPersist = "DtmPrivateDataPersist";
        private const string CompositionNameParameterLists = "ParameterLists";
        private const string CompositionNameProgramCollection = "ProgramCollection";
        private const string CompositionNameProgram = "Program";
        private const string CompositionNameChannels = "Channels";
        private const string CompositionNameUserTemplateDataCollection = "UserTemplateDataCollection";
        

        /// <summary>
        /// The string fields start as empty strings rather than null.
        /// </summary>
        private String mUuid = String.Empty; //!< DTMの識別用IDです。
        private String mDeviceTypeId = String.Empty;  //!< DTMのデバイス型IDです。
        private String mSubDeviceType = String.Empty;  //!< DTMのサブデバイス型IDです。
        private String mDisplayName = String.Empty; //!< DTMの表示名です。
        private String mDescription = String.Empty; //!< DTMの概要説明です。
        /// <summary>
        /// Starts as an empty array so the length comparisons in the DtmPrivateDataStream setter
        /// and in SetState work before any value is assigned.
        /// </summary>
        private byte[] mDtmPrivateDataStream = new byte[0]; //!< DTM独自データ

        /// <summary>
        /// Kept only in memory: GetObjectData and OnWriting do not write it, the constructors and
        /// OnReading do not restore it, and SetState does not copy it.
        /// </summary>
        private IUserTemplateStoreDataCollection mUserTemplateStoreDataCollection;

        public DeviceData()
        {
        }
        public DeviceData(AutomationRoot root, AutomationComposite container, Int32 id, string name, int index, Int16 switches, AutomationComposite parent)
            : base(root, container, id, name, index, switches, parent)
        {
        }
        public DeviceData(AutomationRoot root, string name, InitializeArgs args)
            : base(root, name, args)
        {
        }
        /// <summary>
        /// The base constructor copies the object-store part, then SetState copies the display
        /// name, description and private bytes.
        /// </summary>
        public DeviceData(DeviceData original, AutomationComposite parent, CopyArguments args)
            : base(original, parent, args)
        {
            SetState(original);
        }
        public DeviceData(DeviceData original)
            : base(original)
        {
            SetState(original);
        }
        /// <summary>
        /// Reads back the same keys that GetObjectData writes; the private bytes are decoded from
        /// Base64 through DtmPrivateDataStreamString.
        /// </summary>
        public DeviceData(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            mUuid = info.GetString(PropertyNameUuid);
            mDeviceTypeId = info.GetString(PropertyNameDeviceTypeId);
            mSubDeviceType = info.GetString(PropertyNameSubDeviceType);
            mDisplayName = info.GetString(PropertyNameDisplayName);
            mDescription = info.GetString(PropertyNameDescription);
            DtmPrivateDataStreamString = info.GetString(PropertyNameDtmPrivateDataStream);
        }

        /// <summary>
        /// The Uuid, DeviceTypeId and SubDeviceType setters assign the field directly instead of
        /// going through SetField as DisplayName and Description do.
        /// </summary>
        [Persistent]
        [Browsable(false)]
        public virtual String Uuid
        {
            get { return this.mUuid; }
            set { mUuid = value; }
        }
        [Persistent]
        [Browsable(false)]
        public virtual String DeviceTypeId
        {
            get { return this.mDeviceTypeId; }
            set { mDeviceTypeId = value; }
        }
        [Persistent]
        [Browsable(false)]
        public virtual String SubDeviceType
        {
            get { return this.mSubDeviceType; }
            set { mSubDeviceType = value; }
        }

        /// <summary>
        /// Starts from Uuid and appends each of DeviceTypeId and SubDeviceType that is not null or
        /// empty, each preceded by one space. Example: Uuid "U", DeviceTypeId "T" and SubDeviceType
        /// "" give "U T"; with SubDeviceType "S" the result is "U T S". Uuid is always included, so
        /// an empty Uuid with type "T" yields " T".
        /// </summary>
        [Browsable(false)]
        public virtual String DeviceKey
        {
            get 
            {
                String result;
                String uuid = this.Uuid;
                String deviceTypeId = this.DeviceTypeId;
                String subDeviceType = this.SubDeviceType;
                result = uuid;
                if (!String.IsNullOrEmpty(deviceTypeId))
                {
                    result = result + " " + deviceTypeId;
                }
                if (!String.IsNullOrEmpty(subDeviceType))
                {
                    result = result + " " + subDeviceType;
                }
                return result;
            }
        }

        [Persistent]
        [DefaultName]
        [LocalizedDisplayName("DisplayName")]
        [ReadOnly(true)]
        public virtual String DisplayName
        {
            get { return this.mDisplayName; }
            set { SetField<String>(PropertyNameDisplayName, ref mDisplayName, value); }
        }
        [Persistent]
        [Browsable(false)]
        public virtual String Description
        {
            get { return this.mDescription; }
            set { SetField<String>(PropertyNameDescription, ref mDescription, value); }
        }
        /// <summary>
        /// Each get wraps the stored array in a new MemoryStream, or returns null when the array is
        /// null or empty.
        /// </summary>
        public virtual Object DtmPrivateData
        {
            get 
            {
                Object result = null;
                Byte[] dtmPrivateDataStream = this.DtmPrivateDataStream;
                if (dtmPrivateDataStream != null)
                {
                    if (dtmPrivateDataStream.Length > 0)
                    {
                        result = new MemoryStream(dtmPrivateDataStream);
                    }
                }
                return result;
            }
            set 
            {
                // Only a Stream is accepted; any other value, including null, throws
                // ArgumentException. The stream must support Length and Seek. It is rewound to the
                // start and read with a single Read call. If that call returns fewer bytes than
                // Length, an IOException is thrown and the stored bytes stay unchanged.
                if (value is Stream)
                {
                    System.IO.Stream stream = (System.IO.Stream)value;
                    Byte[] buff = new Byte[stream.Length];
                    stream.Seek(0, SeekOrigin.Begin);
                    int len = stream.Read(buff, 0, buff.Length);
                    if (len != buff.Length)
                    {
                        throw (new System.IO.IOException());
                    }
                    DtmPrivateDataStream = buff;
                }
                else
                {
                    throw (new System.ArgumentException());
                }
            }
        }
        /// <summary>
        /// The setter compares the new array with the current one by length and then byte by byte.
        /// It calls SetField only when they differ, so assigning equal content keeps the old array
        /// instance. The value must not be null, because its Length is read first.
        /// </summary>
        [Persistent]
        [Browsable(false)]
        public virtual Byte[] DtmPrivateDataStream
        {
            get { return this.mDtmPrivateDataStream; }
            set 
            { 
                bool isEqual;
                Byte[] dtmPrivateDataStream = this.DtmPrivateDataStream;
                if (dtmPrivateDataStream.Length == value.Length)
                {
                    isEqual = true;
                    int length = dtmPrivateDataStream.Length;
                    for (int index = 0; index < length; index++)
                    {
                        if (dtmPrivateDataStream[index] != value[index])
                        {
                            isEqual = false;
                            break;
                        }
                    }
                }
                else
                {
                    isEqual = false;
                }
                if (!isEqual)
                {
                    SetField<Byte[]>(PropertyNameDtmPrivateDataStream, ref mDtmPrivateDataStream, value);
                }
            }
        }

        /// <summary>
        /// Each get returns a new CompositionList over this object and the composition name; no
        /// list is cached in a field.
        /// </summary>
        [Browsable(false)]
        [Composition]
        public virtual IList<IPersistPropertyData> DtmPrivateDataPersist
        {
            get { return new CompositionList<IPersistPropertyData>(this, CompositionNameDtmPrivateDataPersist); }
        }
        [Browsable(false)]
        [Composition(0, 1)]
        public virtual IList<IParameterListData> ParameterLists
        {
            get { return new CompositionList<IParameterListData>(this, CompositionNameParameterLists); }
        }
        [Browsable(false)]
        [Composition(0, 1)]
        public virtual IList<IProgramCollectionData> ProgramCollection
        {
            get { return new CompositionList<IProgramCollectionData>(this, CompositionNameProgramCollection); }
        }
        [Browsable(false)]
        [Composition(0, 1)]
        public virtual IList<IProgramData> Program
        {
            get { return new CompositionList<IProgramData>(this, CompositionNameProgram); }
        }
        [Browsable(false)]
        [Composition]
        public virtual IList<IChannelData> Channels
        {
            get { return new CompositionList<IChannelData>(this, CompositionNameChannels); }
        }

        [Browsable(false)]
        public virtual IUserTemplateStoreDataCollection UserTemplateDataCollection
        {
            get { return this.mUserTemplateStoreDataCollection; }
            set { this.mUserTemplateStoreDataCollection = value; }
        }


        #region Protected Properties
        /// <summary>
        /// The Base64 form of the private bytes, used by both serialization paths. The setter
        /// replaces the array directly, with no comparison and no notification.
        /// </summary>
        protected String DtmPrivateDataStreamString
        {
            get { return Convert.ToBase64String(this.mDtmPrivateDataStream); }
            set { this.mDtmPrivateDataStream = Convert.FromBase64String(value); }
        }
        #endregion

        #region Common
        [Browsable(false)]
        public override string Name
        {
            get { return base.Name; }
            set { base.Name = value; }
        }

        /// <summary>
        /// Exposes the base SystemPath as read-only, with SystemPathConverter attached for display
        /// conversion.
        /// </summary>
        [TypeConverter(typeof(SystemPathConverter))]
        [Browsable(false)]
        public string[] SystemPath
        {
            get { return base.SystemPath; }
        }
        [Browsable(false)]
        public override Type InterfaceType
        {
            get { return typeof(IDeviceData); }
        }
        #endregion

        public override AutomationObject Clone()
        {
            return new DeviceData(this);
        }

        /// <summary>
        /// Restores the base state first, then the DeviceData fields through the typed overload.
        /// </summary>
        protected override void SetState(AutomationObject memento)
        {
            base.SetState(memento);
            SetState(memento as DeviceData);
        }
        /// <summary>
        /// Copies only DisplayName, Description and the private bytes. Each field that actually
        /// differs raises OnPropertyChanged; fields that already match stay silent.
        /// </summary>
        private void SetState(DeviceData original)
        {
            if (this.mDisplayName != original.mDisplayName)
            {
                this.mDisplayName = original.mDisplayName;
                OnPropertyChanged(PropertyNameDisplayName);
            }
            if (this.mDescription != original.mDescription)
            {
                this.mDescription = original.mDescription;
                OnPropertyChanged(PropertyNameDescription);
            }
            // The private bytes are compared and, when they differ, copied from the original
            // with a notification.
            Byte[] dtmPrivateDataStream = this.mDtmPrivateDataStream;
            bool isEqual;
            if (dtmPrivateDataStream.Length == original.mDtmPrivateDataStream.Length)
            {
                isEqual = true;
                int length = dtmPrivateDataStream.Length;
                for (int index = 0; index < length; index++)
                {
                    if (dtmPrivateDataStream[index] != original.mDtmPrivateDataStream[index])
                    {
                        isEqual = false;
                        break;
                    }
                }
            }
            else
            {
                isEqual = false;
            }
            if (!isEqual)
            {
                // Cloning gives this object its own array, so later writes into the original's
                // buffer do not show up here.
                this.mDtmPrivateDataStream = (Byte[])original.mDtmPrivateDataStream.Clone();
                OnPropertyChanged(PropertyNameDtmPrivateDataStream);
            }
        }

        #region Factory
        public override AutomationObject Create(AutomationRoot root, AutomationComposite container, int instanceID, string name, int index, short switches, AutomationComposite parent)
        {
            return new DeviceData(root, container, instanceID, name, index, switches, parent);
        }
        /// <summary>
        /// The cast throws InvalidCastException when original is not a DeviceData.
        /// </summary>
        public override AutomationObject Create(AutomationObject original, AutomationComposite parent, CopyArguments args)
        {
            return new DeviceData((DeviceData)original, parent, args);
        }
        public override AutomationObject Create(AutomationRoot root, string name, InitializeArgs args)
        {
            return new DeviceData(root, name, args);
        }
        #endregion

        /// <summary>
        /// Writes the same six keys that the deserialization constructor reads, with the private
        /// bytes as a Base64 string.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

            info.AddValue(PropertyNameUuid, this.mUuid, typeof(String));
            info.AddValue(PropertyNameDeviceTypeId, this.mDeviceTypeId, typeof(String));
            info.AddValue(PropertyNameSubDeviceType, this.mSubDeviceType, typeof(String));
            info.AddValue(PropertyNameDisplayName, this.mDisplayName, typeof(String));
            info.AddValue(PropertyNameDescription, this.mDescription, typeof(String));
            info.AddValue(PropertyNameDtmPrivateDataStream, this.DtmPrivateDataStreamString, typeof(String));
        }

        #region
        /// <summary>
        /// OnReading and OnWriting handle the base first and then the same six names, in the same
        /// order; the bytes go through the Base64 property in both directions.
        /// </summary>
        protected override void OnReading(IFieldReader reader)
        {
            base.OnReading(reader);
            mUuid = reader.ReadValue<String>(PropertyNameUuid);
            mDeviceTypeId = reader.ReadValue<String>(PropertyNameDeviceTypeId);
            mSubDeviceType = reader.ReadValue<String>(PropertyNameSubDeviceType);
            mDisplayName = reader.ReadValue<String>(PropertyNameDisplayName);
            mDescription = reader.ReadValue<String>(PropertyNameDescription);
            DtmPrivateDataStreamString = reader.ReadValue<String>(PropertyNameDtmPrivateDataStream);
        }

        protected override void OnWriting(IFieldWriter writer)
        {
            base.OnWriting(writer);
            writer.Write(PropertyNameUuid, this.mUuid);
            writer.Write(PropertyNameDeviceTypeId, this.mDeviceTypeId);
            writer.Write(PropertyNameSubDeviceType, this.mSubDeviceType);
            writer.Write(PropertyNameDisplayName, this.mDisplayName);
            writer.Write(PropertyNameDescription, this.mDescription);
            writer.Write(PropertyNameDtmPrivateDataStream, this.DtmPrivateDataStreamString);
        }
        #endregion
    }
}
