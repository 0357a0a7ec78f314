namespace Draviria.DeviceSchema
{
    using System.Xml.Serialization;
    using System.Xml;
    using System.IO;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMSystemTagListSchema {
        
        private string xmlText;
        
        [System.Xml.Serialization.XmlElementAttribute("FDT", typeof(DTMSystemTagListSchemaFDT), Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public DTMSystemTagListSchemaFDT Items
        {
            get
            {
                return ((DTMSystemTagListSchemaFDT)(this.itemsField));
            }
            set
            {
                this.itemsField = value;
            }
        }
        private DTMSystemTagListSchemaFDT itemsField;
        
        private string[,] schemasName;
        public string[,] SchemasName
        {
            get
            {
                return this.schemasName;
            }
        }
        public string XmlText
        {
            get
            {
                return this.xmlText;
            }
        }
        public DTMSystemTagListSchema() {
            string[,] schemasArray = new string[2,2];
            schemasArray[0,0] = @"";
            schemasArray[0,1] = @"DTMSystemTagListSchema.xml";
            schemasArray[1,0] = @"fdt";
            schemasArray[1,1] = @"FDTDataTypesSchema.xml";
            this.schemasName = schemasArray;
            this.itemsField = new DTMSystemTagListSchemaFDT();

        }

        public void Deserialize( string parametersXml )
        {
            xmlText=parametersXml;
            XdrSchemaXmlDocument xmlDoc = new XdrSchemaXmlDocument(schemasName);
            xmlDoc.LoadXmlDoc(parametersXml);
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
                            this.itemsField = new DTMSystemTagListSchemaFDT();
                            ((DTMSystemTagListSchemaFDT)(this.itemsField)).Deserialize(ref xmlReader);
                            break;
                    }
                }
                if (xmlReader.LocalName == "FDT" && xmlReader.NodeType == System.Xml.XmlNodeType.EndElement)
                {
                    return;
                }
            }
       }

        static private XmlSerializer serializer = new XmlSerializer(typeof(DTMSystemTagListSchemaFDT));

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
            DTMSystemTagListSchema.serializer.Serialize(sw, this.itemsField, ns);
            return sw.ToString();
        }

    }
    
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(ElementName="FDT", Namespace="x-schema:DTMSystemTagListSchema.xml", IsNullable=false)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMSystemTagListSchemaFDT {
        
        [System.Xml.Serialization.XmlElementAttribute("DtmParentList", typeof(DTMSystemTagListSchemaDtmParentList))]
        [System.Xml.Serialization.XmlElementAttribute("DtmChildList", typeof(DTMSystemTagListSchemaDtmChildList))]
        public object[] GroupInDTMSystemTagListSchemaFDT
        {
            get
            {
                return this.groupInDTMSystemTagListSchemaFDTField;
            }
            set
            {
                this.groupInDTMSystemTagListSchemaFDTField = value;
            }
        }
        private object[] groupInDTMSystemTagListSchemaFDTField;
        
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
        private string fdt_nodeIdField;

        public DTMSystemTagListSchemaFDT() {
            groupInDTMSystemTagListSchemaFDTField=new object[0];
        }
        internal void Deserialize(ref XmlNodeReader reader)
        {
            bool isEmptyElement = reader.IsEmptyElement;
            int Depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    string name;

                    switch (name = reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                    }
                }
            }
            while (!isEmptyElement && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    string name;

                    switch (name = reader.LocalName)
                    {
                        case "DtmChildList":
                        {
                            DTMSystemTagListSchemaDtmChildList dtmChildList =  new DTMSystemTagListSchemaDtmChildList();
                            dtmChildList.Deserialize(ref reader);
                            System.Array.Resize(ref this.groupInDTMSystemTagListSchemaFDTField,
this.groupInDTMSystemTagListSchemaFDTField.Length + 1);
                            this.groupInDTMSystemTagListSchemaFDTField[this.groupInDTMSystemTagListSchemaFDTField
.Length - 1] = dtmChildList;
                            break;
                        }
                        case "DtmParentList":
                        {
                            DTMSystemTagListSchemaDtmParentList dtmParentList =  new DTMSystemTagListSchemaDtmParentList();
                            dtmParentList.Deserialize(ref reader);
                            System.Array.Resize(ref this.groupInDTMSystemTagListSchemaFDTField,
this.groupInDTMSystemTagListSchemaFDTField.Length + 1);
                            this.groupInDTMSystemTagListSchemaFDTField[this.groupInDTMSystemTagListSchemaFDTField
.Length - 1] = dtmParentList;
                            break;
                        }
                    }
                }
                if (reader.LocalName == "FDT" && reader.NodeType == System.Xml.XmlNodeType.EndElement && Depth == reader.Depth)
                {
                    return;
                }
            }
        }
}
    
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMSystemTagListSchemaDtmChildList {
        [System.Xml.Serialization.XmlElementAttribute("DtmSystemTagList")]
        public DTMSystemTagListSchemaDtmSystemTagList[] DtmSystemTagList
        {
            get
            {
                return this.dtmSystemTagListField;
            }
            set
            {
                this.dtmSystemTagListField = value;
            }
        }
        private DTMSystemTagListSchemaDtmSystemTagList[] dtmSystemTagListField;
        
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
        private string fdt_nodeIdField;

        public DTMSystemTagListSchemaDtmChildList() {
            dtmSystemTagListField=new DTMSystemTagListSchemaDtmSystemTagList[0];
        }
        internal void Deserialize(ref XmlNodeReader reader)
        {
            bool isEmptyElement = reader.IsEmptyElement;
            int Depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    string name;

                    switch (name = reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                    }
                }
            }
            while (!isEmptyElement && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    string name;

                    switch (name = reader.LocalName)
                    {
                        case "DtmSystemTagList":
                        {
                            DTMSystemTagListSchemaDtmSystemTagList dtmSystemTagList =  new DTMSystemTagListSchemaDtmSystemTagList();
                            dtmSystemTagList.Deserialize(ref reader);
                            System.Array.Resize(ref this.dtmSystemTagListField,
this.dtmSystemTagListField.Length + 1);
                            this.dtmSystemTagListField[this.dtmSystemTagListField.Length - 1] = dtmSystemTagList;
                            break;
                        }
                    }
                }
                if (reader.LocalName == "DtmChildList" && reader.NodeType == System.Xml.XmlNodeType.EndElement && Depth == reader.Depth)
                {
                    return;
                }
            }
        }
}
    
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMSystemTagListSchemaDtmParentList {
        [System.Xml.Serialization.XmlElementAttribute("DtmSystemTagList")]
        public DTMSystemTagListSchemaDtmSystemTagList[] DtmSystemTagList
        {
            get
            {
                return this.dtmSystemTagListField;
            }
            set
            {
                this.dtmSystemTagListField = value;
            }
        }
        private DTMSystemTagListSchemaDtmSystemTagList[] dtmSystemTagListField;
        
        [System.Xml.Serialization.XmlElementAttribute("DtmPrimaryParentSystemTag")]
        public DTMSystemTagListSchemaDtmPrimaryParentSystemTag[] DtmPrimaryParentSystemTag
        {
            get
            {
                return this.dtmPrimaryParentSystemTagField;
            }
            set
            {
                this.dtmPrimaryParentSystemTagField = value;
            }
        }
        private DTMSystemTagListSchemaDtmPrimaryParentSystemTag[] dtmPrimaryParentSystemTagField;
        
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
        private string fdt_nodeIdField;

        public DTMSystemTagListSchemaDtmParentList() {
            dtmSystemTagListField=new DTMSystemTagListSchemaDtmSystemTagList[0];
            dtmPrimaryParentSystemTagField=new DTMSystemTagListSchemaDtmPrimaryParentSystemTag[0];
        }
        internal void Deserialize(ref XmlNodeReader reader)
        {
            bool isEmptyElement = reader.IsEmptyElement;
            int Depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    string name;

                    switch (name = reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                    }
                }
            }
            while (!isEmptyElement && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    string name;

                    switch (name = reader.LocalName)
                    {
                        case "DtmSystemTagList":
                        {
                            DTMSystemTagListSchemaDtmSystemTagList dtmSystemTagList =  new DTMSystemTagListSchemaDtmSystemTagList();
                            dtmSystemTagList.Deserialize(ref reader);
                            System.Array.Resize(ref this.dtmSystemTagListField,
this.dtmSystemTagListField.Length + 1);
                            this.dtmSystemTagListField[this.dtmSystemTagListField.Length - 1] = dtmSystemTagList;
                            break;
                        }
                        case "DtmPrimaryParentSystemTag":
                        {
                            DTMSystemTagListSchemaDtmPrimaryParentSystemTag dtmPrimaryParentSystemTag =  new DTMSystemTagListSchemaDtmPrimaryParentSystemTag();
                            dtmPrimaryParentSystemTag.Deserialize(ref reader);
                            System.Array.Resize(ref this.dtmPrimaryParentSystemTagField,
this.dtmPrimaryParentSystemTagField.Length + 1);
                            this.dtmPrimaryParentSystemTagField[this.dtmPrimaryParentSystemTagField.Length - 1] = dtmPrimaryParentSystemTag;
                            break;
                        }
                    }
                }
                if (reader.LocalName == "DtmParentList" && reader.NodeType == System.Xml.XmlNodeType.EndElement && Depth == reader.Depth)
                {
                    return;
                }
            }
        }
}
    
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMSystemTagListSchemaDtmSystemTagList {
        [System.Xml.Serialization.XmlElementAttribute("DtmSystemTag")]
        public DTMSystemTagListSchemaDtmSystemTag[] DtmSystemTag
        {
            get
            {
                return this.dtmSystemTagField;
            }
            set
            {
                this.dtmSystemTagField = value;
            }
        }
        private DTMSystemTagListSchemaDtmSystemTag[] dtmSystemTagField;
        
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
        private string fdt_nodeIdField;

        public DTMSystemTagListSchemaDtmSystemTagList() {
            dtmSystemTagField=new DTMSystemTagListSchemaDtmSystemTag[0];
        }
        internal void Deserialize(ref XmlNodeReader reader)
        {
            bool isEmptyElement = reader.IsEmptyElement;
            int Depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    string name;

                    switch (name = reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                    }
                }
            }
            while (!isEmptyElement && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    string name;

                    switch (name = reader.LocalName)
                    {
                        case "DtmSystemTag":
                        {
                            DTMSystemTagListSchemaDtmSystemTag dtmSystemTag =  new DTMSystemTagListSchemaDtmSystemTag();
                            dtmSystemTag.Deserialize(ref reader);
                            System.Array.Resize(ref this.dtmSystemTagField,
this.dtmSystemTagField.Length + 1);
                            this.dtmSystemTagField[this.dtmSystemTagField.Length - 1] = dtmSystemTag;
                            break;
                        }
                    }
                }
                if (reader.LocalName == "DtmSystemTagList" && reader.NodeType == System.Xml.XmlNodeType.EndElement && Depth == reader.Depth)
                {
                    return;
                }
            }
        }
}
    
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMSystemTagListSchemaDtmSystemTag {
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string systemTag
        {
            get
            {
                return this.systemTagField;
            }
            set
            {
                this.systemTagField = value;
            }
        }
        private string systemTagField;
        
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
        private string fdt_nodeIdField;
        internal void Deserialize(ref XmlNodeReader reader)
        {
            bool isEmptyElement = reader.IsEmptyElement;
            int Depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    string name;

                    switch (name = reader.LocalName)
                    {
                        case "systemTag":
                            this.systemTagField = reader.Value;
                            break;

                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                    }
                }
            }
        }
    }
    
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMSystemTagListSchemaDtmPrimaryParentSystemTag {
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string systemTag
        {
            get
            {
                return this.systemTagField;
            }
            set
            {
                this.systemTagField = value;
            }
        }
        private string systemTagField;
        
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
        private string fdt_nodeIdField;
        internal void Deserialize(ref XmlNodeReader reader)
        {
            bool isEmptyElement = reader.IsEmptyElement;
            int Depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    string name;

                    switch (name = reader.LocalName)
                    {
                        case "systemTag":
                            this.systemTagField = reader.Value;
                            break;

                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                    }
                }
            }
        }
    }
}
