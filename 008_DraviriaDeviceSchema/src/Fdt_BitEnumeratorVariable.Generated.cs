namespace Draviria.DeviceSchema {
    using System;
    using System.Xml.Serialization;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class Fdt_BitEnumeratorVariable {
        
        private Fdt_BitVariable fdt_BitVariableField;
        
        private Fdt_BitEnumeratorEntries[] fdt_BitEnumeratorEntriesField;

        private string fdt_nodeIdField;

        public Fdt_BitEnumeratorVariable() {
            this.fdt_BitEnumeratorEntriesField = new Fdt_BitEnumeratorEntries[0];
        }
        
        [System.Xml.Serialization.XmlElementAttribute("BitVariable"
        , Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_BitVariable BitVariable {
            get {
                return this.fdt_BitVariableField;
            }
            set {
                this.fdt_BitVariableField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("BitEnumeratorEntries"
        , Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_BitEnumeratorEntries[] BitEnumeratorEntries {
            get {
                return this.fdt_BitEnumeratorEntriesField;
            }
            set {
                this.fdt_BitEnumeratorEntriesField = value;
            }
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

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool IsEmptyElement = reader.IsEmptyElement;
            int _Depth_ = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            fdt_nodeIdField = reader.Value;
                            break;
                    }
                }
            }
            while (!IsEmptyElement && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "BitVariable":
                            fdt_BitVariableField = new Fdt_BitVariable();
                            fdt_BitVariableField.Deserialize(ref reader);
                            break;
                        case "BitEnumeratorEntries":
                            Fdt_BitEnumeratorEntries tmpFdt_BitEnumeratorEntriesField = new Fdt_BitEnumeratorEntries();
                            tmpFdt_BitEnumeratorEntriesField.Deserialize(ref reader);
                            Array.Resize(ref fdt_BitEnumeratorEntriesField, fdt_BitEnumeratorEntriesField.Length + 1);
                            fdt_BitEnumeratorEntriesField[fdt_BitEnumeratorEntriesField.Length - 1] = tmpFdt_BitEnumeratorEntriesField;
                            break;
                    }
                }
                if (reader.LocalName == "BitEnumeratorVariable" && reader.NodeType == System.Xml.XmlNodeType.EndElement && _Depth_ == reader.Depth)
                {
                    break;
                }
            }
        }

        public void CopyTo(Fdt_BitEnumeratorVariable destination)
        {
            destination.fdt_nodeIdField = fdt_nodeIdField;
            destination.fdt_BitVariableField = fdt_BitVariableField == null ? null : new Fdt_BitVariable();
            if (fdt_BitVariableField != null)
                fdt_BitVariableField.CopyTo(destination.fdt_BitVariableField);

            foreach (Fdt_BitEnumeratorEntries sourceFdt_BitEnumeratorEntriesField in this.fdt_BitEnumeratorEntriesField)
            {
                Fdt_BitEnumeratorEntries tmpFdt_BitEnumeratorEntriesField = new Fdt_BitEnumeratorEntries();
                sourceFdt_BitEnumeratorEntriesField.CopyTo(tmpFdt_BitEnumeratorEntriesField);
                int length = destination.fdt_BitEnumeratorEntriesField.Length;
                Array.Resize(ref destination.fdt_BitEnumeratorEntriesField, length + 1);
                destination.fdt_BitEnumeratorEntriesField[length] = tmpFdt_BitEnumeratorEntriesField;
            }
        }
        
        public bool SetValue(object value) 
        {
            bool ret = false;
            switch (value.GetType().ToString())
            {
                case "System.String":
                    ret = WriteToVariant((string)value);
                    break;
                case "System.Single":
                    ret = WriteToVariant((float)value);
                    break;
                case "System.Double":
                    ret = WriteToVariant((double)value);
                    break;
                case "System.SByte":
                    ret = WriteToVariant((sbyte)value);
                    break;
                case "System.Int16":
                    ret = WriteToVariant((short)value);
                    break;
                case "System.Int32":
                    ret = WriteToVariant((int)value);
                    break;
                case "System.Int64":
                    ret = WriteToVariant((Int64)value);
                    break;
                case "System.Byte":
                    ret = WriteToVariant((byte)value);
                    break;
                case "System.UInt16":
                    ret = WriteToVariant((ushort)value);
                    break;
                case "System.UInt32":
                    ret = WriteToVariant((uint)value);
                    break;
                case "System.UInt64":
                    ret = WriteToVariant((UInt64)value);
                    break;
                case "System.DateTime":
                    ret = WriteToVariant((DateTime)value);
                    break;
                case "System.TimeSpan":
                    ret = WriteToVariant((TimeSpan)value);
                    break;
                case "System.Byte[]":
                    ret = WriteToVariant((byte[])value); 
                    break;
                case "System.UInt64[]":
                    ret = WriteToVariant((UInt64[])value);
                    break;
            }
            return ret;
        }
        
        private bool WriteToVariant(System.String value) 
        {
            return false;
        }
        
        private bool WriteToVariant(System.Single value) 
        {
            return false;
        }

        private bool WriteToVariant(System.Double value)
        {
            return false;
        }

        private bool WriteToVariant(System.SByte value)
        {
            return false;
        }

        private bool WriteToVariant(System.Int16 value)
        {
            return false;
        }

        private bool WriteToVariant(System.Int32 value)
        {
            return false;
        }

        private bool WriteToVariant(System.Int64 value)
        {
            return false;
        }

        private bool WriteToVariant(System.Byte value)
        {
            return false;
        }

        private bool WriteToVariant(System.UInt16 value)
        {
            return false;
        }

        private bool WriteToVariant(System.UInt32 value)
        {
            return false;
        }

        private bool WriteToVariant(System.UInt64 value)
        {
            return false;
        }

        private bool WriteToVariant(System.DateTime value)
        {
            return false;
        }

        private bool WriteToVariant(System.TimeSpan value)
        {
            return false;
        }

        private bool WriteToVariant(System.Byte[] value)
        {
            return false;
        }

        private bool WriteToVariant(System.UInt64[] value)
        {
            return false;
        }
    }
}
