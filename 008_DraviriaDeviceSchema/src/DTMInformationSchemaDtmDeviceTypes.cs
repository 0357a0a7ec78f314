namespace Draviria.DeviceSchema {
    using System.Xml.Serialization;
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMInformationSchemaDtmDeviceTypes {
        
        private Fdt_DtmDeviceType[] fdt_DtmDeviceTypeField;
        
        private string fdt_nodeIdField;
        
        public DTMInformationSchemaDtmDeviceTypes() {
            this.fdt_DtmDeviceTypeField = new Fdt_DtmDeviceType[0];
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("DtmDeviceType", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_DtmDeviceType[] DtmDeviceType {
            get {
                return this.fdt_DtmDeviceTypeField;
            }
            set {
                this.fdt_DtmDeviceTypeField = value;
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
                        case "DtmDeviceType":
                            Fdt_DtmDeviceType temporaryDtmDeviceType = new Fdt_DtmDeviceType();
                            temporaryDtmDeviceType.Deserialize(ref reader);
                            System.Array.Resize(ref this.fdt_DtmDeviceTypeField, this.fdt_DtmDeviceTypeField.Length + 1);
                            this.fdt_DtmDeviceTypeField[this.fdt_DtmDeviceTypeField.Length - 1] = temporaryDtmDeviceType;
                            break;
                    }
                }

                // Forcibly break if the number of Sibling element is more than 2.
                if (reader.LocalName == "DtmDeviceTypes"
                    && reader.NodeType == System.Xml.XmlNodeType.EndElement
                    && initialDepth == reader.Depth) {
                    return;
                }
            }
        }

        public void CopyTo(DTMInformationSchemaDtmDeviceTypes destination) {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;

            destination.fdt_DtmDeviceTypeField = new Fdt_DtmDeviceType[this.fdt_DtmDeviceTypeField.Length];
            for (int i = 0; i < this.fdt_DtmDeviceTypeField.Length; ++i) {
                destination.fdt_DtmDeviceTypeField[i] = new Fdt_DtmDeviceType();
                this.fdt_DtmDeviceTypeField[i].CopyTo(destination.fdt_DtmDeviceTypeField[i]);
            }
        }
    }
}
