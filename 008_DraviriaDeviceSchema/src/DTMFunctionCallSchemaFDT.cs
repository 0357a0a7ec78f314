namespace Draviria.DeviceSchema
{
    using System.Xml.Serialization;

    /// <remarks/>
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlRootAttribute("FDT", Namespace="x-schema:DTMFunctionCallSchema.xml", IsNullable=false)]
	public class DTMFunctionCallSchemaFDT {
		
        private DTMFunctionCallSchemaFDTFunctionCall[] fDTFunctionCallField;

        private string fdt_nodeIdField;

        /// <remarks/>
		[System.Xml.Serialization.XmlElementAttribute("FDTFunctionCall")]
		public DTMFunctionCallSchemaFDTFunctionCall[] FDTFunctionCall {
			get {
				return this.fDTFunctionCallField;
			}
			set {
				this.fDTFunctionCallField = value;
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

        public DTMFunctionCallSchemaFDT()
        {
            fDTFunctionCallField = new DTMFunctionCallSchemaFDTFunctionCall[0];
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool isStartElement = reader.IsEmptyElement;
            int depthValue = reader.Depth;

            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                    }
            }

            while ((isStartElement) ? false : reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                    switch (reader.LocalName)
                    {
                        case "FDTFunctionCall":
                            DTMFunctionCallSchemaFDTFunctionCall fdt_fdFuncCal = new DTMFunctionCallSchemaFDTFunctionCall();
                            fdt_fdFuncCal.Deserialize(ref reader);
                            System.Array.Resize(ref this.fDTFunctionCallField, this.fDTFunctionCallField.Length + 1);
                            this.fDTFunctionCallField[this.fDTFunctionCallField.Length - 1] = fdt_fdFuncCal;
                            break;
                    }
                if (reader.LocalName == "FDT" && reader.NodeType == System.Xml.XmlNodeType.EndElement && depthValue == reader.Depth)
                    return;
            }
        }
    }
}
