namespace Draviria.DeviceSchema
{
    using System.Xml.Serialization;

    /// <remarks/>
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	public class DTMFunctionCallSchema {
		
        private DTMFunctionCallSchemaFDT[] itemsField;

        /// <remarks/>
		[System.Xml.Serialization.XmlElementAttribute("FDT", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public DTMFunctionCallSchemaFDT[] Items {
			get {
				return this.itemsField;
			}
			set {
				this.itemsField = value;
			}
		}

        private string[,] schemasName;
        private string xmlText;

        public string[,] SchemasName
        {
            get
            {
                return schemasName;
            }
        }
        public string XmlText
        {
            get
            {
                return xmlText;
            }
        }

        public DTMFunctionCallSchema()
        {
            schemasName = new string[5,2] {
                { "fdt" , "FDTDataTypesSchema.xml" },
				{ "" , "DTMFunctionCallSchema.xml" },
				{ "func" , "DTMFunctionsSchema.xml" },
				{ "appId" , "FDTApplicationIdSchema.xml" },
				{ "ops" , "FDTOperationPhaseSchema.xml" } };

            itemsField = new DTMFunctionCallSchemaFDT[0];
        }

        public void Deserialize(string infoXml)
        {
            xmlText = infoXml;
            XdrSchemaXmlDocument dataXml = new XdrSchemaXmlDocument(schemasName);
            dataXml.LoadXmlDoc(infoXml);

            System.Xml.XmlNodeReader reader = new System.Xml.XmlNodeReader(dataXml.XmlObject);

            bool isStartElement = reader.IsEmptyElement;
            while ((isStartElement) ? false : reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                    switch (reader.LocalName)
                    {
                        case "FDT":
                            DTMFunctionCallSchemaFDT est_fdt = new DTMFunctionCallSchemaFDT();
                            est_fdt.Deserialize(ref reader);
                            System.Array.Resize(ref this.itemsField, this.itemsField.Length + 1);
                            this.itemsField[this.itemsField.Length - 1] = est_fdt;
                            break;
                    }
                if (reader.LocalName == "FDT" && reader.NodeType == System.Xml.XmlNodeType.EndElement)
                    return;
            }

        }

        static System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(DTMFunctionCallSchemaFDT));
        public string SerializeXdr()
        {
            System.IO.StringWriter sw = new System.IO.StringWriter();
            System.Xml.Serialization.XmlSerializerNamespaces nsSerializer = new System.Xml.Serialization.XmlSerializerNamespaces();
            int schemasCount = schemasName.GetLength(0);
            for (int i = 0; i < schemasCount; i++)
                if (schemasName[i, 0] != string.Empty)
                    nsSerializer.Add(schemasName[i, 0], "x-schema:" + schemasName[i, 1]);

            serializer.Serialize(sw, itemsField[0], nsSerializer);
            return sw.ToString();
        }

    }
}
