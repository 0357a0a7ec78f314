namespace Draviria.DeviceSchema
{
    using System.Xml;
    using System.Xml.Serialization;

    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.SerializableAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    public class DTMFunctionsSchema
    {
        private object[] itemsField;
        [System.Xml.Serialization.XmlElementAttribute("FDT", typeof(DTMFunctionsSchemaFDT), Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public object[] Items
        {
            get {return this.itemsField;}
            set {this.itemsField = value;}
        }

        private string[,] schemasName;
        public string[,] SchemasName
        {
            get {return this.schemasName;}
        }

        private string xmlText;
        public string FunctionsXmlText
        {
            get {return this.xmlText;}
        }
        public DTMFunctionsSchema()
        {
            this.schemasName = new string[,]
                     {{"fdt","FDTDataTypesSchema.xml"},
                      {"",   "DTMFunctionsSchema.xml"},
                      {"appId","FDTApplicationIdSchema.xml"}};
            this.Items = new object[]{};
        }

        public void Deserialize(string functionsXml)
        {
          this.xmlText = functionsXml;
          XdrSchemaXmlDocument xmlDoc=new XdrSchemaXmlDocument(this.schemasName);
          xmlDoc.LoadXmlDoc(functionsXml);
          XmlNodeReader reader = new XmlNodeReader(xmlDoc.XmlObject);

          if (reader.IsEmptyElement)
            return;

          while (reader.Read())
          {
            if (reader.NodeType == XmlNodeType.Element)
             {
                switch (reader.LocalName)
                    {
                      case "FDT":
                        {
                          DTMFunctionsSchemaFDT item1 = new DTMFunctionsSchemaFDT();
                          item1.Deserialize(ref reader);
                          System.Array.Resize(ref this.itemsField, this.itemsField.Length + 1);
                          this.itemsField[this.itemsField.Length - 1] = item1;
                          break;
                        } 
                    }
             }
            if (reader.LocalName == "FDT" && reader.NodeType == XmlNodeType.EndElement)
              break;
          }
        } //void Deserialize(string functionsXml)

        public string SerializeXdr()
        {
          System.IO.StringWriter sw = new System.IO.StringWriter();
          XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
          int length = this.schemasName.GetLength(0);
          for(int count=0; count<length; count++)
          {
            if (this.schemasName[count,0] != string.Empty)
              ns.Add(this.schemasName[count,0], "x-schema:" + this.schemasName[count,1]);
          }
          serializer.Serialize(sw,Items[0],ns);
          return sw.ToString();
        }

        public object QueryFunction(string funcId)
        {
          object objectFunc = null;
          
          XdrSchemaXmlDocument xmlDoc=new XdrSchemaXmlDocument(this.schemasName);
          xmlDoc.LoadXmlDoc(this.xmlText);
          XmlNodeReader reader = new XmlNodeReader(xmlDoc.XmlObject);

          if (reader.IsEmptyElement)
            return null;

          while (reader.Read())
          {
            if (reader.NodeType == XmlNodeType.Element)
             {
                switch (reader.LocalName)
                    {
                      case "Function":
                        {
                          DTMFunctionsSchemaFunction func1 = new DTMFunctionsSchemaFunction();
                          func1.Deserialize(ref reader);
                          if (func1.functionIdSpecified && 
                              func1.functionId == int.Parse(funcId, System.Globalization.CultureInfo.InvariantCulture))
                            objectFunc = func1;
                          break;
                        } 
                      case "StandardFunction":
                        {
                          DTMFunctionsSchemaStandardFunction func1 = new DTMFunctionsSchemaStandardFunction();
                          func1.Deserialize(ref reader);
                          if (func1.functionIdSpecified &&
                              func1.functionId == int.Parse(funcId, System.Globalization.CultureInfo.InvariantCulture))
                            objectFunc = func1;
                          break;
                        } 
                    }
             }
            if (reader.LocalName == "FDT" && reader.NodeType == XmlNodeType.EndElement)
              break;
          }
          return objectFunc;
        }//object QueryFunction(string funcId)

        private static System.Xml.Serialization.XmlSerializer serializer =
            new System.Xml.Serialization.XmlSerializer(typeof(DTMFunctionsSchemaFDT));
    }//DTMFunctionsSchema

    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(ElementName="FDT", Namespace="x-schema:DTMFunctionsSchema.xml", IsNullable=false)]
    [System.SerializableAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    public class DTMFunctionsSchemaFDT
    {
        private DTMFunctionsSchemaFunctions[] functionsField;
        [System.Xml.Serialization.XmlElementAttribute("Functions")]
        public DTMFunctionsSchemaFunctions[] Functions
        {
            get {return this.functionsField;}
            set {this.functionsField = value;}
        }

        private string fdt_nodeIdField;
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId
        {
            get {return this.fdt_nodeIdField;}
            set {this.fdt_nodeIdField = value;}
        }
        private int defaultFunctionIdField;
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int defaultFunctionId
        {
            get {return this.defaultFunctionIdField;}
            set {this.defaultFunctionIdField = value;}
        }
        private bool defaultFunctionIdFieldSpecified;
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool defaultFunctionIdSpecified
        {
            get {return this.defaultFunctionIdFieldSpecified;}
            set {this.defaultFunctionIdFieldSpecified = value;}
        }
        public DTMFunctionsSchemaFDT()
        {
            this.Functions = new DTMFunctionsSchemaFunctions[] {};
        }

        internal void Deserialize(ref XmlNodeReader reader)
        {
          bool isEmpty = reader.IsEmptyElement;

          int currentDepth = reader.Depth; //for safety reason only

          while (reader.MoveToNextAttribute()) //read attribues
          {
              if (reader.NodeType == XmlNodeType.Attribute)
              {
                  switch (reader.LocalName)
                  {
                      case "nodeId":
                          {
                              this.nodeId = reader.Value;
                              continue;
                          }
                      case "defaultFunctionId":
                          {
                              if (reader.Value != string.Empty)
                                {
                                  this.defaultFunctionId = reader.ReadContentAsInt();
                                  this.defaultFunctionIdSpecified = true;
                                }
                              continue;
                          }
                   }
               }
           }

          while (!isEmpty && reader.Read())
          {
            if (reader.NodeType == XmlNodeType.Element)
             {
                switch (reader.LocalName)
                    {
                      case "Functions":
                        {
                          DTMFunctionsSchemaFunctions item1 = new DTMFunctionsSchemaFunctions();
                          item1.Deserialize(ref reader);
                          System.Array.Resize(ref this.functionsField, this.functionsField.Length + 1);
                          this.functionsField[this.functionsField.Length - 1] = item1;
                          break;
                        } 
                    }
             }
            if (reader.LocalName == "FDT" && reader.NodeType == XmlNodeType.EndElement && currentDepth == reader.Depth)
              break;
          }
        } //void Deserialize(ref XmlNodeReader reader)
    }//DTMFunctionsSchemaFDT

    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.SerializableAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    public class DTMFunctionsSchemaDocument
    {
        private DTMFunctionsSchemaIcon[] iconField;
        [System.Xml.Serialization.XmlElementAttribute("Icon")]
        public DTMFunctionsSchemaIcon[] Icon
        {
            get {return this.iconField;}
            set {this.iconField = value;}
        }
        //=MimeType|OpenWith
        private object[] groupInDTMFunctionsSchemaDocument;
        [System.Xml.Serialization.XmlElementAttribute("MimeType", typeof(DTMFunctionsSchemaMimeType))]
        [System.Xml.Serialization.XmlElementAttribute("OpenWith", typeof(DTMFunctionsSchemaOpenWith))]
        public object[] GroupInDocument
        {
            get {return this.groupInDTMFunctionsSchemaDocument;}
            set {this.groupInDTMFunctionsSchemaDocument = value;}
        }

        private string fdt_nodeIdField;
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId
        {
            get {return this.fdt_nodeIdField;}
            set {this.fdt_nodeIdField = value;}
        }
        private string labelField;
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string label
        {
            get {return this.labelField;}
            set {this.labelField = value;}
        }
        private string helpField;
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string help
        {
            get {return this.helpField;}
            set {this.helpField = value;}
        }
        private string pathField;
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string path
        {
            get {return this.pathField;}
            set {this.pathField = value;}
        }
        public DTMFunctionsSchemaDocument()
        {
            this.Icon = new DTMFunctionsSchemaIcon[] {};
            this.GroupInDocument = new object[] {};
        }


        internal void Deserialize(ref XmlNodeReader reader)
        {
          bool isEmpty = reader.IsEmptyElement;

          int currentDepth = reader.Depth; //for safety reason only

          while (reader.MoveToNextAttribute()) //read attribues
          {
              if (reader.NodeType == XmlNodeType.Attribute)
              {
                  switch (reader.LocalName)
                  {
                      case "nodeId":
                          {
                              this.nodeId = reader.Value;
                              continue;
                          }
                      case "label":
                          {
                              this.label = reader.Value;
                              continue;
                          }
                      case "help":
                          {
                              this.help = reader.Value;
                              continue;
                          }
                      case "path":
                          {
                              this.path = reader.Value;
                              continue;
                          }
                   }
               }
           }

          while (!isEmpty && reader.Read())
          {
            if (reader.NodeType == XmlNodeType.Element)
             {
                switch (reader.LocalName)
                    {
                      case "Icon":
                        {
                          DTMFunctionsSchemaIcon item1 = new DTMFunctionsSchemaIcon();
                          item1.Deserialize(ref reader);
                          System.Array.Resize(ref this.iconField, this.iconField.Length + 1);
                          this.iconField[this.iconField.Length - 1] = item1;
                          break;
                        }
                    case "MimeType":
                        {
                          DTMFunctionsSchemaMimeType item2 = new DTMFunctionsSchemaMimeType();
                          item2.Deserialize(ref reader);
                          System.Array.Resize(ref this.groupInDTMFunctionsSchemaDocument, this.groupInDTMFunctionsSchemaDocument.Length + 1);
                          this.groupInDTMFunctionsSchemaDocument[this.groupInDTMFunctionsSchemaDocument.Length - 1] = item2;
                          break;
                        }
                    case "OpenWith":
                        {
                          DTMFunctionsSchemaOpenWith item2 = new DTMFunctionsSchemaOpenWith();
                          item2.Deserialize(ref reader);
                          System.Array.Resize(ref this.groupInDTMFunctionsSchemaDocument, this.groupInDTMFunctionsSchemaDocument.Length + 1);
                          this.groupInDTMFunctionsSchemaDocument[this.groupInDTMFunctionsSchemaDocument.Length - 1] = item2;
                          break;
                        }
                    }
             }
            if (reader.LocalName == "Document" && reader.NodeType == XmlNodeType.EndElement && currentDepth == reader.Depth)
              break;
          }
        } //void Deserialize(ref XmlNodeReader reader)
    }//DTMFunctionsSchemaDocument

    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.SerializableAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    public class DTMFunctionsSchemaFunctions
    {
        private DTMFunctionsSchemaStatus[] statusField;
        [System.Xml.Serialization.XmlElementAttribute("Status")]
        public DTMFunctionsSchemaStatus[] Status
        {
            get {return this.statusField;}
            set {this.statusField = value;}
        }
        
        //=choice Single / Collection

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public object[] GroupSingle
        {
          get
          {
            System.Collections.Generic.List<object> list = new System.Collections.Generic.List<object>();
            foreach (object obj in this.groupInDTMFunctionsSchemaFunctions)
            {
              if (obj is DTMFunctionsSchemaFunction)
                list.Add(obj as DTMFunctionsSchemaFunction);
              else if (obj is DTMFunctionsSchemaDocument)
                list.Add(obj as DTMFunctionsSchemaDocument);
              else if (obj is DTMFunctionsSchemaStandardFunction)
                list.Add(obj as DTMFunctionsSchemaStandardFunction);
            }
            return list.ToArray();
          }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public object[] GroupCollection
        {
          get
          {
            System.Collections.Generic.List<object> list = new System.Collections.Generic.List<object>();
            foreach (object obj in this.groupInDTMFunctionsSchemaFunctions)
            {
              if (obj is DTMFunctionsSchemaFunctions)
                list.Add(obj as DTMFunctionsSchemaFunctions);
              else if (obj is DTMFunctionsSchemaStandardFunctions)
                list.Add(obj as DTMFunctionsSchemaStandardFunctions);
            }
            return list.ToArray();
          }
        }

        private object[] groupInDTMFunctionsSchemaFunctions;
        [System.Xml.Serialization.XmlElementAttribute("StandardFunctions", typeof(DTMFunctionsSchemaStandardFunctions))]
        [System.Xml.Serialization.XmlElementAttribute("Functions", typeof(DTMFunctionsSchemaFunctions))]
        [System.Xml.Serialization.XmlElementAttribute("StandardFunction", typeof(DTMFunctionsSchemaStandardFunction))]
        [System.Xml.Serialization.XmlElementAttribute("Document", typeof(DTMFunctionsSchemaDocument))]
        [System.Xml.Serialization.XmlElementAttribute("Function", typeof(DTMFunctionsSchemaFunction))]
        public object[] Group
        {
            get {return this.groupInDTMFunctionsSchemaFunctions;}
            set {this.groupInDTMFunctionsSchemaFunctions = value;}
        }

        private string fdt_nodeIdField;
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId
        {
            get {return this.fdt_nodeIdField;}
            set {this.fdt_nodeIdField = value;}
        }
        private string labelField;
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string label
        {
            get {return this.labelField;}
            set {this.labelField = value;}
        }
        private string fdt_nameField;
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string name
        {
            get {return this.fdt_nameField;}
            set {this.fdt_nameField = value;}
        }
        private string helpField;
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string help
        {
            get {return this.helpField;}
            set {this.helpField = value;}
        }
        private uint moduleIdField;
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public uint moduleId
        {
            get {return this.moduleIdField;}
            set {this.moduleIdField = value;}
        }
        private bool moduleIdFieldSpecified;
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool moduleIdSpecified
        {
            get {return this.moduleIdFieldSpecified;}
            set {this.moduleIdFieldSpecified = value;}
        }
        public DTMFunctionsSchemaFunctions()
        {
            this.Status = new DTMFunctionsSchemaStatus[] {};
            this.Group = new object[] {};
        }

        internal void Deserialize(ref XmlNodeReader reader)
        {
          bool isEmpty = reader.IsEmptyElement;

          int currentDepth = reader.Depth; //for safety reason only

          while (reader.MoveToNextAttribute()) //read attribues
          {
              if (reader.NodeType == XmlNodeType.Attribute)
              {
                  switch (reader.LocalName)
                  {
                      case "nodeId":
                          {
                              this.nodeId = reader.Value;
                              continue;
                          }
                      case "label":
                          {
                              this.label = reader.Value;
                              continue;
                          }
                      case "name":
                          {
                              this.name = reader.Value;
                              continue;
                          }
                      case "help":
                          {
                              this.help = reader.Value;
                              continue;
                          }
                      case "moduleId":
                          {
                              if (reader.Value != string.Empty)
                                {
                                  this.moduleId = (uint)reader.ReadContentAsLong();
                                  this.moduleIdSpecified = true;
                                }
                              continue;
                          }
                   }
               }
           }

          while (!isEmpty && reader.Read())
          {
            if (reader.NodeType == XmlNodeType.Element)
             {
                switch (reader.LocalName)
                    {
                      case "Status":
                        {
                          DTMFunctionsSchemaStatus item1 = new DTMFunctionsSchemaStatus();
                          item1.Deserialize(ref reader);
                          System.Array.Resize(ref this.statusField, this.statusField.Length + 1);
                          this.statusField[this.statusField.Length - 1] = item1;
                          break;
                        }
                      case "Function":
                        {
                          DTMFunctionsSchemaFunction item2 = new DTMFunctionsSchemaFunction();
                          item2.Deserialize(ref reader);
                          System.Array.Resize(ref this.groupInDTMFunctionsSchemaFunctions, this.groupInDTMFunctionsSchemaFunctions.Length + 1);
                          this.groupInDTMFunctionsSchemaFunctions[this.groupInDTMFunctionsSchemaFunctions.Length - 1] = item2;
                          break;
                        }
                      case "Document":
                        {
                        DTMFunctionsSchemaDocument item2 = new DTMFunctionsSchemaDocument();
                        item2.Deserialize(ref reader);
                        System.Array.Resize(ref this.groupInDTMFunctionsSchemaFunctions, this.groupInDTMFunctionsSchemaFunctions.Length + 1);
                        this.groupInDTMFunctionsSchemaFunctions[this.groupInDTMFunctionsSchemaFunctions.Length - 1] = item2;
                          break;
                        }
                      case "StandardFunction":
                        {
                        DTMFunctionsSchemaStandardFunction item2 = new DTMFunctionsSchemaStandardFunction();
                        item2.Deserialize(ref reader);
                        System.Array.Resize(ref this.groupInDTMFunctionsSchemaFunctions, this.groupInDTMFunctionsSchemaFunctions.Length + 1);
                        this.groupInDTMFunctionsSchemaFunctions[this.groupInDTMFunctionsSchemaFunctions.Length - 1] = item2;
                          break;
                        }
                      case "Functions":
                        {
                        DTMFunctionsSchemaFunctions item2 = new DTMFunctionsSchemaFunctions();
                        item2.Deserialize(ref reader);
                        System.Array.Resize(ref this.groupInDTMFunctionsSchemaFunctions, this.groupInDTMFunctionsSchemaFunctions.Length + 1);
                        this.groupInDTMFunctionsSchemaFunctions[this.groupInDTMFunctionsSchemaFunctions.Length - 1] = item2;
                          break;
                        }
                      case "StandardFunctions":
                        {
                        DTMFunctionsSchemaStandardFunctions item2 = new DTMFunctionsSchemaStandardFunctions();
                        item2.Deserialize(ref reader);
                        System.Array.Resize(ref this.groupInDTMFunctionsSchemaFunctions, this.groupInDTMFunctionsSchemaFunctions.Length + 1);
                        this.groupInDTMFunctionsSchemaFunctions[this.groupInDTMFunctionsSchemaFunctions.Length - 1] = item2;
                          break;
                        }
                    }
             }
            if (reader.LocalName == "Functions" && reader.NodeType == XmlNodeType.EndElement && currentDepth == reader.Depth)
              break;
          }
        } //void Deserialize(ref XmlNodeReader reader)
    }//DTMFunctionsSchemaFunctions
}
