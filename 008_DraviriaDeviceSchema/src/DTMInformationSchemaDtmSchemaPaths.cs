namespace Draviria.DeviceSchema {
    using System.Xml.Serialization;
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMInformationSchemaDtmSchemaPaths {
        
        private DTMInformationSchemaDtmSchemaPath[] dtmSchemaPathField;
        
        private string fdt_nodeIdField;

        public DTMInformationSchemaDtmSchemaPaths() {
            this.dtmSchemaPathField = new DTMInformationSchemaDtmSchemaPath[0];
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("DtmSchemaPath")]
        public DTMInformationSchemaDtmSchemaPath[] DtmSchemaPath {
            get {
                return this.dtmSchemaPathField;
            }
            set {
                this.dtmSchemaPathField = value;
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
                        case "DtmSchemaPath":
                            DTMInformationSchemaDtmSchemaPath temporaryDtmSchemaPath
                                = new DTMInformationSchemaDtmSchemaPath();
                            temporaryDtmSchemaPath.Deserialize(ref reader);
                            System.Array.Resize(ref this.dtmSchemaPathField, this.dtmSchemaPathField.Length + 1);
                            this.dtmSchemaPathField[this.dtmSchemaPathField.Length - 1] = temporaryDtmSchemaPath;
                            break;
                    }
                }

                // Forcibly break if the number of Sibling element is more than 2.
                if (reader.LocalName == "DtmSchemaPaths"
                    && reader.NodeType == System.Xml.XmlNodeType.EndElement
                    && initialDepth == reader.Depth) {
                    return;
                }
            }
        }

        public void CopyTo(DTMInformationSchemaDtmSchemaPaths destination) {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;

            destination.dtmSchemaPathField = new DTMInformationSchemaDtmSchemaPath[this.dtmSchemaPathField.Length];
            for (int i = 0; i < this.dtmSchemaPathField.Length; ++i) {
                destination.dtmSchemaPathField[i] = new DTMInformationSchemaDtmSchemaPath();
                this.dtmSchemaPathField[i].CopyTo(destination.dtmSchemaPathField[i]);
            }            
        }
    }
}
