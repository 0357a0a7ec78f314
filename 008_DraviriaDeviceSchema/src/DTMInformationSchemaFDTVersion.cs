namespace Draviria.DeviceSchema {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMInformationSchemaFDTVersion {
        
        private string fdt_nodeIdField;
        
        private decimal majorField;
        
        private bool majorFieldSpecified;
        
        private decimal minorField;
        
        private bool minorFieldSpecified;
        
        private decimal releaseField;
        
        private bool releaseFieldSpecified;
        
        private decimal buildField;
        
        private bool buildFieldSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal major {
            get {
                return this.majorField;
            }
            set {
                this.majorField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool majorSpecified {
            get {
                return this.majorFieldSpecified;
            }
            set {
                this.majorFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal minor {
            get {
                return this.minorField;
            }
            set {
                this.minorField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool minorSpecified {
            get {
                return this.minorFieldSpecified;
            }
            set {
                this.minorFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal release {
            get {
                return this.releaseField;
            }
            set {
                this.releaseField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool releaseSpecified {
            get {
                return this.releaseFieldSpecified;
            }
            set {
                this.releaseFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal build {
            get {
                return this.buildField;
            }
            set {
                this.buildField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool buildSpecified {
            get {
                return this.buildFieldSpecified;
            }
            set {
                this.buildFieldSpecified = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            //Get Attribute
            while (reader.MoveToNextAttribute()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "major":
                            if (reader.Value != string.Empty) {
                                this.majorField = reader.ReadContentAsDecimal();
                                this.majorFieldSpecified = true;
                            }
                            break;
                        case "minor":
                            if (reader.Value != string.Empty) {
                                this.minorField = reader.ReadContentAsDecimal();
                                this.minorFieldSpecified = true;
                            }
                            break;
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                        case "release":
                            if (reader.Value != string.Empty) {
                                this.releaseField = reader.ReadContentAsDecimal();
                                this.releaseFieldSpecified = true;
                            }
                            break;
                        case "build":
                            if (reader.Value != string.Empty) {
                                this.buildField = reader.ReadContentAsDecimal();
                                this.buildFieldSpecified = true;
                            }
                            break;
                    }
                }
            }
        }

        public DTMInformationSchemaFDTVersion() {
        }

        public void CopyTo(DTMInformationSchemaFDTVersion destination) {
            destination.buildField = this.buildField;
            destination.buildFieldSpecified = this.buildFieldSpecified;
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.majorField = this.majorField;
            destination.majorFieldSpecified = this.majorFieldSpecified;
            destination.minorField = this.minorField;
            destination.minorFieldSpecified = this.minorFieldSpecified;
            destination.releaseField = this.releaseField;
            destination.releaseFieldSpecified = this.releaseFieldSpecified;
        }
    }
}
