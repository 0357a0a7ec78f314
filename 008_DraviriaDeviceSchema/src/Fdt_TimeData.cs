using System;
using System.Xml.Serialization;
using System.Globalization;

namespace Draviria.DeviceSchema {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class Fdt_TimeData {
        
        private string fdt_nodeIdField;
        
        private System.DateTime fdt_timeField;
        
        private bool fdt_timeFieldSpecified;
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public System.DateTime time {
            get {
                return this.fdt_timeField;
            }
            set {
                this.fdt_timeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool timeSpecified {
            get {
                return this.fdt_timeFieldSpecified;
            }
            set {
                this.fdt_timeFieldSpecified = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            bool fdt_isEmpty = reader.IsEmptyElement;
            int fdt_depth = reader.Depth;

            while (reader.MoveToNextAttribute()) {
                switch (reader.NodeType) {
                    case System.Xml.XmlNodeType.Attribute:
                        switch (reader.LocalName) {
                            case "nodeId":
                                fdt_nodeIdField = reader.Value;
                                break;
                            case "time":
                                if (reader.Value != string.Empty) {
                                    fdt_timeField = reader.ReadContentAsDateTime();
                                    fdt_timeFieldSpecified = true;
                                }
                                break;
                        }
                        break;
                }
            }
        }

        public void CopyTo(Fdt_TimeData destination)        
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_timeField = this.fdt_timeField;
            destination.fdt_timeFieldSpecified = this.fdt_timeFieldSpecified;
        }

        public bool SetValue(object value) {
            bool result = false;
            Type dataType = value.GetType();

            if (dataType == typeof(string))
                result = this.WriteToVariant((string)value);

            if (dataType == typeof(float))
                result = this.WriteToVariant((float)value);

            if (dataType == typeof(double))
                result = this.WriteToVariant((double)value);

            if (dataType == typeof(sbyte))
                result = this.WriteToVariant((sbyte)value);

            if (dataType == typeof(short))
                result = this.WriteToVariant((short)value);

            if (dataType == typeof(int))
                result = this.WriteToVariant((int)value);

            if (dataType == typeof(long))
                result = this.WriteToVariant((long)value);

            if (dataType == typeof(byte))
                result = this.WriteToVariant((byte)value);

            if (dataType == typeof(ushort))
                result = this.WriteToVariant((ushort)value);

            if (dataType == typeof(uint))
                result = this.WriteToVariant((uint)value);

            if (dataType == typeof(ulong))
                result = this.WriteToVariant((ulong)value);

            if (dataType == typeof(System.DateTime))
                result = this.WriteToVariant((DateTime)value);

            if (dataType == typeof(System.TimeSpan))
                result = this.WriteToVariant((System.TimeSpan)value);

            if (dataType == typeof(byte[]))
                result = this.WriteToVariant((byte[])value);

            if (dataType == typeof(ulong[]))
                result = this.WriteToVariant((ulong[])value);

            return result;
        }

        private bool WriteToVariant(string value)
        {
            fdt_timeField = DateTime.Parse(value, CultureInfo.InvariantCulture);
            fdt_timeFieldSpecified = true;
            return true;
        }

        private bool WriteToVariant(float value)
        {
            return false;
        }

        private bool WriteToVariant(double value)
        {
            return false;
        }

        private bool WriteToVariant(sbyte value)
        {
            return false;
        }

        private bool WriteToVariant(short value)
        {
            return false;
        }

        private bool WriteToVariant(int value)
        {
            return false;
        }

        private bool WriteToVariant(long value)
        {
            return false;
        }

        private bool WriteToVariant(byte value)
        {
            return false;
        }

        private bool WriteToVariant(ushort value)
        {
            return false;
        }

        private bool WriteToVariant(uint value)
        {
            return false;
        }

        private bool WriteToVariant(ulong value)
        {
            return false;
        }

        private bool WriteToVariant(System.DateTime value)
        {
            fdt_timeField = value;
            fdt_timeFieldSpecified = true;
            return true;
        }

        private bool WriteToVariant(System.TimeSpan value)
        {
            DateTime origin = new DateTime();
            origin += value;
            fdt_timeField = origin;
            fdt_timeFieldSpecified = true;
            return true;
        }

        private bool WriteToVariant(byte[] value)
        {
            return false;
        }

        private bool WriteToVariant(ulong[] value)
        {
            return false;
        }
    }
}
