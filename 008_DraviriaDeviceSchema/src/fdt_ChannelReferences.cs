using System;
using System.ComponentModel;
using System.Xml;
using System.Xml.Serialization;

namespace Draviria.DeviceSchema
{
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [Serializable]
    [DesignerCategoryAttribute("code")]
    public class fdt_ChannelReferences {
        private Fdt_ChannelReference[] fdt_ChannelReferenceField;
        private string fdt_nodeIdField;
        
        public fdt_ChannelReferences() {
            this.fdt_ChannelReferenceField = new Fdt_ChannelReference[0];
        }
        
        [System.Xml.Serialization.XmlElementAttribute("ChannelReference", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_ChannelReference[] ChannelReference {
            get {
                return this.fdt_ChannelReferenceField;
            }
            set {
                this.fdt_ChannelReferenceField = value;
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
            bool isEmpty = reader.IsEmptyElement;
            int baseDepth = reader.Depth;

            while (reader.MoveToNextAttribute()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                    }
                }
            }

            if (isEmpty) return;

            // Read next node.
            while (reader.Read()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Element) {
                    switch (reader.LocalName) {
                        case "ChannelReference":
                            Fdt_ChannelReference channelReference = new Fdt_ChannelReference();
                            channelReference.Deserialize(ref reader);
                            Array.Resize<Fdt_ChannelReference>(ref this.fdt_ChannelReferenceField, this.fdt_ChannelReferenceField.Length + 1);
                            this.fdt_ChannelReferenceField[this.fdt_ChannelReferenceField.Length - 1] = channelReference;
                            break;
                    }
                }

                if (reader.LocalName == "ChannelReferences" && reader.NodeType == XmlNodeType.EndElement && baseDepth == reader.Depth)
                    break;
            }
        }

        public void CopyTo(fdt_ChannelReferences destination) {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
 
            foreach (Fdt_ChannelReference item in this.fdt_ChannelReferenceField) {
                Fdt_ChannelReference copy = new Fdt_ChannelReference();
                item.CopyTo(copy);
                int destinations = destination.fdt_ChannelReferenceField.Length;
                Array.Resize<Fdt_ChannelReference>(ref destination.fdt_ChannelReferenceField, destinations + 1);
                destination.fdt_ChannelReferenceField[destinations] = copy;
            }
        }
        
      }
    
}
