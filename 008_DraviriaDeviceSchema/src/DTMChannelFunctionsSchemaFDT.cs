namespace Draviria.DeviceSchema {
    using System.CodeDom.Compiler;
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(ElementName="FDT", Namespace="x-schema:DTMChannelFunctionsSchema.xml", IsNullable=false)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMChannelFunctionsSchemaFDT {
        
        private DTMChannelFunctionsSchemaFunctions[] functionsField;
        
        private string fdt_nodeIdField;
        
        private int defaultFunctionIdField;
        
        private bool defaultFunctionIdFieldSpecified;
        
        public DTMChannelFunctionsSchemaFDT() {
            this.functionsField = new DTMChannelFunctionsSchemaFunctions[0];
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Functions")]
        public DTMChannelFunctionsSchemaFunctions[] Functions {
            get {
                return this.functionsField;
            }
            set {
                this.functionsField = value;
            }
        }
        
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
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int defaultFunctionId {
            get {
                return this.defaultFunctionIdField;
            }
            set {
                this.defaultFunctionIdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool defaultFunctionIdSpecified {
            get {
                return this.defaultFunctionIdFieldSpecified;
            }
            set {
                this.defaultFunctionIdFieldSpecified = value;
            }
        }
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool fdt_isEmptyElement = reader.IsEmptyElement;
            int fdt_currentDepth = reader.Depth;
        
            while (reader.MoveToNextAttribute())
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
            switch (reader.LocalName) {
                case "nodeId":
                this.fdt_nodeIdField = reader.Value;
                break;

                case "defaultFunctionId":
                if (!(reader.Value == string.Empty)) {
                    this.defaultFunctionIdField = reader.ReadContentAsInt();
                    this.defaultFunctionIdFieldSpecified = true;
                }
                break;
            }
        
            while (!fdt_isEmptyElement && reader.Read()) {
        
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                    switch (reader.LocalName) {
                    case "Functions":
                        DTMChannelFunctionsSchemaFunctions arrayfunctionsField = new DTMChannelFunctionsSchemaFunctions();
                        arrayfunctionsField.Deserialize(ref reader);
                        System.Array.Resize(ref this.functionsField, this.functionsField.Length + 1);
                        this.functionsField[this.functionsField.Length - 1] = arrayfunctionsField;
                        break;
                    }
        
                if ((reader.LocalName == "FDT" && reader.NodeType == System.Xml.XmlNodeType.EndElement) && fdt_currentDepth == reader.Depth)
                    return;
            }
        }
    }
}
