namespace Draviria.DeviceSchema {
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class Fdt_UpperRange {
        
        private object[] fdt_GroupInUpperRange;
        
        private string fdt_nodeIdField;
        
        public Fdt_UpperRange() {
            this.fdt_GroupInUpperRange = new object[0];
        }
        
        [System.Xml.Serialization.XmlElementAttribute("ChannelReference", typeof(Fdt_ChannelReference), Namespace="x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("TimeData", typeof(Fdt_TimeData), Namespace="x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("StringData", typeof(Fdt_StringData), Namespace="x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("NumberData", typeof(Fdt_NumberData), Namespace="x-schema:FDTDataTypesSchema.xml")]
        public object[] GroupInUpperRange {
            get {
                return this.fdt_GroupInUpperRange;
            }
            set {
                this.fdt_GroupInUpperRange = value;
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
                        case "NumberData":
                            Fdt_NumberData builder_ItemFdt_NumberData = new Fdt_NumberData();
                            builder_ItemFdt_NumberData.Deserialize(ref reader);
                            System.Array.Resize(ref this.fdt_GroupInUpperRange, (this.fdt_GroupInUpperRange.Length + 1));
                            this.fdt_GroupInUpperRange[(this.fdt_GroupInUpperRange.Length - 1)] = builder_ItemFdt_NumberData;
                            break;
                            
                        case "StringData":
                            Fdt_StringData builder_ItemFdt_StringData = new Fdt_StringData();
                            builder_ItemFdt_StringData.Deserialize(ref reader);
                            System.Array.Resize(ref this.fdt_GroupInUpperRange, (this.fdt_GroupInUpperRange.Length + 1));
                            this.fdt_GroupInUpperRange[(this.fdt_GroupInUpperRange.Length - 1)] = builder_ItemFdt_StringData;
                            break;
                            
                        case "TimeData":
                            Fdt_TimeData builder_ItemFdt_TimeData = new Fdt_TimeData();
                            builder_ItemFdt_TimeData.Deserialize(ref reader);
                            System.Array.Resize(ref this.fdt_GroupInUpperRange, (this.fdt_GroupInUpperRange.Length + 1));
                            this.fdt_GroupInUpperRange[(this.fdt_GroupInUpperRange.Length - 1)] = builder_ItemFdt_TimeData;
                            break;
                            
                        case "ChannelReference":
                            Fdt_ChannelReference builder_ItemFdt_ChannelReference = new Fdt_ChannelReference();
                            builder_ItemFdt_ChannelReference.Deserialize(ref reader);
                            System.Array.Resize(ref this.fdt_GroupInUpperRange, (this.fdt_GroupInUpperRange.Length + 1));
                            this.fdt_GroupInUpperRange[(this.fdt_GroupInUpperRange.Length - 1)] = builder_ItemFdt_ChannelReference;
                            break;
                    }
                }
                if (reader.LocalName=="UpperRange" && reader.NodeType==System.Xml.XmlNodeType.EndElement && XmlDepth_1==reader.Depth) {
                    return;
                }
            }
        }
        public void CopyTo(Fdt_UpperRange destination) {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            object obj;
            foreach (object element in this.fdt_GroupInUpperRange) {
                obj = null;
                if (element is Fdt_NumberData) {
                    obj = new Fdt_NumberData();
                    ((Fdt_NumberData)element).CopyTo((Fdt_NumberData)obj);
                }
                if (element is Fdt_StringData) {
                    obj = new Fdt_StringData();
                    ((Fdt_StringData)element).CopyTo((Fdt_StringData)obj);
                }
                if (element is Fdt_TimeData) {
                    obj = new Fdt_TimeData();
                    ((Fdt_TimeData)element).CopyTo((Fdt_TimeData)obj);
                }
                if (element is Fdt_ChannelReference) {
                    obj = new Fdt_ChannelReference();
                    ((Fdt_ChannelReference)element).CopyTo((Fdt_ChannelReference)obj);
                }
                int oldLength = destination.fdt_GroupInUpperRange.Length;
                System.Array.Resize(ref destination.fdt_GroupInUpperRange, oldLength + 1);
                destination.fdt_GroupInUpperRange[oldLength] = obj;
            }
        }
    }
}
