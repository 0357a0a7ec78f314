namespace Draviria.DeviceSchema {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class HITModbusAddressSchemaModbusTCP {
        
        private string fdt_nodeIdField;
        
        private string tcpAddressField;
        
        private ushort tcpPortField;
        
        private bool tcpPortFieldSpecified;
        
        private byte slaveAddressField;

        private bool slaveAddressFieldSpecified;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string fdt_nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string tcpAddress {
            get {
                return this.tcpAddressField;
            }
            set {
                this.tcpAddressField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public ushort tcpPort {
            get {
                return this.tcpPortField;
            }
            set {
                this.tcpPortField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool tcpPortSpecified {
            get {
                return this.tcpPortFieldSpecified;
            }
            set {
                this.tcpPortFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public byte slaveAddress {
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

        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            bool wasEmpty = reader.IsEmptyElement;
            int depth = reader.Depth;

            while (reader.MoveToNextAttribute()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                    case "nodeId":
                        this.fdt_nodeIdField = reader.Value;
                        break;
                    case "tcpAddress":
                        this.tcpAddressField = reader.Value;
                        break;
                    case "tcpPort":
                        if (!string.IsNullOrEmpty(reader.Value)) {
                            this.tcpPortField = (ushort)reader.ReadContentAsInt();
                            this.tcpPortFieldSpecified = true;
                        }
                        break;
                    case "slaveAddress":
                        if (!string.IsNullOrEmpty(reader.Value)) {
                            this.slaveAddressField = (byte)reader.ReadContentAsInt();
                            this.slaveAddressFieldSpecified = true;
                        }
                        break;
                    }
                }
            }
        }

        public void CopyTo(HITModbusAddressSchemaModbusTCP destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.tcpAddressField = this.tcpAddressField;
            destination.tcpPortField = this.tcpPortField;
            destination.tcpPortFieldSpecified = this.tcpPortFieldSpecified;
            destination.slaveAddressField = this.slaveAddressField;
            destination.slaveAddressFieldSpecified = this.slaveAddressFieldSpecified;
        }
    }
}
