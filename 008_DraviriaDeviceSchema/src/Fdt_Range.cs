namespace Draviria.DeviceSchema {
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class Fdt_Range {
        
        private Fdt_LowerRange fdt_LowerRangeField;
        
        private Fdt_UpperRange fdt_UpperRangeField;
        
        private Fdt_Unit[] fdt_UnitField;
        
        private Fdt_LowerRawValue[] fdt_LowerRawValueField;
        
        private Fdt_UpperRawValue[] fdt_UpperRawValueField;
        
        private string fdt_nodeIdField;
        
        public Fdt_Range() {
            this.fdt_UnitField = new Fdt_Unit[0];
            this.fdt_LowerRawValueField = new Fdt_LowerRawValue[0];
            this.fdt_UpperRawValueField = new Fdt_UpperRawValue[0];
        }
        
        [System.Xml.Serialization.XmlElementAttribute("LowerRange", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_LowerRange LowerRange {
            get {
                return this.fdt_LowerRangeField;
            }
            set {
                this.fdt_LowerRangeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("UpperRange", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_UpperRange UpperRange {
            get {
                return this.fdt_UpperRangeField;
            }
            set {
                this.fdt_UpperRangeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("Unit", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_Unit[] Unit {
            get {
                return this.fdt_UnitField;
            }
            set {
                this.fdt_UnitField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("LowerRawValue", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_LowerRawValue[] LowerRawValue {
            get {
                return this.fdt_LowerRawValueField;
            }
            set {
                this.fdt_LowerRawValueField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("UpperRawValue", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_UpperRawValue[] UpperRawValue {
            get {
                return this.fdt_UpperRawValueField;
            }
            set {
                this.fdt_UpperRawValueField = value;
            }
        }
        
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
            bool builder_EmptyFlag = reader.IsEmptyElement;
            int XmlDepth_1 = reader.Depth;
            while (reader.MoveToNextAttribute()) {
                if (reader.NodeType==System.Xml.XmlNodeType.Attribute) {
                    string builder_AttributeLocalName = reader.LocalName;
                    switch (builder_AttributeLocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                    }
                }
            }
            while ((!builder_EmptyFlag) && (reader.Read())) {
                if (reader.NodeType==System.Xml.XmlNodeType.Element) {
                    // Deserialize element
                    switch (reader.LocalName) {
                        case "LowerRange":
                            this.fdt_LowerRangeField = new Fdt_LowerRange();
                            this.fdt_LowerRangeField.Deserialize(ref reader);
                            break;
                            
                        case "UpperRange":
                            this.fdt_UpperRangeField = new Fdt_UpperRange();
                            this.fdt_UpperRangeField.Deserialize(ref reader);
                            break;
                            
                        case "Unit":
                            Fdt_Unit builder_ItemFdt_Unit = new Fdt_Unit();
                            builder_ItemFdt_Unit.Deserialize(ref reader);
                            System.Array.Resize(ref this.fdt_UnitField, (this.fdt_UnitField.Length + 1));
                            this.fdt_UnitField[(this.fdt_UnitField.Length - 1)] = builder_ItemFdt_Unit;
                            break;
                            
                        case "LowerRawValue":
                            Fdt_LowerRawValue builder_ItemFdt_LowerRawValue = new Fdt_LowerRawValue();
                            builder_ItemFdt_LowerRawValue.Deserialize(ref reader);
                            System.Array.Resize(ref this.fdt_LowerRawValueField, (this.fdt_LowerRawValueField.Length + 1));
                            this.fdt_LowerRawValueField[(this.fdt_LowerRawValueField.Length - 1)] = builder_ItemFdt_LowerRawValue;
                            break;
                            
                        case "UpperRawValue":
                            Fdt_UpperRawValue builder_ItemFdt_UpperRawValue = new Fdt_UpperRawValue();
                            builder_ItemFdt_UpperRawValue.Deserialize(ref reader);
                            System.Array.Resize(ref this.fdt_UpperRawValueField, (this.fdt_UpperRawValueField.Length + 1));
                            this.fdt_UpperRawValueField[(this.fdt_UpperRawValueField.Length - 1)] = builder_ItemFdt_UpperRawValue;
                            break;
                    }
                }
                if (reader.LocalName=="Range" && reader.NodeType==System.Xml.XmlNodeType.EndElement && XmlDepth_1==reader.Depth) {
                    return;
                }
            }
        }

        public void CopyTo(Fdt_Range destination) {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;

            destination.fdt_LowerRangeField = (this.fdt_LowerRangeField == null) ? null : new Fdt_LowerRange();
            if (this.fdt_LowerRangeField != null) this.fdt_LowerRangeField.CopyTo(destination.fdt_LowerRangeField);

            destination.fdt_UpperRangeField = (this.fdt_UpperRangeField == null) ? null : new Fdt_UpperRange();
            if (this.fdt_UpperRangeField != null) this.fdt_UpperRangeField.CopyTo(destination.fdt_UpperRangeField);

            foreach (Fdt_Unit element in this.fdt_UnitField) {
                var newItem = new Fdt_Unit();
                element.CopyTo(newItem);
                int oldLength = destination.fdt_UnitField.Length;
                System.Array.Resize(ref destination.fdt_UnitField, oldLength + 1);
                destination.fdt_UnitField[oldLength] = newItem;
            }

            foreach (Fdt_LowerRawValue element in this.fdt_LowerRawValueField) {
                var newItem = new Fdt_LowerRawValue();
                element.CopyTo(newItem);
                int oldLength = destination.fdt_LowerRawValueField.Length;
                System.Array.Resize(ref destination.fdt_LowerRawValueField, oldLength + 1);
                destination.fdt_LowerRawValueField[oldLength] = newItem;
            }

            foreach (Fdt_UpperRawValue element in this.fdt_UpperRawValueField) {
                var newItem = new Fdt_UpperRawValue();
                element.CopyTo(newItem);
                int oldLength = destination.fdt_UpperRawValueField.Length;
                System.Array.Resize(ref destination.fdt_UpperRawValueField, oldLength + 1);
                destination.fdt_UpperRawValueField[oldLength] = newItem;
            }
        }
    }
}
