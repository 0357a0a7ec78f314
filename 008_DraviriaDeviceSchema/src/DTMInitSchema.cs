namespace Draviria.DeviceSchema
{
    using System.Xml.Serialization;
    using System.Xml;
    using System.IO;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMInitSchema {
        
        [System.Xml.Serialization.XmlElementAttribute("FDT", typeof(DTMInitSchemaFDT), Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public DTMInitSchemaFDT Items
        {
            get
            {
                return ((DTMInitSchemaFDT)(this.itemsField));
            }
            set
            {
                this.itemsField = value;
            }
        }
        private DTMInitSchemaFDT itemsField;
        
        private string[,] schemasName;
        public string[,] SchemasName
        {
            get
            {
                return this.schemasName;
            }
        }
        public DTMInitSchema() {
            string[,] schemasArray = new string[3,2];
            schemasArray[0,0] = @"fdt";
            schemasArray[0,1] = @"FDTDataTypesSchema.xml";
            schemasArray[1,0] = @"";
            schemasArray[1,1] = @"DTMInitSchema.xml";
            schemasArray[2,0] = @"dtminfo";
            schemasArray[2,1] = @"DTMInformationSchema.xml";
            this.schemasName = schemasArray;

        }

        public void Deserialize( string infoXml )
        {
            XdrSchemaXmlDocument xmlDoc = new XdrSchemaXmlDocument(schemasName);
            xmlDoc.LoadXmlDoc(infoXml);
            XmlNodeReader xmlReader = new XmlNodeReader(xmlDoc.XmlObject);
            bool isEmptyElement = xmlReader.IsEmptyElement;

            while (!isEmptyElement && xmlReader.Read())
            {
                if (xmlReader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    string name;

                    switch (name = xmlReader.LocalName)
                    {
                        case "FDT":
                            this.itemsField = new DTMInitSchemaFDT();
                            ((DTMInitSchemaFDT)(this.itemsField)).Deserialize(ref xmlReader);
                            break;
                    }
                }
                if (xmlReader.LocalName == "FDT" && xmlReader.NodeType == System.Xml.XmlNodeType.EndElement)
                {
                    return;
                }
            }
       }

        static private XmlSerializer serializer = new XmlSerializer(typeof(DTMInitSchemaFDT));

        public string SerializeXdr()
        {
            StringWriter sw = new StringWriter();
            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            int max = this.schemasName.GetLength(0);
            for (int i = 0; i < max; ++i)
            {
                if (this.schemasName[i, 0] != string.Empty)
                {
                    ns.Add(this.schemasName[i, 0], "x-schema:" + this.schemasName[i, 1]);
                }
            }
            DTMInitSchema.serializer.Serialize(sw, this.itemsField, ns);
            return sw.ToString();
        }

    }
}
