namespace Draviria.DeviceSchema {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMInformationSchema {

        private string[,] schemasName = null;
        /// <summary>
        /// Schemas of the namespaces.
        /// The first index is the number of namespace.
        /// The second index selects the prefix of namespace (0) or the schema file name (1).
        /// </summary>
        public string[,] SchemasName {
            get { return schemasName; }
        }

        private string xmlText = null;
        public string XmlText {
            get { return xmlText; }
        }

        private object[] itemsField;

        public DTMInformationSchema() {
            string[,] schemas = new string[3,2];
            schemas[0,0] = "fdt";
            schemas[0,1] = "FDTDataTypesSchema.xml";
            schemas[1,0] = "";
            schemas[1,1] = "DTMInformationSchema.xml";
            schemas[2,0] = "fdtappid";
            schemas[2,1] = "FDTApplicationIdSchema.xml";
            schemasName = schemas;
            this.itemsField = new object[0];
        }

        private static System.Xml.Serialization.XmlSerializer serializer
            = new System.Xml.Serialization.XmlSerializer(typeof(DTMInformationSchemaFDT));

        public void Deserialize(string infoXml) {
            xmlText = infoXml;
            XdrSchemaXmlDocument document = new XdrSchemaXmlDocument(schemasName);
            document.LoadXmlDoc(infoXml);

            System.Xml.XmlNodeReader reader =
                new System.Xml.XmlNodeReader(document.XmlObject);
            bool isEmptyElement = reader.IsEmptyElement;
            while (!isEmptyElement && reader.Read()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Element) {
                    switch (reader.LocalName) {
                        case "FDT":
                            DTMInformationSchemaFDT temporaryVariable = new DTMInformationSchemaFDT();
                            temporaryVariable.Deserialize(ref reader);
                            System.Array.Resize(ref this.itemsField, this.itemsField.Length + 1);
                            this.itemsField[this.itemsField.Length - 1] = temporaryVariable;
                            break;
                    }
                }

                // Forcibly break if the number of Sibling element is more than 2.
                if (reader.LocalName == "FDT"
                    && reader.NodeType == System.Xml.XmlNodeType.EndElement) {
                    return;
                }
            }
        }

        public string SerializeXdr() {
            //use XmlSerializer
            System.IO.StringWriter writer = new System.IO.StringWriter();
            System.Xml.Serialization.XmlSerializerNamespaces ns
                = new System.Xml.Serialization.XmlSerializerNamespaces();

            for (int i = 0, n = this.schemasName.GetLength(0); i < n; ++i) {
                if (this.schemasName[i,0] != string.Empty) {
                    ns.Add(this.schemasName[i, 0], "x-schema:" + this.schemasName[i, 1]);
                }
            }

            serializer.Serialize(writer, this.itemsField[0], ns);
            return writer.ToString();
        }

        public void CopyTo(DTMInformationSchema destination) {
            destination.schemasName = new string[this.schemasName.GetLength(0), this.schemasName.GetLength(1)];
            for (int i = 0; i < this.schemasName.GetLength(0); ++i) {
                for (int j = 0; j < this.schemasName.GetLength(1); ++j) {
                    destination.schemasName[i, j] = this.schemasName[i, j];
                }
            }

            destination.xmlText = this.xmlText;
            destination.itemsField = new object[this.itemsField.Length];
            for (int i = 0; i < this.itemsField.Length; ++i) {
                DTMInformationSchemaFDT temporaryItem = this.itemsField[i]  as DTMInformationSchemaFDT;
                if (temporaryItem != null) {
                    destination.itemsField[i] = new DTMInformationSchemaFDT();
                    temporaryItem.CopyTo((DTMInformationSchemaFDT)destination.itemsField[i]);
                }
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("FDT", typeof(DTMInformationSchemaFDT), Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public object[] Items {
            get {
                return this.itemsField;
            }
            set {
                this.itemsField = value;
            }
        }
    }
}
