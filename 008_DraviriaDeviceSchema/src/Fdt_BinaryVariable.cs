using System;
using System.Xml.Serialization;

namespace Draviria.DeviceSchema {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class Fdt_BinaryVariable {
        
        private string fdt_nodeIdField;
        
        private byte[] fdt_binDataField;
        
        public Fdt_BinaryVariable() {
            this.fdt_binDataField = new byte[0];
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml", DataType = "hexBinary")]
        public byte[] binData {
            get {
                return this.fdt_binDataField;
            }
            set {
                this.fdt_binDataField = value;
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
                            case "binData":
                                if (reader.Value != string.Empty) {
                                    int bytes = reader.Value.Length / 2;
                                    Array.Resize<Byte>(ref fdt_binDataField, bytes);
                                    reader.ReadContentAsBinHex(fdt_binDataField, 0, bytes);
                                }
                                break;
                        }
                        break;
                }
            }
        }

        public void CopyTo(Fdt_BinaryVariable destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            int length = this.fdt_binDataField.Length;
            Array.Resize<Byte>(ref destination.fdt_binDataField, length);
            this.fdt_binDataField.CopyTo(destination.fdt_binDataField, 0);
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
            int length = value.Length;
            string str = value.PadRight((length + 1) >> 1 << 1, '0');
            byte[] bytes = new byte[str.Length >> 1];

            for ( int i = 0 ; i < length ; i += 2 ) {
                string hex = str.Substring(i, 2);
                bytes[i >> 1] = System.Convert.ToByte(hex, 16);
            }

            fdt_binDataField = bytes;
            return true;
        }

        private bool WriteToVariant(float value)
        {
            fdt_binDataField = BitConverter.GetBytes(value);
            return true;
        }

        private bool WriteToVariant(double value)
        {
            fdt_binDataField = BitConverter.GetBytes(value);
            return true;
        }

        private bool WriteToVariant(sbyte value)
        {
            fdt_binDataField = BitConverter.GetBytes((short)value);
            return true;
        }

        private bool WriteToVariant(short value)
        {
            fdt_binDataField = BitConverter.GetBytes(value);
            return true;
        }

        private bool WriteToVariant(int value)
        {
            fdt_binDataField = BitConverter.GetBytes(value);
            return true;
        }

        private bool WriteToVariant(long value)
        {
            fdt_binDataField = BitConverter.GetBytes(value);
            return true;
        }

        private bool WriteToVariant(byte value)
        {
            fdt_binDataField = BitConverter.GetBytes((short)value);
            return true;
        }

        private bool WriteToVariant(ushort value)
        {
            fdt_binDataField = BitConverter.GetBytes(value);
            return true;
        }

        private bool WriteToVariant(uint value)
        {
            fdt_binDataField = BitConverter.GetBytes(value);
            return true;
        }

        private bool WriteToVariant(ulong value)
        {
            fdt_binDataField = BitConverter.GetBytes(value);
            return true;
        }

        private bool WriteToVariant(System.DateTime value)
        {
            return false;
        }

        private bool WriteToVariant(System.TimeSpan value)
        {
            return false;
        }

        private bool WriteToVariant(byte[] value)
        {
            this.fdt_binDataField = value;
            return true;
        }

        private bool WriteToVariant(ulong[] value)
        {
            return false;
        }
    }
}
