using System;
using System.Xml.Serialization;

namespace Draviria.DeviceSchema {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class Fdt_StructuredElement {
        
        private object[] fdt_GroupInStructuredElement;
        
        private string fdt_nodeIdField;
        
        private uint fdt_bitLengthField;
        
        private bool fdt_bitLengthFieldSpecified;
        
        public Fdt_StructuredElement() {
            this.fdt_GroupInStructuredElement = new object[0];
        }
        
        [System.Xml.Serialization.XmlElementAttribute("DtmVariableReference", typeof(Fdt_DtmVariableReference), Namespace="x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("Display", typeof(Fdt_Display), Namespace="x-schema:FDTDataTypesSchema.xml")]
        public object[] GroupInStructuredElement {
            get {
                return this.fdt_GroupInStructuredElement;
            }
            set {
                this.fdt_GroupInStructuredElement = value;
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
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public uint bitLength {
            get {
                return this.fdt_bitLengthField;
            }
            set {
                this.fdt_bitLengthField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool bitLengthSpecified {
            get {
                return this.fdt_bitLengthFieldSpecified;
            }
            set {
                this.fdt_bitLengthFieldSpecified = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            bool fdt_isEmpty = reader.IsEmptyElement;
            int fdt_depth = reader.Depth;

            while (reader.MoveToNextAttribute()) {
                switch (reader.NodeType) {
                    case System.Xml.XmlNodeType.Attribute:
                        switch (reader.LocalName) {
                            case "nodeId":
                                fdt_nodeIdField = reader.Value;
                                break;
                            case "bitLength":
                                if (reader.Value != string.Empty) {
                                    fdt_bitLengthField = (uint)reader.ReadContentAsLong();
                                    fdt_bitLengthFieldSpecified = true;
                                }
                                break;
                        }
                        break;
                }
            }

            while (!fdt_isEmpty && reader.Read()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Element) {
                    switch (reader.LocalName) {
                        case "Display":
                            Fdt_Display fdt_DisplayField = new Fdt_Display();
                            fdt_DisplayField.Deserialize(ref reader);
                            Array.Resize<object>(ref fdt_GroupInStructuredElement, fdt_GroupInStructuredElement.Length + 1);
                            fdt_GroupInStructuredElement[fdt_GroupInStructuredElement.Length - 1] = fdt_DisplayField;
                            break;
                        case "DtmVariableReference":
                            Fdt_DtmVariableReference fdt_DtmVariableReferenceField = new Fdt_DtmVariableReference();
                            fdt_DtmVariableReferenceField.Deserialize(ref reader);
                            Array.Resize<object>(ref fdt_GroupInStructuredElement, fdt_GroupInStructuredElement.Length + 1);
                            fdt_GroupInStructuredElement[fdt_GroupInStructuredElement.Length - 1] = fdt_DtmVariableReferenceField;
                            break;
                    }
                }
                if (reader.LocalName == "StructuredElement" && reader.NodeType == System.Xml.XmlNodeType.EndElement && fdt_depth == reader.Depth)
                    return;
            }
        }

        public void CopyTo(Fdt_StructuredElement destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_bitLengthField = this.fdt_bitLengthField;
            destination.fdt_bitLengthFieldSpecified = this.fdt_bitLengthFieldSpecified;

            foreach (object source in this.fdt_GroupInStructuredElement)
            {
                object obj = null;

                if (source is Fdt_Display)
                {
                    obj = new Fdt_Display();
                    ((Fdt_Display)source).CopyTo((Fdt_Display)obj);
                }

                if (source is Fdt_DtmVariableReference)
                {
                    obj = new Fdt_DtmVariableReference();
                    ((Fdt_DtmVariableReference)source).CopyTo((Fdt_DtmVariableReference)obj);
                }

                int index = destination.fdt_GroupInStructuredElement.Length;
                Array.Resize<object>(ref destination.fdt_GroupInStructuredElement, index + 1);
                destination.fdt_GroupInStructuredElement[index] = obj;
            }
        }
    }
}
