namespace Draviria.DeviceSchema {
    using System;
    using System.Xml.Serialization;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMParameterSchemaMasterSlaveBus {
        
        private string fdt_nodeIdField;
        
        private int fdt_readAccessField;
        
        private bool fdt_readAccessFieldSpecified;
        
        private int fdt_writeAccessField;
        
        private bool fdt_writeAccessFieldSpecified;
        
        private uint busAddressField;
        
        private bool busAddressFieldSpecified;
        
        private byte[] busMasterConfigurationPartField;

        public DTMParameterSchemaMasterSlaveBus() {
            this.busMasterConfigurationPartField = new byte[0];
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
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public int readAccess {
            get {
                return this.fdt_readAccessField;
            }
            set {
                this.fdt_readAccessField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool readAccessSpecified {
            get {
                return this.fdt_readAccessFieldSpecified;
            }
            set {
                this.fdt_readAccessFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public int writeAccess {
            get {
                return this.fdt_writeAccessField;
            }
            set {
                this.fdt_writeAccessField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool writeAccessSpecified {
            get {
                return this.fdt_writeAccessFieldSpecified;
            }
            set {
                this.fdt_writeAccessFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public uint busAddress {
            get {
                return this.busAddressField;
            }
            set {
                this.busAddressField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool busAddressSpecified {
            get {
                return this.busAddressFieldSpecified;
            }
            set {
                this.busAddressFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="hexBinary")]
        public byte[] busMasterConfigurationPart {
            get {
                return this.busMasterConfigurationPartField;
            }
            set {
                this.busMasterConfigurationPartField = value;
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
                        case "readAccess":
                            if (reader.Value != string.Empty) {
                                fdt_readAccessField = reader.ReadContentAsInt();
                                fdt_readAccessFieldSpecified = true;
                            }
                            break;
                        case "writeAccess":
                            if (reader.Value != string.Empty) {
                                fdt_writeAccessField = reader.ReadContentAsInt();
                                fdt_writeAccessFieldSpecified = true;
                            }
                            break;
                        case "busAddress":
                            if (reader.Value != string.Empty) {
                                busAddressField = (uint)reader.ReadContentAsLong();
                                busAddressFieldSpecified = true;
                            }
                            break;
                        case "busMasterConfigurationPart":
                            if (reader.Value != string.Empty) {
                                int length = reader.Value.Length / 2;
                                Array.Resize(ref busMasterConfigurationPartField, length);
                                reader.ReadContentAsBinHex(busMasterConfigurationPartField, 0, length);
                            }
                            break;
                    }
                }
            }
            
        }
        
        public void CopyTo(DTMParameterSchemaMasterSlaveBus destination)
        {
            destination.fdt_nodeIdField = fdt_nodeIdField;
            destination.fdt_readAccessField = fdt_readAccessField;
            destination.fdt_readAccessFieldSpecified = fdt_readAccessFieldSpecified;
            destination.fdt_writeAccessField = fdt_writeAccessField;
            destination.fdt_writeAccessFieldSpecified = fdt_writeAccessFieldSpecified;
            destination.busAddressField = busAddressField;
            destination.busAddressFieldSpecified = busAddressFieldSpecified;
            destination.busMasterConfigurationPartField = (byte[])busMasterConfigurationPartField.Clone();
        }
    }
}
