namespace Draviria.DeviceSchema {
    

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class HITModbusAddressSchemaModbusUSB {
        
        private string fdt_nodeIdField;
        
        private string slaveIdField;
        
        private byte slaveAddressField;
        
        private bool slaveAddressFieldSpecified;
        
        private byte[] usbHeaderField;
        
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
        public string slaveId {
            get {
                return this.slaveIdField;
            }
            set {
                this.slaveIdField = value;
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
        
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="hexBinary")]
        public byte[] usbHeader {
            get {
                return this.usbHeaderField;
            }
            set {
                this.usbHeaderField = value;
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
                    case "slaveId":
                        this.slaveIdField = reader.Value;
                        break;
                    case "slaveAddress":
                        if (!string.IsNullOrEmpty(reader.Value)) {
                            this.slaveAddressField = (byte)reader.ReadContentAsInt();
                            this.slaveAddressFieldSpecified = true;
                        }
                        break;
                    case "usbHeader":
                        if (!string.IsNullOrEmpty(reader.Value)) {
                            var len = reader.Value.Length / 2;
                            var bytes = new byte[len];
                            reader.ReadContentAsBinHex(bytes, 0, len);
                            this.usbHeaderField = bytes;
                        }
                        break;
                    }
                }
            }
        }

        public void CopyTo(HITModbusAddressSchemaModbusUSB destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.slaveIdField = this.slaveIdField;
            destination.slaveAddressField = this.slaveAddressField;
            destination.slaveAddressFieldSpecified = this.slaveAddressFieldSpecified;
            destination.usbHeaderField = this.usbHeaderField == null ? null : (byte[])this.usbHeaderField.Clone();
        }
    }
    
}
