/*
 * XML-serialisable component configuration whose Model attribute is kept in a static field, so
 * every instance and the static ProDriveNextModel share the last value set on any instance; it
 * starts as an empty string.
 */
using System;
using System.ComponentModel;
using System.Xml.Serialization;

using Syritia.Components;

namespace Draviria.Integration
{
    [XmlRoot("ProDriveNext")]
    public class ProDriveNextConfiguration : SyritiaComponentConfiguration
    {
        private static String model = "";

        public ProDriveNextConfiguration()
        {
        }

        [Category("General")]
        [XmlAttribute()]
        [DefaultValue("")]
        [Description("Model indicates the behavior of ProDriveNext")]
        public String Model
        {
            get
            {
                return model;
            }
            set
            {
                model = value;
            }
        }
        
        /// <summary>
        /// Lets code read the model without holding a configuration instance.
        /// </summary>
        public static String ProDriveNextModel
        {
            get
            {
                return model;
            }
        }
    }
}
