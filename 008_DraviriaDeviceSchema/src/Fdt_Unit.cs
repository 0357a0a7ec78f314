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
    public class Fdt_Unit {
        
        private object[] fdt_GroupInUnit;
        
        private string fdt_nodeIdField;
        
        private int fdt_readAccessField;
        
        private bool fdt_readAccessFieldSpecified;
        
        private int fdt_writeAccessField;
        
        private bool fdt_writeAccessFieldSpecified;
        
        public Fdt_Unit() {
            this.fdt_GroupInUnit = new object[0];
        }
        
        [System.Xml.Serialization.XmlElementAttribute("EnumeratorVariable", typeof(Fdt_EnumeratorVariable), Namespace="x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("ChannelReference", typeof(Fdt_ChannelReference), Namespace="x-schema:FDTDataTypesSchema.xml")]
        public object[] GroupInUnit {
            get {
                return this.fdt_GroupInUnit;
            }
            set {
                this.fdt_GroupInUnit = value;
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
        public int readAccess {
            get {
                return this.fdt_readAccessField;
            }
            set {
                this.fdt_readAccessField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool readAccessSpecified {
            get {
                return this.fdt_readAccessFieldSpecified;
            }
            set {
                this.fdt_readAccessFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public int writeAccess {
            get {
                return this.fdt_writeAccessField;
            }
            set {
                this.fdt_writeAccessField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool writeAccessSpecified {
            get {
                return this.fdt_writeAccessFieldSpecified;
            }
            set {
                this.fdt_writeAccessFieldSpecified = value;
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
                        case "readAccess":
                            if (reader.Value == "")
                                continue;
                            this.fdt_readAccessField = reader.ReadContentAsInt();
                            this.fdt_readAccessFieldSpecified = true;
                            break;
                        case "writeAccess":
                            if (reader.Value == "")
                                continue;
                            this.fdt_writeAccessField = reader.ReadContentAsInt();
                            this.fdt_writeAccessFieldSpecified = true;
                            break;
                    }
                }
            }

            if (isEmpty) return;

            // Read next node.
            while (reader.Read()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Element) {
                    switch (reader.LocalName) {
                        case "EnumeratorVariable":
                            Fdt_EnumeratorVariable enumeratorVariable = new Fdt_EnumeratorVariable();
                            enumeratorVariable.Deserialize(ref reader);
                            Array.Resize<object>(ref this.fdt_GroupInUnit, this.fdt_GroupInUnit.Length + 1);
                            this.fdt_GroupInUnit[this.fdt_GroupInUnit.Length - 1] = enumeratorVariable;
                            break;
                        case "ChannelReference":
                            Fdt_ChannelReference channelReference = new Fdt_ChannelReference();
                            channelReference.Deserialize(ref reader);
                            Array.Resize<object>(ref this.fdt_GroupInUnit, this.fdt_GroupInUnit.Length + 1);
                            this.fdt_GroupInUnit[this.fdt_GroupInUnit.Length - 1] = channelReference;
                            break;
                    }
                }

                if (reader.LocalName == "Unit" && reader.NodeType == XmlNodeType.EndElement && baseDepth == reader.Depth)
                    break;
            }
        }

        public void CopyTo(Fdt_Unit destination) {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_readAccessField = this.fdt_readAccessField;
            destination.fdt_readAccessFieldSpecified = this.fdt_readAccessFieldSpecified;
            destination.fdt_writeAccessField = this.fdt_writeAccessField;
            destination.fdt_writeAccessFieldSpecified = this.fdt_writeAccessFieldSpecified;
            
            foreach (object item in this.fdt_GroupInUnit) {
                object copy = null;
                if (item is Fdt_EnumeratorVariable) {
                    copy = new Fdt_EnumeratorVariable();
                    ((Fdt_EnumeratorVariable) item).CopyTo((Fdt_EnumeratorVariable) copy);
                }
                
                if (item is Fdt_ChannelReference) {
                    copy = new Fdt_ChannelReference();
                    ((Fdt_ChannelReference) item).CopyTo((Fdt_ChannelReference) copy);
                }
                
                int destinations = destination.fdt_GroupInUnit.Length;
                Array.Resize<object>(ref destination.fdt_GroupInUnit, destinations + 1);
                destination.fdt_GroupInUnit[destinations] = copy;
            }
        }
        
      }
}
