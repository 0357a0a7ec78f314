using System;
using System.Xml.Serialization;
using System.ComponentModel;


namespace Syritia.ObjectStoreUI
{
	/// <summary>
	/// Holds configuration information for the upgrade process of a certain version as well as the server solution.
	/// </summary>
	[XmlRoot("Upgrade")]
	public class UpgradeConfiguration
	{
		private Version oldVersion ;
        /// <summary>
        /// Must equal the DefaultValue on Upgrader so that an unchanged value is left out of the
        /// XML.
        /// </summary>
        private string upgrader = "Syritia.ObjectStore.DomainObjects.Upgrader, Syritia.ObjectStoreImpl";
        private string server;

		[XmlAttribute]
		public string OldVersion
		{
			get{
				// Held as a System.Version, so "1.02" is written back as "1.2", and a malformed
				// string makes the setter throw while reading.
				return (this.oldVersion == null? null: oldVersion.ToString()); 
			}
			set 
			{
				oldVersion = value == null? null: new Version(value); 
			}
		}

        /// <summary>
        /// The implementation of the upgrade procedure from one version to another.
        /// </summary>
        [XmlAttribute]
        [DefaultValue("Syritia.ObjectStore.DomainObjects.Upgrader, Syritia.ObjectStoreImpl")]
        public string Upgrader
        {
            get
            {
                return upgrader;
            }
            set
            {
                upgrader = value;
            }
        }

        [XmlAttribute]
        public string Server
        {
            get
            {
                return server;
            }
            set
            {
                server = value;
            }
        }

        /// <summary>
        /// Not serialized. Gives the parsed form of OldVersion.
        /// </summary>
        [XmlIgnore]
        public Version Old
        {
            get{return oldVersion;}
        }

	}
}
