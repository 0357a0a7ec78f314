namespace Draviria.DeviceSchema {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMInformationSchemaDtmSchemaPath {
        
        private string fdt_nodeIdField;
        
        private string fdt_busCategoryField;
        
        private string fdt_pathField;
        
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
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string busCategory {
            get {
                return this.fdt_busCategoryField;
            }
            set {
                this.fdt_busCategoryField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string path {
            get {
                return this.fdt_pathField;
            }
            set {
                this.fdt_pathField = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            while (reader.MoveToNextAttribute()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                        case "busCategory":
                            this.fdt_busCategoryField = reader.Value.ToLowerInvariant();
                            break;
                        case "path":
                            this.fdt_pathField = reader.Value;
                            break;
                    }
                }
            }
        }

        public void CopyTo(DTMInformationSchemaDtmSchemaPath destination) {
            destination.fdt_busCategoryField = this.fdt_busCategoryField;
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_pathField = this.fdt_pathField;
        }
    }
}
