namespace Draviria.DeviceSchema {
    using System.Xml.Serialization;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMParameterSchemaSlaveAddress {
        
        private string fdt_nodeIdField;
        
        private int fdt_readAccessField;
        
        private bool fdt_readAccessFieldSpecified;
        
        private int fdt_writeAccessField;
        
        private bool fdt_writeAccessFieldSpecified;
        
        private uint slaveAddressField;
        
        private bool slaveAddressFieldSpecified;
        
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
        public uint slaveAddress {
            get {
                return this.slaveAddressField;
            }
            set {
                this.slaveAddressField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool slaveAddressSpecified {
            get {
                return this.slaveAddressFieldSpecified;
            }
            set {
                this.slaveAddressFieldSpecified = value;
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
                        case "slaveAddress":
                            if (reader.Value != string.Empty) {
                                slaveAddressField = (uint)reader.ReadContentAsLong();
                                slaveAddressFieldSpecified = true;
                            }
                            break;
                    }
                }
            }
        }
        
        public void CopyTo(DTMParameterSchemaSlaveAddress destination)
        {
            destination.fdt_nodeIdField = fdt_nodeIdField;
            destination.fdt_readAccessField = fdt_readAccessField;
            destination.fdt_readAccessFieldSpecified = fdt_readAccessFieldSpecified;
            destination.fdt_writeAccessField = fdt_writeAccessField;
            destination.fdt_writeAccessFieldSpecified = fdt_writeAccessFieldSpecified;
            destination.slaveAddressField = slaveAddressField;
            destination.slaveAddressFieldSpecified = slaveAddressFieldSpecified;
        }
    }
}
