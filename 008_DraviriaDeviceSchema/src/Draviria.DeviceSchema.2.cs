namespace Draviria.DeviceSchema
{
	using System.Xml.Serialization;

	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	public class Fdt_DtmVariables
	{
		
		private Fdt_SemanticInformation[] fdt_SemanticInformationField;
		
		private object[] fdt_GroupInDtmVariables;

	    [System.Xml.Serialization.XmlElementAttribute("SemanticInformation")]
	    public Fdt_SemanticInformation[] SemanticInformation
		{
			get
			{
				return this.fdt_SemanticInformationField;
			}
			set
			{
				this.fdt_SemanticInformationField = value;
			}
		}
		
	    [System.Xml.Serialization.XmlElementAttribute("DtmVariables", typeof(Fdt_DtmVariables), Namespace="x-schema:FDTDataTypesSchema.xml")]
		[System.Xml.Serialization.XmlElementAttribute("DtmVariable", typeof(Fdt_DtmVariable), Namespace="x-schema:FDTDataTypesSchema.xml")]
	    public object[] GroupInDtmVariables
		{
			get
			{
				return this.fdt_GroupInDtmVariables;
			}
			set
			{
				this.fdt_GroupInDtmVariables = value;
			}
		}

		private string fdt_nodeIdField;
		
		private string fdt_nameField;
		
		private string fdt_descriptorField;

	    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
	    public string nodeId
		{
			get
			{
				return this.fdt_nodeIdField;
			}
			set
			{
				this.fdt_nodeIdField = value;
			}
		}
		
	    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
	    public string name
		{
			get
			{
				return this.fdt_nameField;
			}
			set
			{
				this.fdt_nameField = value;
			}
		}
		
	    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
	    public string descriptor
		{
			get
			{
				return this.fdt_descriptorField;
			}
			set
			{
				this.fdt_descriptorField = value;
			}
		}

		public Fdt_DtmVariables()
		{
			this.fdt_SemanticInformationField = new Fdt_SemanticInformation[0];
			this.fdt_GroupInDtmVariables = new object[0];
		}
		internal void Deserialize(ref System.Xml.XmlNodeReader reader)
		{
			bool isEmpty = reader.IsEmptyElement;
			int depth = reader.Depth;

			while (reader.MoveToNextAttribute())
			{
				if (reader.NodeType != System.Xml.XmlNodeType.Attribute)
				{
					continue;
				}

				switch (reader.LocalName)
				{
				case "nodeId":
					this.fdt_nodeIdField = reader.Value;
					continue;
				case "name":
					this.fdt_nameField = reader.Value;
					continue;
				case "descriptor":
					this.fdt_descriptorField = reader.Value;
					continue;
				}
			}

			while (!isEmpty && reader.Read())
			{
				if (reader.NodeType != System.Xml.XmlNodeType.Element)
				{
					if (reader.LocalName == "DtmVariables" && reader.NodeType == System.Xml.XmlNodeType.EndElement && depth == reader.Depth)
					{
						return;
					}
					continue;
				}

				switch (reader.LocalName)
				{
				case "SemanticInformation":
					Fdt_SemanticInformation semanticInformation = new Fdt_SemanticInformation();
					semanticInformation.Deserialize(ref reader);
					System.Array.Resize<Fdt_SemanticInformation>(ref this.fdt_SemanticInformationField, this.fdt_SemanticInformationField.Length + 1);
					this.fdt_SemanticInformationField[this.fdt_SemanticInformationField.Length - 1] = semanticInformation;
					break;
				case "DtmVariables":
					Fdt_DtmVariables dtmVariables = new Fdt_DtmVariables();
					dtmVariables.Deserialize(ref reader);
					System.Array.Resize<object>(ref this.fdt_GroupInDtmVariables, this.fdt_GroupInDtmVariables.Length + 1);
					this.fdt_GroupInDtmVariables[this.fdt_GroupInDtmVariables.Length - 1] = dtmVariables;
					break;
				case "DtmVariable":
					Fdt_DtmVariable dtmVariable = new Fdt_DtmVariable();
					dtmVariable.Deserialize(ref reader);
					System.Array.Resize<object>(ref this.fdt_GroupInDtmVariables, this.fdt_GroupInDtmVariables.Length + 1);
					this.fdt_GroupInDtmVariables[this.fdt_GroupInDtmVariables.Length - 1] = dtmVariable;
					break;
				}
			}
		}
		public void CopyTo(Fdt_DtmVariables destination)
		{
			destination.fdt_nodeIdField = this.fdt_nodeIdField;
			destination.fdt_nameField = this.fdt_nameField;
			destination.fdt_descriptorField = this.fdt_descriptorField;


			foreach (Fdt_SemanticInformation src in this.fdt_SemanticInformationField)
			{
				Fdt_SemanticInformation dest = new Fdt_SemanticInformation();
				src.CopyTo(dest);
				int index = destination.fdt_SemanticInformationField.Length;
				System.Array.Resize(ref destination.fdt_SemanticInformationField, index+1);
				destination.fdt_SemanticInformationField[index] = dest;
			}

			foreach (object src in this.fdt_GroupInDtmVariables)
			{
				object dest = null;
				if (src is Fdt_DtmVariables)
				{
					dest = new Fdt_DtmVariables();
					( (Fdt_DtmVariables) src).CopyTo( (Fdt_DtmVariables) dest);
				}
				if (src is Fdt_DtmVariable)
				{
					dest = new Fdt_DtmVariable();
					( (Fdt_DtmVariable) src).CopyTo( (Fdt_DtmVariable) dest);
				}
				int index = destination.fdt_GroupInDtmVariables.Length;
				System.Array.Resize(ref destination.fdt_GroupInDtmVariables, index + 1);
				destination.fdt_GroupInDtmVariables[index] = dest;
			}
		}
	}

}
namespace Draviria.DeviceSchema
{
	using System.Xml.Serialization;

