namespace Draviria.Integration
{
    using System.Globalization;
    using System.Xml.Serialization;
    using Syritia.Components;

    /// <summary>
    /// Defines the information required to create it.
    /// </summary>
    [XmlRoot("ProgramConfiguration")]
    public class ProgramConfigurationListItem : SyritiaComponentConfigurationListItem
    {
        /// <summary>
        /// Defines the uuid of the device implementing the defined extension.
        /// </summary>
        private string mUuid;

        /// <summary>
        /// Defines the program type of the device.
        /// </summary>
        private ProgramTypes mProgramType;

        /// <summary>
        /// Defines the assembly name of the interface implementing the domain object of the device.
        /// </summary>
        private string mDomainObjectAssemblyName;

        /// <summary>
        /// Defines the fully qualified type name of the interface implementing the domain object of the device.
        /// </summary>
        private string mDomainObjectInterfaceType;

        /// <summary>
        /// Defines the assembly name of the class implementing the control(<see cref="IDevice"/>) of the device.
        /// </summary>
        private string mControlAssemblyName;

        /// <summary>
        /// Defines the fully qualified type name of the class implementing the control(<see cref="IDevice"/>) of the device.
        /// </summary>
        private string mControlType;

        /// <summary>
        /// Defines the jump protocol.
        /// </summary>
        private string mJumpProtocol;

        /// <summary>
        /// Initializes a new instance of the <see cref="ProgramConfigurationListItem"/> class.
        /// </summary>
        public ProgramConfigurationListItem()
        {
            // Every string starts empty rather than null, so attributes missing from the XML read
            // back as empty strings.
            mUuid = string.Empty;
            // Single is the default when the ProgramType attribute is absent from the XML.
            mProgramType = ProgramTypes.Single;
            mDomainObjectAssemblyName = string.Empty;
            mDomainObjectInterfaceType = string.Empty;
            mControlAssemblyName = string.Empty;
            mControlType = string.Empty;
            mJumpProtocol = string.Empty;
        }

        /// <summary>
        ///  Gets or sets the Uuid of the device.
        /// </summary>
        [XmlAttribute(AttributeName = "UUID")]
        public string Uuid
        {
            get { return mUuid; }
            set { mUuid = value; }
        }

        /// <summary>
        ///  Gets or sets the program type of the device.
        /// </summary>
        [XmlAttribute(AttributeName = "ProgramType")]
        public ProgramTypes ProgramType
        {
            get { return mProgramType; }
            set { mProgramType = value; }
        }

        /// <summary>
        /// Gets or sets the assembly name of the interface implementing the domain object of the device.
        /// </summary>
        [XmlAttribute(AttributeName = "DomainObjectAssemblyName")]
        public string DomainObjectAssemblyName
        {
            get { return mDomainObjectAssemblyName; }
            set { mDomainObjectAssemblyName = value; }
        }

        /// <summary>
        /// Gets or sets the fully qualified type name of the interface implementing the domain object of the device.
        /// </summary>
        [XmlAttribute(AttributeName = "DomainObjectInterfaceType")]
        public string DomainObjectInterfaceType
        {
            get { return mDomainObjectInterfaceType; }
            set { mDomainObjectInterfaceType = value; }
        }

        /// <summary>
        /// Gets or sets the assembly name of the class implementing the control(<see cref="IDevice"/>) of the device.
        /// </summary>
        [XmlAttribute(AttributeName = "ControlAssemblyName")]
        public string ControlAssemblyName
        {
            get { return mControlAssemblyName; }
            set { mControlAssemblyName = value; }
        }

        /// <summary>
        /// Gets or sets the fully qualified type name of the class implementing the control(<see cref="IDevice"/>) of the device.
        /// </summary>
        [XmlAttribute(AttributeName = "ControlType")]
        public string ControlType
        {
            get { return mControlType; }
            set { mControlType = value; }
        }

        /// <summary>
        /// Gets or sets JumpProtocol
        /// </summary>
        [XmlAttribute(AttributeName = "JumpProtocol")]
        public string JumpProtocol
        {
            get { return mJumpProtocol; }
            set { mJumpProtocol = value; }
        }

        /// <summary>
        /// Gets the program configuration defined in 
        /// <see cref="Syritia.Components.ISyritiaConfigurationService.Configurations"/>.
        /// </summary>
        /// <param name="configurationService"><see cref="Syritia.Components.ISyritiaConfigurationService"/> object.</param>
        /// <param name="deviceInformation">
        /// <see cref="Draviria.Integration.IDeviceInformation"/> object.
        /// </param>
        /// <returns>
        /// <see cref="Draviria.Integration.ProgramConfigurationListItem"/> object.
        /// </returns>
        public static ProgramConfigurationListItem GetProgramConfiguration(ISyritiaConfigurationService configurationService, IDeviceInformation deviceInformation)
        {
            // A null device information gives a null uuid, which only matches entries whose Uuid
            // is also null.
            string uuid = (null == deviceInformation) ? null : deviceInformation.Uuid;
            // The section is read on every call and must deserialise as a
            // ProgramConfigurationListItem array; any other shape gives null and the method
            // returns null.
            ProgramConfigurationListItem[] programConfigurationListItems = (null == configurationService) ? null : configurationService.ReadConfiguration("Draviria.Integration.Program") as ProgramConfigurationListItem[];
            ProgramConfigurationListItem programConfiguration = null;
            if (null != programConfigurationListItems)
            {
                foreach (ProgramConfigurationListItem programConfigurationListItem in programConfigurationListItems)
                {
                    // Matching is case-insensitive and invariant, so "abc" matches "ABC". Null
                    // entries are skipped and the first match wins.
                    if ((null != programConfigurationListItem) && (0 == string.Compare(programConfigurationListItem.Uuid, uuid, true, CultureInfo.InvariantCulture)))
                    {
                        programConfiguration = programConfigurationListItem;

                        break;
                    }
                }
            }
            // Null when there is no service, no section or no matching uuid.
            return programConfiguration;
        }

        /// <summary>
        /// Gets the program configuration defined in 
        /// <see cref="Syritia.Components.ISyritiaConfigurationService.Configurations"/>.
        /// </summary>
        /// <param name="configurationService"><see cref="Syritia.Components.ISyritiaConfigurationService"/> object.</param>
        /// <param name="jumpProtocol">Jump protocol to obtain (ex "TargetDevice1").</param>
        /// <returns>
        /// <see cref="Draviria.Integration.ProgramConfigurationListItem"/> object.
        /// </returns>
        public static ProgramConfigurationListItem GetJumpTargetProgramConfiguration(ISyritiaConfigurationService configurationService, string jumpProtocol)
        {
            // Reads the same configuration section as GetProgramConfiguration, but matches by jump
            // protocol instead of uuid.
            ProgramConfigurationListItem[] programConfigurationListItems = (null == configurationService) ? null : configurationService.ReadConfiguration("Draviria.Integration.Program") as ProgramConfigurationListItem[];
            ProgramConfigurationListItem programConfiguration = null;
            if (null != programConfigurationListItems)
            {
                foreach (ProgramConfigurationListItem programConfigurationListItem in programConfigurationListItems)
                {
                    // The first entry whose protocol matches case-insensitively wins; since the
                    // constructor default is empty, an empty jumpProtocol can match an item that
                    // never set one.
                    if ((null != programConfigurationListItem) && (0 == string.Compare(programConfigurationListItem.JumpProtocol, jumpProtocol, true, CultureInfo.InvariantCulture)))
                    {
                        programConfiguration = programConfigurationListItem;

                        break;
                    }
                }
            }
            return programConfiguration;
        }
    }
}
