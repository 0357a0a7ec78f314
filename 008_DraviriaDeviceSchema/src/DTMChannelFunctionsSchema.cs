namespace Draviria.DeviceSchema {
    using System;
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class DTMChannelFunctionsSchema
    {
        private object[] itemsField;
        public DTMChannelFunctionsSchema()
        {
            this.schemasName = new string[3, 2] { { "fdt", "FDTDataTypesSchema.xml" }, { "", "DTMChannelFunctionsSchema.xml" }, { "appId", "FDTApplicationIdSchema.xml" } };
            this.itemsField = new object[0];
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("FDT", typeof(DTMChannelFunctionsSchemaFDT), Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public object[] Items
        {
            get { return this.itemsField; }
            set { this.itemsField = value; }
        }

        public string FunctionsXmlText { get { return xmlText; } }
        private string xmlText;

        private string[,] schemasName;
        public string[,] SchemasName { get { return schemasName; } }

        public void Deserialize(string infoXml)
        {
            xmlText = infoXml;
            XdrSchemaXmlDocument doc = new XdrSchemaXmlDocument(this.schemasName);
            doc.LoadXmlDoc(infoXml);
            System.Xml.XmlNodeReader reader = new System.Xml.XmlNodeReader((System.Xml.XmlNode)doc.XmlObject);
            bool fdt_isEmptyElement = reader.IsEmptyElement;
            while (!fdt_isEmptyElement && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                    switch (reader.LocalName)
                    {
                        case "FDT":
                            DTMChannelFunctionsSchemaFDT fdt = new DTMChannelFunctionsSchemaFDT();
                            fdt.Deserialize(ref reader);
                            System.Array.Resize(ref this.itemsField, this.itemsField.Length + 1);
                            this.itemsField[this.itemsField.Length - 1] = fdt;
                            break;
                    }

                if (reader.LocalName == "FDT" && reader.NodeType == System.Xml.XmlNodeType.EndElement)
                    return;
            }
        }

        public string SerializeXdr()
        {
            System.IO.StringWriter writer = new System.IO.StringWriter();
            System.Xml.Serialization.XmlSerializerNamespaces ns = new System.Xml.Serialization.XmlSerializerNamespaces();
            int index = this.schemasName.GetLength(0);
            for (int i = 0; i < index; i++)
            {
                if (this.schemasName[i, 0] != string.Empty)
                    ns.Add(this.schemasName[i, 0], "x-schema:" + this.schemasName[i, 1]);
            }
            serializer.Serialize(writer, this.itemsField[0], ns);
            return writer.ToString();
        }
        private static System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(DTMChannelFunctionsSchemaFDT));
    }
}