	[System.SerializableAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	public class DTMOnlineCompareSchema
	{
		private string[,] schemasName;

		public DTMOnlineCompareSchema()
		{
			schemasName = new string[2, 2]
			              	{
			              		{"fdt", "FDTDataTypesSchema.xml"},
			              		{"", "DTMOnlineCompareSchema.xml"}
			              	};
		}

		private string xmlText;
		public string XmlText { get { return xmlText; } }
		private static System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof (DTMOnlineCompareSchemaFDT));
		private DTMOnlineCompareSchemaFDT itemsField;

	    [System.Xml.Serialization.XmlElementAttribute("FDT", typeof(DTMOnlineCompareSchemaFDT))]
	    public DTMOnlineCompareSchemaFDT Items
		{
			get
			{
				return this.itemsField;
			}
			set
			{
				this.itemsField = value;
			}
		}

		public void Deserialize(string infoXml)
		{
			xmlText = infoXml;
			XdrSchemaXmlDocument document = new XdrSchemaXmlDocument(schemasName);
			document.LoadXmlDoc(infoXml);
			System.Xml.XmlNodeReader nodeReader = new System.Xml.XmlNodeReader(document.XmlObject);
			bool isEmpty = nodeReader.IsEmptyElement;
			while (!isEmpty && nodeReader.Read())
			{
				if (nodeReader.NodeType == System.Xml.XmlNodeType.Element)
				{
					switch (nodeReader.LocalName)
					{
					case "FDT":
						this.itemsField = new DTMOnlineCompareSchemaFDT();
						this.itemsField.Deserialize(ref nodeReader);
					break;
					}
				}
				if (nodeReader.LocalName == "FDT" && nodeReader.NodeType == System.Xml.XmlNodeType.EndElement)
				{
					return;
				}
			}
		}

		public string SerializeXdr()
		{
			System.IO.StringWriter stringWriter = new System.IO.StringWriter();
			System.Xml.Serialization.XmlSerializerNamespaces xmlSerializerNamespaces = new System.Xml.Serialization.XmlSerializerNamespaces();
			int l = schemasName.GetLength(0);
			for (int i = 0; i < l; i++)
			{
				if (schemasName[i, 0] != string.Empty)
				{
					xmlSerializerNamespaces.Add(schemasName[i, 0], "x-schema:" + schemasName[i, 1]);
				}
			}
			serializer.Serialize(stringWriter, this.itemsField, xmlSerializerNamespaces);
			return stringWriter.ToString();
		}
	}


	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	[System.Xml.Serialization.XmlRootAttribute(ElementName="FDT", Namespace="x-schema:DTMOnlineCompareSchema.xml", IsNullable=false)]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	public class DTMOnlineCompareSchemaFDT
	{
		
		private string fdt_nodeIdField;
		
		private object groupInFDTField;

	    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
	    public string nodeId
		{
			get
			{
				return this.fdt_nodeIdField;
			}
			set
			{
				this.fdt_nodeIdField = value;
			}
		}
		
	    [System.Xml.Serialization.XmlElementAttribute("CompareResult", typeof(DTMOnlineCompareSchemaCompareResult))]
	    [System.Xml.Serialization.XmlElementAttribute("CommunicationError", typeof(Fdt_CommunicationError), Namespace="x-schema:FDTDataTypesSchema.xml")]
	    public object groupInFDT
		{
			get
			{
				return this.groupInFDTField;
			}
			set
			{
				this.groupInFDTField = value;
			}
		}
		internal void Deserialize(ref System.Xml.XmlNodeReader reader)
		{
			bool isEmpty = reader.IsEmptyElement;
			int depth = reader.Depth;

			while (reader.MoveToNextAttribute())
			{
				if (reader.NodeType != System.Xml.XmlNodeType.Attribute)
				{
					continue;
				}

				switch (reader.LocalName)
				{
				case "nodeId":
					this.fdt_nodeIdField = reader.Value;
					break;
				}
			}

			while (!isEmpty && reader.Read())
			{
				if (reader.NodeType != System.Xml.XmlNodeType.Element)
				{
					if (reader.LocalName == "FDT" && reader.NodeType == System.Xml.XmlNodeType.EndElement && depth == reader.Depth)
					{
						return;
					}
					continue;
				}

				switch (reader.LocalName)
				{
				case "CompareResult":
					DTMOnlineCompareSchemaCompareResult compareResult = new DTMOnlineCompareSchemaCompareResult();
					compareResult.Deserialize(ref reader);
					this.groupInFDTField = compareResult;
					break;
				case "CommunicationError":
					Fdt_CommunicationError communicationError = new Fdt_CommunicationError();
					communicationError.Deserialize(ref reader);
					this.groupInFDTField = communicationError;
					break;
				}
			}
		}
	}
}
namespace Draviria.DeviceSchema
{
	using System.Xml.Serialization;
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	public class DTMOnlineCompareSchemaCompareResult
	{
		
		private Fdt_StatusInformation fdt_StatusInformationField;
		
		private string fdt_nodeIdField;
		
		private string statusFlagField;

        [System.Xml.Serialization.XmlElementAttribute("StatusInformation", Namespace = "x-schema:FDTDataTypesSchema.xml")]
		public Fdt_StatusInformation StatusInformation
		{
			get { return this.fdt_StatusInformationField; }
			set { this.fdt_StatusInformationField = value; }
		}
		
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
	    public string nodeId
		{
			get { return this.fdt_nodeIdField; }
			set { this.fdt_nodeIdField = value; }
		}
		
        [System.Xml.Serialization.XmlAttributeAttribute()]
	    public string statusFlag
		{
			get { return this.statusFlagField; }
			set { this.statusFlagField = value; }
		}
		internal void Deserialize(ref System.Xml.XmlNodeReader reader)
		{
			bool isEmpty = reader.IsEmptyElement;
			int depth = reader.Depth;

			while (reader.MoveToNextAttribute())
			{
				if (reader.NodeType != System.Xml.XmlNodeType.Attribute)
				{
					continue;
				}

				switch (reader.LocalName)
				{
				case "nodeId":
					this.fdt_nodeIdField = reader.Value;
					break;
				case "statusFlag":
					this.statusFlagField = reader.Value;
					break;
				}
			}

			while (!isEmpty && reader.Read())
			{
				if (reader.NodeType != System.Xml.XmlNodeType.Element)
				{
					if (reader.LocalName == "CompareResult" && reader.NodeType == System.Xml.XmlNodeType.EndElement && depth == reader.Depth)
					{
						return;
					}
					continue;
				}

				switch (reader.LocalName)
				{
				case "StatusInformation":
					this.fdt_StatusInformationField = new Fdt_StatusInformation();
					this.fdt_StatusInformationField.Deserialize(ref reader);
					break;
				}
			}
		}
	}
}

