namespace Draviria.DeviceSchema {
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class Fdt_LowerRawValue {
        
        private string fdt_nodeIdField;
        
        private decimal fdt_numberField;
        
        private bool fdt_numberFieldSpecified;
        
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
        public decimal number {
            get {
                return this.fdt_numberField;
            }
            set {
                this.fdt_numberField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool numberSpecified {
            get {
                return this.fdt_numberFieldSpecified;
            }
            set {
                this.fdt_numberFieldSpecified = value;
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
                        case "number":
                            if (reader.Value != string.Empty) {
                                this.fdt_numberField = reader.ReadContentAsDecimal();
                                this.fdt_numberFieldSpecified = true;
                            }
                            break;
                    }
                }
            }
        }
        public void CopyTo(Fdt_LowerRawValue destination) {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_numberField = this.fdt_numberField;
            destination.fdt_numberFieldSpecified = this.fdt_numberFieldSpecified;
        }
    }
}
