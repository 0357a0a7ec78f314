namespace Draviria.DeviceSchema {
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class Fdt_DtmVariableReference {
        
        private string fdt_nodeIdField;
        
        private string fdt_referenceField;
        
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
        public string reference {
            get {
                return this.fdt_referenceField;
            }
            set {
                this.fdt_referenceField = value;
            }
        }
        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            bool builder_EmptyFlag = reader.IsEmptyElement;
            int XmlDepth_1 = reader.Depth;
            while (reader.MoveToNextAttribute()) {
                if (reader.NodeType==System.Xml.XmlNodeType.Attribute) {
                    string builder_AttributeLocalName = reader.LocalName;
                    switch (builder_AttributeLocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                        case "reference":
                            this.fdt_referenceField = reader.Value;
                            break;
                    }
                }
            }
        }
        public void CopyTo(Fdt_DtmVariableReference destination) {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_referenceField = this.fdt_referenceField;
        }
    }
}