namespace Draviria.DeviceSchema
{
	using System.Xml.Serialization;

	[System.SerializableAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	public class DTMItemListSchema
	{
		private string[,] schemasName;

		public DTMItemListSchema()
		{
			schemasName = new string[2, 2]
			              	{
			              		{"fdt", "FDTDataTypesSchema.xml"},
			              		{"", "DTMItemListSchema.xml"}
			              	};
		}

		private string xmlText;
		private static System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof (DTMItemListSchemaFDT));
		private DTMItemListSchemaFDT itemsField;

	    [System.Xml.Serialization.XmlElementAttribute("FDT", typeof(DTMItemListSchemaFDT))]
	    public DTMItemListSchemaFDT Items
		{
			get
			{
				return this.itemsField;
			}
			set
			{
				this.itemsField = value;
			}
		}

		public void Deserialize(string parametersXml)
		{
			xmlText = parametersXml;
			XdrSchemaXmlDocument document = new XdrSchemaXmlDocument(schemasName);
			document.LoadXmlDoc(parametersXml);
			System.Xml.XmlNodeReader nodeReader = new System.Xml.XmlNodeReader(document.XmlObject);
			bool isEmpty = nodeReader.IsEmptyElement;
			while (!isEmpty && nodeReader.Read())
			{
				if (nodeReader.NodeType == System.Xml.XmlNodeType.Element)
				{
					switch (nodeReader.LocalName)
					{
						case "FDT":
							this.itemsField = new DTMItemListSchemaFDT();
							this.itemsField.Deserialize(ref nodeReader);
							break;
					}
				}
				if (nodeReader.LocalName == "FDT" && nodeReader.NodeType == System.Xml.XmlNodeType.EndElement)
				{
					return;
				}
			}
		}

		public string SerializeXdr()
		{
			System.IO.StringWriter stringWriter = new System.IO.StringWriter();
			System.Xml.Serialization.XmlSerializerNamespaces xmlSerializerNamespaces = new System.Xml.Serialization.XmlSerializerNamespaces();
			int l = schemasName.GetLength(0);
			for (int i = 0; i < l; i++)
			{
				if (schemasName[i, 0] != string.Empty)
				{
					xmlSerializerNamespaces.Add(schemasName[i, 0], "x-schema:" + schemasName[i, 1]);
				}
			}
			serializer.Serialize(stringWriter, this.itemsField, xmlSerializerNamespaces);
			return stringWriter.ToString();
		}

		public void MakeWriteTemplate(System.Collections.Generic.IDictionary<string, Fdt_Variant> items)
		{
			System.DateTime now = System.DateTime.Now;
			itemsField = new DTMItemListSchemaFDT();

			DTMItemListSchemaDtmItemList temp = new DTMItemListSchemaDtmItemList();
			itemsField.groupInFDT = temp;

			DTMItemListSchemaDtmItem[] list = new DTMItemListSchemaDtmItem[items.Count];
			temp.DtmItem = list;

			int i = 0;
			foreach (string key in items.Keys)
			{
				DTMItemListSchemaDtmItem item = new DTMItemListSchemaDtmItem();
				item.id = key;

				item.GroupInDtmItem = new Fdt_Variant();
				items[key].CopyTo((Fdt_Variant) item.GroupInDtmItem);

				DTMItemListSchemaTimeStamp tempTime = new DTMItemListSchemaTimeStamp();
				item.TimeStamp = tempTime;
				tempTime.time = now;
				tempTime.timeSpecified = true;

				DTMItemListSchemaQuality tempQuality = new DTMItemListSchemaQuality();
				item.Quality = tempQuality;
				tempQuality.qualityBits = "good";

				list[i++] = item;
			}
		}

		public void MakeReadResultTemplate(System.Collections.Generic.IList<string> items, System.Collections.Generic.IDictionary<string, DTMItemListSchemaDtmItem> baseData)
		{
			System.DateTime now = System.DateTime.Now;
			itemsField = new DTMItemListSchemaFDT();

			DTMItemListSchemaDtmItemList temp = new DTMItemListSchemaDtmItemList();
			itemsField.groupInFDT = temp;

			DTMItemListSchemaDtmItem[] list = new DTMItemListSchemaDtmItem[items.Count];
			temp.DtmItem = list;

			int i = 0;
			foreach (string key in items)
			{
				DTMItemListSchemaDtmItem item = new DTMItemListSchemaDtmItem();
				item.id = key;

				if (baseData.ContainsKey(key))
				{
					if (baseData[key].GroupInDtmItem is Fdt_Variant)
					{
						item.GroupInDtmItem = new Fdt_Variant();
						( (Fdt_Variant) baseData[key].GroupInDtmItem).CopyTo( (Fdt_Variant) item.GroupInDtmItem);
					}

					if (baseData[key].GroupInDtmItem is DTMItemListSchemaItemError)
					{
						item.GroupInDtmItem = new DTMItemListSchemaItemError();
						( (DTMItemListSchemaItemError) baseData[key].GroupInDtmItem).CopyTo( (DTMItemListSchemaItemError) item.GroupInDtmItem);
					}
				}
				else
				{
					DTMItemListSchemaItemError temp1 = new DTMItemListSchemaItemError();
					DTMItemListSchemaItemErrorDescription temp2 = new DTMItemListSchemaItemErrorDescription();
					temp2.itemErrorDescription = "outOfResources";
					temp1.GroupInItemError = temp2;
					item.GroupInDtmItem = temp1;
				}

				DTMItemListSchemaTimeStamp tempTime = new DTMItemListSchemaTimeStamp();
				item.TimeStamp = tempTime;
				tempTime.time = now;
				tempTime.timeSpecified = true;

				DTMItemListSchemaQuality tempQuality = new DTMItemListSchemaQuality();
				item.Quality = tempQuality;
				tempQuality.qualityBits = "good";

				list[i++] = item;
			}
		}

		public void MakeReadTemplate(System.Collections.Generic.ICollection<string> items)
		{
			itemsField = new DTMItemListSchemaFDT();

			DTMItemListSchemaDtmItemSelectionList temp = new DTMItemListSchemaDtmItemSelectionList();
			itemsField.groupInFDT = temp;

			DTMItemListSchemaDtmItemSelection[] list = new DTMItemListSchemaDtmItemSelection[items.Count];
			temp.DtmItemSelection = list;

			int i = 0;
			foreach (string key in items)
			{
				DTMItemListSchemaDtmItemSelection item = new DTMItemListSchemaDtmItemSelection();
				item.id = key;
				list[i++] = item;
			}
		}
	}

}
namespace Draviria.DeviceSchema
{
	using System.Xml.Serialization;

	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	[System.Xml.Serialization.XmlRootAttribute(ElementName="FDT", Namespace="x-schema:DTMItemListSchema.xml", IsNullable=false)]
	public class DTMItemListSchemaFDT
	{
		private object groupInFDTField;
		private string fdt_nodeIdField;

