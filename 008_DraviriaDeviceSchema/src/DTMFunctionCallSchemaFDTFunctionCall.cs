namespace Draviria.DeviceSchema
{
    /// <remarks/>
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	public class DTMFunctionCallSchemaFDTFunctionCall {
		
		private AppId_ApplicationId[] appId_ApplicationIdField;
		
		private string fdt_nodeIdField;
		
		private int func_functionIdField;
		
		private bool func_functionIdFieldSpecified;
		
		private string ops_operationPhaseField;
		
		/// <remarks/>
		[System.Xml.Serialization.XmlElementAttribute("ApplicationId", Namespace="x-schema:FDTApplicationIdSchema.xml")]
		public AppId_ApplicationId[] ApplicationId {
			get {
				return this.appId_ApplicationIdField;
			}
			set {
				this.appId_ApplicationIdField = value;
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
		[System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:DTMFunctionsSchema.xml")]
		public int functionId {
			get {
				return this.func_functionIdField;
			}
			set {
				this.func_functionIdField = value;
			}
		}
		
		/// <remarks/>
		[System.Xml.Serialization.XmlIgnoreAttribute()]
		public bool functionIdSpecified {
			get {
				return this.func_functionIdFieldSpecified;
			}
			set {
				this.func_functionIdFieldSpecified = value;
			}
		}
		
		/// <remarks/>
		[System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTOperationPhaseSchema.xml")]
		public string operationPhase {
			get {
				return this.ops_operationPhaseField;
			}
			set {
				this.ops_operationPhaseField = value;
			}
		}

        public DTMFunctionCallSchemaFDTFunctionCall()
        {
            appId_ApplicationIdField = new AppId_ApplicationId[0];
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
                        case "functionId":
                            if (reader.Value != string.Empty)
                            {
                                this.func_functionIdField = reader.ReadContentAsInt();
                                this.func_functionIdFieldSpecified = true;
                            }
                            break;
                        case "operationPhase":
                            this.ops_operationPhaseField = reader.Value;
                            break;
                    }
            }

            while ((isStartElement) ? false : reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                    switch (reader.LocalName)
                    {
                        case "ApplicationId":
                            AppId_ApplicationId appId = new AppId_ApplicationId();
                            appId.Deserialize(ref reader);
                            System.Array.Resize(ref this.appId_ApplicationIdField, this.appId_ApplicationIdField.Length + 1);
                            this.appId_ApplicationIdField[this.appId_ApplicationIdField.Length - 1] = appId;
                            break;
                    }
                if (reader.LocalName == "FDTFunctionCall" && reader.NodeType == System.Xml.XmlNodeType.EndElement && depthValue == reader.Depth)
                    return;
            }
        }
	}
}
