namespace Draviria.DeviceSchema {
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class Fdt_StatusInformation {
        
        private Fdt_EnumeratorEntry[] fdt_EnumeratorEntryField;
        
        private string fdt_nodeIdField;
        
        private int fdt_readAccessField;
        private bool fdt_readAccessFieldSpecified;

        private int fdt_writeAccessField;
        private bool fdt_writeAccessFieldSpecified;

        public Fdt_StatusInformation() {
            this.fdt_EnumeratorEntryField = new Fdt_EnumeratorEntry[0];
        }

        [System.Xml.Serialization.XmlElementAttribute("EnumeratorEntry", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_EnumeratorEntry[] EnumeratorEntry {
            get {
                return this.fdt_EnumeratorEntryField;
            }
            set {
                this.fdt_EnumeratorEntryField = value;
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
            bool builder_EmptyFlag = reader.IsEmptyElement;
            int XmlDepth_1 = reader.Depth;
            while (reader.MoveToNextAttribute()) {
                if (reader.NodeType==System.Xml.XmlNodeType.Attribute) {
                    string builder_AttributeLocalName = reader.LocalName;
                    switch (builder_AttributeLocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                        case "readAccess":
                            if (reader.Value != string.Empty) {
                                this.fdt_readAccessField = reader.ReadContentAsInt();
                                this.fdt_readAccessFieldSpecified = true;
                            }
                            break;
                        case "writeAccess":
                            if (reader.Value != string.Empty) {
                                this.fdt_writeAccessField = reader.ReadContentAsInt();
                                this.fdt_writeAccessFieldSpecified = true;
                            }
                            break;
                    }
                }
            }
            while ((!builder_EmptyFlag) && (reader.Read())) {
                if (reader.NodeType==System.Xml.XmlNodeType.Element) {
                    // Deserialize element
                    switch (reader.LocalName) {
                        case "EnumeratorEntry":
                            Fdt_EnumeratorEntry builder_ItemFdt_EnumeratorEntry = new Fdt_EnumeratorEntry();
                            builder_ItemFdt_EnumeratorEntry.Deserialize(ref reader);
                            System.Array.Resize(ref this.fdt_EnumeratorEntryField, (this.fdt_EnumeratorEntryField.Length + 1));
                            this.fdt_EnumeratorEntryField[(this.fdt_EnumeratorEntryField.Length - 1)] = builder_ItemFdt_EnumeratorEntry;
                            break;
                    }
                }
                if (reader.LocalName=="StatusInformation" && reader.NodeType==System.Xml.XmlNodeType.EndElement && XmlDepth_1==reader.Depth) {
                    return;
                }
            }
        }
        public void CopyTo(Fdt_StatusInformation destination) {
            destination.fdt_nodeIdField = fdt_nodeIdField;
            destination.fdt_readAccessField = fdt_readAccessField;
            destination.fdt_readAccessFieldSpecified = fdt_readAccessFieldSpecified;
            destination.fdt_writeAccessField = fdt_writeAccessField;
            destination.fdt_writeAccessFieldSpecified = fdt_writeAccessFieldSpecified;

            foreach (Fdt_EnumeratorEntry element in fdt_EnumeratorEntryField) {
                var newItem = new Fdt_EnumeratorEntry();
                element.CopyTo(newItem);
                int oldLength = destination.fdt_EnumeratorEntryField.Length;
                System.Array.Resize(ref destination.fdt_EnumeratorEntryField, oldLength + 1);
                destination.fdt_EnumeratorEntryField[oldLength] = newItem;
            }
        }
    }
}