	    [System.Xml.Serialization.XmlElementAttribute("DtmItemList", typeof(DTMItemListSchemaDtmItemList))]
		[System.Xml.Serialization.XmlElementAttribute("DtmItemSelectionList", typeof(DTMItemListSchemaDtmItemSelectionList))]
		[System.Xml.Serialization.XmlElementAttribute("DtmItemInfoList", typeof(DTMItemListSchemaDtmItemInfoList))]
	    public object groupInFDT
		{
			get
			{
				return this.groupInFDTField;
			}
			set
			{
				this.groupInFDTField = value;
			}
		}
		
	    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
	    public string nodeId
		{
			get
			{
				return this.fdt_nodeIdField;
			}
			set
			{
				this.fdt_nodeIdField = value;
			}
		}
		internal void Deserialize(ref System.Xml.XmlNodeReader reader)
		{
			bool isEmpty = reader.IsEmptyElement;
			int depth = reader.Depth;

			while (reader.MoveToNextAttribute())
			{
				if (reader.NodeType != System.Xml.XmlNodeType.Attribute)
				{
					continue;
				}

				switch (reader.LocalName)
				{
				case "nodeId":
					this.fdt_nodeIdField = reader.Value;
					break;
				}
			}

			while (!isEmpty && reader.Read())
			{
				if (reader.NodeType != System.Xml.XmlNodeType.Element)
				{
					if (reader.LocalName == "FDT" && reader.NodeType == System.Xml.XmlNodeType.EndElement && depth == reader.Depth)
					{
						return;
					}
					continue;
				}

				switch (reader.LocalName)
				{
				case "DtmItemInfoList":
					DTMItemListSchemaDtmItemInfoList dtmItemInfoList = new DTMItemListSchemaDtmItemInfoList();
					dtmItemInfoList.Deserialize(ref reader);
					this.groupInFDTField = dtmItemInfoList;
					break;
				case "DtmItemList":
					DTMItemListSchemaDtmItemList dtmItemList = new DTMItemListSchemaDtmItemList();
					dtmItemList.Deserialize(ref reader);
					this.groupInFDTField = dtmItemList;
					break;
				case "DtmItemSelectionList":
					DTMItemListSchemaDtmItemSelectionList dtmItemSelectionList = new DTMItemListSchemaDtmItemSelectionList();
					dtmItemSelectionList.Deserialize(ref reader);
					this.groupInFDTField = dtmItemSelectionList;
					break;
				}
			}
		}
	}

}
namespace Draviria.DeviceSchema
{
	using System.Xml.Serialization;

	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	public class DTMItemListSchemaDtmItemSelectionList
	{
		private DTMItemListSchemaDtmItemSelection[] dtmItemSelectionField;
		private string fdt_nodeIdField;

	    [System.Xml.Serialization.XmlElementAttribute("DtmItemSelection")]
	    public DTMItemListSchemaDtmItemSelection[] DtmItemSelection
		{
			get
			{
				return this.dtmItemSelectionField;
			}
			set
			{
				this.dtmItemSelectionField = value;
			}
		}
		
	    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
	    public string nodeId
		{
			get
			{
				return this.fdt_nodeIdField;
			}
			set
			{
				this.fdt_nodeIdField = value;
			}
		}

		public DTMItemListSchemaDtmItemSelectionList()
		{
			this.dtmItemSelectionField = new DTMItemListSchemaDtmItemSelection[0];
		}

		internal void Deserialize(ref System.Xml.XmlNodeReader reader)
		{
			bool isEmpty = reader.IsEmptyElement;
			int depth = reader.Depth;

			while (reader.MoveToNextAttribute())
			{
				if (reader.NodeType != System.Xml.XmlNodeType.Attribute)
				{
					continue;
				}

				switch (reader.LocalName)
				{
				case "nodeId":
					this.fdt_nodeIdField = reader.Value;
					break;
				}
			}

			while (!isEmpty && reader.Read())
			{
				if (reader.NodeType != System.Xml.XmlNodeType.Element)
				{
					if (reader.LocalName == "DtmItemSelectionList" && reader.NodeType == System.Xml.XmlNodeType.EndElement && depth == reader.Depth)
					{
						return;
					}
					continue;
				}

				switch (reader.LocalName)
				{
				case "DtmItemSelection":
					DTMItemListSchemaDtmItemSelection dtmItemSelection = new DTMItemListSchemaDtmItemSelection();
					dtmItemSelection.Deserialize(ref reader);
					System.Array.Resize<DTMItemListSchemaDtmItemSelection>(ref this.dtmItemSelectionField, this.dtmItemSelectionField.Length + 1);
					this.dtmItemSelectionField[this.dtmItemSelectionField.Length - 1] = dtmItemSelection;
					break;
				}
			}
		}
	}

}
namespace Draviria.DeviceSchema
{
	using System.Xml.Serialization;

	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	public class DTMItemListSchemaDtmItemList
	{
		internal void Deserialize(ref System.Xml.XmlNodeReader reader)
		{
			bool isEmpty = reader.IsEmptyElement;
			int depth = reader.Depth;

			while (reader.MoveToNextAttribute())
			{
				if (reader.NodeType != System.Xml.XmlNodeType.Attribute)
				{
					continue;
				}

				switch (reader.LocalName)
				{
				case "nodeId":
					this.fdt_nodeIdField = reader.Value;
					break;
				}
			}

			while (!isEmpty && reader.Read())
			{
				if (reader.NodeType != System.Xml.XmlNodeType.Element)
				{
					if (reader.LocalName == "DtmItemList" && reader.NodeType == System.Xml.XmlNodeType.EndElement && depth == reader.Depth)
					{
						return;
					}
					continue;
				}

				switch (reader.LocalName)
				{
				case "DtmItem":
					DTMItemListSchemaDtmItem dtmItem = new DTMItemListSchemaDtmItem();
					dtmItem.Deserialize(ref reader);
					System.Array.Resize<DTMItemListSchemaDtmItem>(ref this.dtmItemField, this.dtmItemField.Length + 1);
					this.dtmItemField[this.dtmItemField.Length - 1] = dtmItem;
					break;
				}
			}
		}

		private DTMItemListSchemaDtmItem[] dtmItemField;

	    [System.Xml.Serialization.XmlElementAttribute("DtmItem")]
	    public DTMItemListSchemaDtmItem[] DtmItem
		{
			get
			{
				return this.dtmItemField;
			}
			set
			{
				this.dtmItemField = value;
			}
		}
		private string fdt_nodeIdField;
	    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
	    public string nodeId
		{
			get
			{
				return this.fdt_nodeIdField;
			}
			set
			{
				this.fdt_nodeIdField = value;
			}
		}

		public DTMItemListSchemaDtmItemList()
		{
			this.dtmItemField = new DTMItemListSchemaDtmItem[0];
		}
	}

}
