using System;
using System.Xml.Serialization;

namespace Draviria.DeviceSchema {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class Fdt_StructuredElements {
        
        private Fdt_StructuredElement[] fdt_StructuredElementField;
        
        private string fdt_nodeIdField;
        
        public Fdt_StructuredElements() {
            this.fdt_StructuredElementField = new Fdt_StructuredElement[0];
        }
        
        [System.Xml.Serialization.XmlElementAttribute("StructuredElement", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_StructuredElement[] StructuredElement {
            get {
                return this.fdt_StructuredElementField;
            }
            set {
                this.fdt_StructuredElementField = value;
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
            bool fdt_isEmpty = reader.IsEmptyElement;
            int fdt_depth = reader.Depth;

            while (reader.MoveToNextAttribute()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "nodeId":
                            fdt_nodeIdField = reader.Value;
                            break;
                    }
                }
            }

            while (!fdt_isEmpty && reader.Read()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Element) {
                    switch (reader.LocalName) {
                        case "StructuredElement":
                            Fdt_StructuredElement fdt_StructuredElement = new Fdt_StructuredElement();
                            fdt_StructuredElement.Deserialize(ref reader);
                            Array.Resize<Fdt_StructuredElement>(ref fdt_StructuredElementField, fdt_StructuredElementField.Length + 1);
                            fdt_StructuredElementField[fdt_StructuredElementField.Length - 1] = fdt_StructuredElement;
                            break;
                    }
                }
                if (reader.LocalName == "StructuredElements" && reader.NodeType == System.Xml.XmlNodeType.EndElement && fdt_depth == reader.Depth)
                    return;
            }
        }

        public void CopyTo(Fdt_StructuredElements destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;

            foreach (Fdt_StructuredElement source in this.fdt_StructuredElementField)
            {
                Fdt_StructuredElement newElement = new Fdt_StructuredElement();
                source.CopyTo(newElement);
                int index = destination.fdt_StructuredElementField.Length;
                Array.Resize<Fdt_StructuredElement>(ref destination.fdt_StructuredElementField, index + 1);
                destination.fdt_StructuredElementField[index] = newElement;
            }
        }
    }
}
