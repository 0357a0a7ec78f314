namespace Draviria.DeviceSchema {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute(ElementName="FDT", Namespace="x-schema:DTMInformationSchema.xml", IsNullable=false)]
    public class DTMInformationSchemaFDT {
        
        private DTMInformationSchemaDtmInfo dtmInfoField;
        
        private string fdt_nodeIdField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("DtmInfo")]
        public DTMInformationSchemaDtmInfo DtmInfo {
            get {
                return this.dtmInfoField;
            }
            set {
                this.dtmInfoField = value;
            }
        }
        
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

        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            bool isEmptyElement = reader.IsEmptyElement;
            int initialDepth = reader.Depth;
            while (reader.MoveToNextAttribute()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                    }
                }
            }

            while (!isEmptyElement && reader.Read()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Element) {
                    switch (reader.LocalName) {
                        case "DtmInfo":
                            this.dtmInfoField = new DTMInformationSchemaDtmInfo();
                            this.dtmInfoField.Deserialize(ref reader);
                            break;
                    }
                }

                // Forcibly break if the number of Sibling element is more than 2.
                if (reader.LocalName == "FDT"
                    && reader.NodeType == System.Xml.XmlNodeType.EndElement
                    && initialDepth == reader.Depth) {
                    return;
                }
            }
        }

        public void CopyTo(DTMInformationSchemaFDT destination) {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.dtmInfoField = new DTMInformationSchemaDtmInfo();
            this.dtmInfoField.CopyTo(destination.dtmInfoField);
        }
    }
}
