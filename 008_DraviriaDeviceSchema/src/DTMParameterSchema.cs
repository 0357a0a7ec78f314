namespace Draviria.DeviceSchema
{
    using System.Xml.Serialization;
    using System.Collections.Generic;
    /// <remarks/>
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	public class DTMParameterSchema {
		
		private object[] itemsField;
		
		/// <remarks/>
		[System.Xml.Serialization.XmlElementAttribute("FDT", typeof(DTMParameterSchemaFDT), Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public object[] Items {
			get {
				return this.itemsField;
			}
			set {
				this.itemsField = value;
			}
		}



        private string[,] schemasName;

        public IDictionary<string, Fdt_DtmVariables> VariablesList
        {
            get
            {
                return this.variablesList;
            }
        }
        public IDictionary<string, Fdt_DtmVariable> VariableList
        {
            get
            {
                return this.variableList;
            }
        }

        public Fdt_DtmDeviceType CurrentDeviceType
        {
            get
            {
                return currentDeviceType;
            }
            set
            {
                currentDeviceType = value;
            }
        }

        public Fdt_DtmVariables Variables
        {
            get
            {
                return variables;
            }
        }

        Fdt_DtmDeviceType currentDeviceType;
        Fdt_DtmVariables variables;
        IDictionary<string, Fdt_DtmVariables> variablesList;
        IDictionary<string, Fdt_DtmVariable> variableList;

        public DTMParameterSchema()
        {
            this.schemasName = new string[3, 2] {
				{ "fdt", "FDTDataTypesSchema.xml"},
				{ "mb", "HITModbusAddressSchema.xml"},
				{ "", "DTMParameterSchema.xml"} };

            this.variablesList = new Dictionary<string, Fdt_DtmVariables>();
            this.variableList = new Dictionary<string, Fdt_DtmVariable>();

            itemsField = new object[0];
        }

        public void Deserialize(string parametersXml)
        {
            XdrSchemaXmlDocument dataXml = new XdrSchemaXmlDocument(schemasName);
            dataXml.LoadXmlDoc(parametersXml);

            System.Xml.XmlNodeReader reader = new System.Xml.XmlNodeReader(dataXml.XmlObject);

            bool isStartElement = reader.IsEmptyElement;
            while ((isStartElement) ? false : reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                    switch (reader.LocalName)
                    {
                        case "FDT":
                            DTMParameterSchemaFDT fdt = new DTMParameterSchemaFDT();
                            fdt.Deserialize(ref reader);
                            System.Array.Resize(ref this.itemsField, this.itemsField.Length + 1);
                            this.itemsField[this.itemsField.Length - 1] = fdt;
                            break;
                    }
                if (reader.LocalName == "FDT" && reader.NodeType == System.Xml.XmlNodeType.EndElement)
                    break;
            }

            this.Arrangement();
        }

        static System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(DTMParameterSchemaFDT));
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

        void Arrangement()
        {
            currentDeviceType = ((DTMParameterSchemaFDT)this.Items[0]).DtmDeviceType;

            if (((DTMParameterSchemaFDT)this.Items[0]).DtmDevice.ExportedVariables.Length > 0)
            {
                this.variables = ((DTMParameterSchemaFDT)this.Items[0]).DtmDevice.ExportedVariables[0].DtmVariables;
                this.variablesList.Add(this.variables.name, this.variables);
                this.MakeList(this.variables.GroupInDtmVariables, this.variablesList, this.variableList);
            }
        }

        public void Reflesh()
        {
            this.variablesList.Clear();
            this.variableList.Clear();
            this.Arrangement();
        }

        public void CopyTo(DTMParameterSchema destination)
        {
            DTMParameterSchemaFDT fdtData;
            int destItemCount;

            foreach (DTMParameterSchemaFDT data in itemsField)
            {
                fdtData = new DTMParameterSchemaFDT();
                data.CopyTo(fdtData);

                destItemCount = destination.itemsField.Length;
                System.Array.Resize(ref destination.itemsField, destItemCount + 1);
                destination.itemsField[destItemCount] = fdtData;
            }

            destination.Arrangement();
        }

        void MakeList(
           object[] dtmVariables,
           IDictionary<string, Fdt_DtmVariables> vasList,
           IDictionary<string, Fdt_DtmVariable> varList)
        {
            System.Type type;
            Fdt_DtmVariable variable;
            Fdt_DtmVariables variables;

            foreach (object data in dtmVariables)
            {
                type = data.GetType();

                if (type == typeof(Fdt_DtmVariable))
                {
                    variable = (Fdt_DtmVariable)data;
                    varList.Add(variable.name, variable);
                }

                if (type == typeof(Fdt_DtmVariables))
                {
                    variables = (Fdt_DtmVariables)data;
                    vasList.Add(variables.name, variables);
                    this.MakeList(variables.GroupInDtmVariables, vasList, varList);
                }
            }
        }

    }
}
