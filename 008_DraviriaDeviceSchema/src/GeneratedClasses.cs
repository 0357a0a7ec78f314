using System.Xml.Serialization;

namespace Draviria.DeviceSchema
{
    // The channel functions document reuses the Status and Icon elements of DTMFunctionsSchema.
    using DTMChannelFunctionsSchemaStatus = DTMFunctionsSchemaStatus;
    using DTMChannelFunctionsSchemaIcon = DTMFunctionsSchemaIcon;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMChannelFunctionsSchemaFunctions
    {

        private DTMChannelFunctionsSchemaStatus[] statusField;

        private object[] groupSingleInFunctions;

        private object[] groupCollectionInFunctions;

        private string fdt_nodeIdField;

        private string labelField;

        private string fdt_nameField;

        private string helpField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Status")]
        public DTMChannelFunctionsSchemaStatus[] Status
        {
            get
            {
                return this.statusField;
            }
            set
            {
                this.statusField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Function", typeof(DTMChannelFunctionsSchemaFunction))]
        [System.Xml.Serialization.XmlElementAttribute("StandardFunction", typeof(DTMChannelFunctionsSchemaStandardFunction))]
        [System.Xml.Serialization.XmlElementAttribute("Document", typeof(DTMChannelFunctionsSchemaDocument))]
        public object[] GroupSingle
        {
            get
            {
                return this.groupSingleInFunctions;
            }
            set
            {
                this.groupSingleInFunctions = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Functions", typeof(DTMChannelFunctionsSchemaFunctions))]
        [System.Xml.Serialization.XmlElementAttribute("StandardFunctions", typeof(DTMChannelFunctionsSchemaStandardFunctions))]
        public object[] GroupCollection
        {
            get
            {
                return this.groupCollectionInFunctions;
            }
            set
            {
                this.groupCollectionInFunctions = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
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

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string label
        {
            get
            {
                return this.labelField;
            }
            set
            {
                this.labelField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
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

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string help
        {
            get
            {
                return this.helpField;
            }
            set
            {
                this.helpField = value;
            }
        }

        /// <remarks/>
        public DTMChannelFunctionsSchemaFunctions()
        {
            this.statusField = new DTMChannelFunctionsSchemaStatus[0];
            this.groupSingleInFunctions = new object[0];
            this.groupCollectionInFunctions = new object[0];
        }


        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            // Read through all attributes
            bool isEmptyElement = reader.IsEmptyElement;
            int entryDepth = reader.Depth;
            System.Xml.XmlNodeType root = System.Xml.XmlNodeType.Attribute;

            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == root)
                {
                    switch (reader.LocalName)                // Determin which property we are in based on Xml
                    {
                        case "nodeId":
                            this.nodeId = (reader.Value);
                            break;
                        case "label":
                            this.label = (reader.Value);
                            break;
                        case "name":
                            this.name = (reader.Value);
                            break;
                        case "help":
                            this.help = (reader.Value);
                            break;
                    }
                }
            }

            // Read through all elements
            while (!isEmptyElement && reader.Read())
            {
                // Create object for element, Because we have to create the object anyway we resulve Type->prefered->serializer in the process
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {

                    switch (reader.LocalName)
                    {
                        case "Status":
                            DTMChannelFunctionsSchemaStatus p = new DTMChannelFunctionsSchemaStatus();
                            p.Deserialize(ref reader);
                            System.Array.Resize(ref this.statusField, this.statusField.Length + 1);
                            statusField[statusField.Length - 1] = p;
                            break;
                        case "Function":
                            DTMChannelFunctionsSchemaFunction function = new DTMChannelFunctionsSchemaFunction();
                            function.Deserialize(ref reader);
                            System.Array.Resize(ref this.groupSingleInFunctions, this.groupSingleInFunctions.Length + 1);
                            groupSingleInFunctions[groupSingleInFunctions.Length - 1] = function;
                            break;
                        case "Document":
                            DTMChannelFunctionsSchemaDocument document = new DTMChannelFunctionsSchemaDocument();
                            document.Deserialize(ref reader);
                            System.Array.Resize(ref this.groupSingleInFunctions, this.groupSingleInFunctions.Length + 1);
                            groupSingleInFunctions[groupSingleInFunctions.Length - 1] = document;
                            break;
                        case "StandardFunction":
                            DTMChannelFunctionsSchemaStandardFunction standardFunction = new DTMChannelFunctionsSchemaStandardFunction();
                            standardFunction.Deserialize(ref reader);
                            System.Array.Resize(ref this.groupSingleInFunctions, this.groupSingleInFunctions.Length + 1);
                            groupSingleInFunctions[groupSingleInFunctions.Length - 1] = standardFunction;
                            break;
                        case "Functions":
                            DTMChannelFunctionsSchemaFunctions functions = new DTMChannelFunctionsSchemaFunctions();
                            functions.Deserialize(ref reader);
                            System.Array.Resize(ref this.groupCollectionInFunctions, this.groupCollectionInFunctions.Length + 1);
                            groupCollectionInFunctions[groupCollectionInFunctions.Length - 1] = functions;
                            break;
                        case "StandardFunctions":
                            DTMChannelFunctionsSchemaStandardFunctions standardFunctions = new DTMChannelFunctionsSchemaStandardFunctions();
                            standardFunctions.Deserialize(ref reader);
                            System.Array.Resize(ref this.groupCollectionInFunctions, this.groupCollectionInFunctions.Length + 1);
                            groupCollectionInFunctions[groupCollectionInFunctions.Length - 1] = standardFunctions;
                            break;
                    }
                }

                //when EndElement check if current element closes Type
                if (reader.LocalName == "Functions" && reader.NodeType == System.Xml.XmlNodeType.EndElement
                    && entryDepth == reader.Depth) { break; }
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMChannelFunctionsSchemaDocument
    {

        private DTMChannelFunctionsSchemaIcon[] iconField;

        private object[] groupInDocument;

        private string fdt_nodeIdField;

        private string labelField;

        private string helpField;

        private string pathField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Icon")]
        public DTMChannelFunctionsSchemaIcon[] Icon
        {
            get
            {
                return this.iconField;
            }
            set
            {
                this.iconField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("OpenWith", typeof(DTMChannelFunctionsSchemaOpenWith))]
        [System.Xml.Serialization.XmlElementAttribute("MimeType", typeof(DTMChannelFunctionsSchemaMimeType))]
        public object[] GroupInDocument
        {
            get
            {
                return this.groupInDocument;
            }
            set
            {
                this.groupInDocument = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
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

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string label
        {
            get
            {
                return this.labelField;
            }
            set
            {
                this.labelField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string help
        {
            get
            {
                return this.helpField;
            }
            set
            {
                this.helpField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string path
        {
            get
            {
                return this.pathField;
            }
            set
            {
                this.pathField = value;
            }
        }

        /// <remarks/>
        public DTMChannelFunctionsSchemaDocument()
        {
            this.iconField = new DTMChannelFunctionsSchemaIcon[0];
            this.GroupInDocument = new object[0];
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            // Read through all attributes
            bool isEmptyElement = reader.IsEmptyElement;
            int entryDepth = reader.Depth;
            System.Xml.XmlNodeType root = System.Xml.XmlNodeType.Attribute;

            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == root)
                {
                    switch (reader.LocalName) // Determin which property we are in based on Xml
                    {
                        case "nodeId":
                            this.nodeId = (reader.Value);
                            break;
                        case "label":
                            this.label = (reader.Value);
                            break;
                        case "help":
                            this.help = (reader.Value);
                            break;
                        case "path":
                            this.path = (reader.Value);
                            break;
                    }
                }
            }

            // Read through all elements
            while (!isEmptyElement && reader.Read())
            {
                // Create object for element, Because we have to create the object anyway we resulve Type->prefered->serializer in the process
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {

                    switch (reader.LocalName)
                    {
                        case "Icon":
                            DTMChannelFunctionsSchemaIcon p = new DTMChannelFunctionsSchemaIcon();
                            p.Deserialize(ref reader);
                            System.Array.Resize(ref this.iconField, this.iconField.Length + 1);
                            iconField[iconField.Length - 1] = p;
                            break;
                        case "MimeType":
                            DTMChannelFunctionsSchemaMimeType mimeType = new DTMChannelFunctionsSchemaMimeType();
                            mimeType.Deserialize(ref reader);
                            System.Array.Resize(ref this.groupInDocument, this.groupInDocument.Length + 1);
                            groupInDocument[groupInDocument.Length - 1] = mimeType;
                            break;
                        case "OpenWith":
                            DTMChannelFunctionsSchemaOpenWith openWith = new DTMChannelFunctionsSchemaOpenWith();
                            openWith.Deserialize(ref reader);
                            System.Array.Resize(ref this.groupInDocument, this.groupInDocument.Length + 1);
                            groupInDocument[groupInDocument.Length - 1] = openWith;
                            break;
                    }
                }

                //when EndElement check if current element closes Type
                if (reader.LocalName == "Document" && reader.NodeType == System.Xml.XmlNodeType.EndElement
                    && entryDepth == reader.Depth) { break; }
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMChannelFunctionsSchemaFunction
    {

        private DTMChannelFunctionsSchemaIcon[] iconField;

        private DTMChannelFunctionsSchemaStatus[] statusField;

        private AppId_FDTApplicationIds[] fDTApplicationIdsField;

        private string fdt_nodeIdField;

        private string labelField;

        private string fdt_nameField;

        private string helpField;

        private int printableField;

        private bool printableFieldSpecified;

        private int resizableField;

        private bool resizableFieldSpecified;

        private int functionIdField;

        private bool functionIdFieldSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Icon")]
        public DTMChannelFunctionsSchemaIcon[] Icon
        {
            get
            {
                return this.iconField;
            }
            set
            {
                this.iconField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Status")]
        public DTMChannelFunctionsSchemaStatus[] Status
        {
            get
            {
                return this.statusField;
            }
            set
            {
                this.statusField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("FDTApplicationIds", Namespace = "x-schema:FDTApplicationIdSchema.xml")]
        public AppId_FDTApplicationIds[] FDTApplicationIds
        {
            get
            {
                return this.fDTApplicationIdsField;
            }
            set
            {
                this.fDTApplicationIdsField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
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

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string label
        {
            get
            {
                return this.labelField;
            }
            set
            {
                this.labelField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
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

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string help
        {
            get
            {
                return this.helpField;
            }
            set
            {
                this.helpField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int printable
        {
            get
            {
                return this.printableField;
            }
            set
            {
                this.printableField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool printableSpecified
        {
            get
            {
                return this.printableFieldSpecified;
            }
            set
            {
                this.printableFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int resizable
        {
            get
            {
                return this.resizableField;
            }
            set
            {
                this.resizableField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool resizableSpecified
        {
            get
            {
                return this.resizableFieldSpecified;
            }
            set
            {
                this.resizableFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int functionId
        {
            get
            {
                return this.functionIdField;
            }
            set
            {
                this.functionIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool functionIdSpecified
        {
            get
            {
                return this.functionIdFieldSpecified;
            }
            set
            {
                this.functionIdFieldSpecified = value;
            }
        }

        /// <remarks/>
        public DTMChannelFunctionsSchemaFunction()
        {
            this.iconField = new DTMChannelFunctionsSchemaIcon[0];
            this.statusField = new DTMChannelFunctionsSchemaStatus[0];
            this.fDTApplicationIdsField = new AppId_FDTApplicationIds[0];
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            // Read through all attributes
            bool isEmptyElement = reader.IsEmptyElement;
            int entryDepth = reader.Depth;
            System.Xml.XmlNodeType root = System.Xml.XmlNodeType.Attribute;

            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == root)
                {

                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            {
                                this.nodeId = (reader.Value);
                                break;
                            }
                        case "label":
                            {
                                this.label = (reader.Value);
                                break;
                            }
                        case "name":
                            {
                                this.name = (reader.Value);
                                break;
                            }
                        case "help":
                            {
                                this.help = (reader.Value);
                                break;
                            }
                        case "printable":
                            {
                                if (reader.Value == "") { break; }

                                this.printable = reader.ReadContentAsInt();
                                this.printableSpecified = true;
                                break;
                            }

                        case "resizable":
                            {
                                if (reader.Value == "") { break; }

                                this.resizable = reader.ReadContentAsInt();
                                this.resizableSpecified = true;
                                break;
                            }
                        case "functionId":
                            {
                                if (reader.Value == "") { break; }

                                this.functionId = reader.ReadContentAsInt();
                                this.functionIdSpecified = true;
                                break;
                            }
                    }
                }
            }

            // Read through all elements
            while (!isEmptyElement && reader.Read())
            {
                // Create object for element, Because we have to create the object anyway we resulve Type->prefered->serializer in the process
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {

                    switch (reader.LocalName)
                    {
                        case "Icon":
                            DTMChannelFunctionsSchemaIcon p = new DTMChannelFunctionsSchemaIcon();
                            p.Deserialize(ref reader);
                            System.Array.Resize(ref this.iconField, this.iconField.Length + 1);
                            iconField[iconField.Length - 1] = p;
                            break;
                        case "Status":
                            DTMChannelFunctionsSchemaStatus status = new DTMChannelFunctionsSchemaStatus();
                            status.Deserialize(ref reader);
                            System.Array.Resize(ref this.statusField, this.statusField.Length + 1);
                            statusField[statusField.Length - 1] = status;
                            break;
                        case "FDTApplicationIds":
                            AppId_FDTApplicationIds fdtApplicationIds = new AppId_FDTApplicationIds();
                            fdtApplicationIds.Deserialize(ref reader);
                            System.Array.Resize(ref this.fDTApplicationIdsField, this.fDTApplicationIdsField.Length + 1);
                            fDTApplicationIdsField[fDTApplicationIdsField.Length - 1] = fdtApplicationIds;
                            break;
                    }
                }

                //when EndElement check if current element closes Type
                if (reader.LocalName == "Function" && reader.NodeType == System.Xml.XmlNodeType.EndElement
                    && entryDepth == reader.Depth) { break; }
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMChannelFunctionsSchemaMimeType
    {

        private string mimetypeField;

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute("mime-type")]
        public string mimetype
        {
            get
            {
                return this.mimetypeField;
            }
            set
            {
                this.mimetypeField = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            // Read through all attributes
            bool isEmptyElement = reader.IsEmptyElement;
            int entryDepth = reader.Depth;
            System.Xml.XmlNodeType root = System.Xml.XmlNodeType.Attribute;

            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == root)
                {

                    switch (reader.LocalName)
                    {
                        case "mime-type":
                            {
                                this.mimetype = (reader.Value);
                                break;
                            }
                    }
                }
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMChannelFunctionsSchemaOpenWith
    {

        private string programNameField;

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string programName
        {
            get
            {
                return this.programNameField;
            }
            set
            {
                this.programNameField = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            // Read through all attributes
            bool isEmptyElement = reader.IsEmptyElement;
            int entryDepth = reader.Depth;
            System.Xml.XmlNodeType root = System.Xml.XmlNodeType.Attribute;

            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == root)
                {

                    switch (reader.LocalName)
                    {
                        case "programName":
                            {
                                this.programName = (reader.Value);
                                break;
                            }
                    }
                }
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMChannelFunctionsSchemaStandardFunction
    {

        private DTMChannelFunctionsSchemaIcon[] iconField;

        private DTMChannelFunctionsSchemaStatus[] statusField;

        private AppId_ApplicationId[] applicationIdField;

        private string fdt_nodeIdField;

        private string fdt_nameField;

        private string helpField;

        private int functionIdField;

        private bool functionIdFieldSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Icon")]
        public DTMChannelFunctionsSchemaIcon[] Icon
        {
            get
            {
                return this.iconField;
            }
            set
            {
                this.iconField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Status")]
        public DTMChannelFunctionsSchemaStatus[] Status
        {
            get
            {
                return this.statusField;
            }
            set
            {
                this.statusField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ApplicationId", Namespace = "x-schema:FDTApplicationIdSchema.xml")]
        public AppId_ApplicationId[] ApplicationId
        {
            get
            {
                return this.applicationIdField;
            }
            set
            {
                this.applicationIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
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

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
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

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string help
        {
            get
            {
                return this.helpField;
            }
            set
            {
                this.helpField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int functionId
        {
            get
            {
                return this.functionIdField;
            }
            set
            {
                this.functionIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool functionIdSpecified
        {
            get
            {
                return this.functionIdFieldSpecified;
            }
            set
            {
                this.functionIdFieldSpecified = value;
            }
        }

        /// <remarks/>
        public DTMChannelFunctionsSchemaStandardFunction()
        {
            this.iconField = new DTMChannelFunctionsSchemaIcon[0];
            this.statusField = new DTMChannelFunctionsSchemaStatus[0];
            this.applicationIdField = new AppId_ApplicationId[0];
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            // Read through all attributes
            bool isEmptyElement = reader.IsEmptyElement;
            int entryDepth = reader.Depth;
            System.Xml.XmlNodeType root = System.Xml.XmlNodeType.Attribute;

            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == root)
                {

                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            {
                                this.nodeId = (reader.Value);
                                break;
                            }
                        case "name":
                            {
                                this.name = (reader.Value);
                                break;
                            }
                        case "help":
                            {
                                this.help = (reader.Value);
                                break;
                            }
                        case "functionId":
                            {
                                if (reader.Value == "") { break; }

                                this.functionId = reader.ReadContentAsInt();
                                this.functionIdSpecified = true;
                                break;
                            }
                    }
                }
            }

            // Read through all elements
            while (!isEmptyElement && reader.Read())
            {
                // Create object for element, Because we have to create the object anyway we resulve Type->prefered->serializer in the process
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {

                    switch (reader.LocalName)
                    {
                        case "Icon":
                            DTMChannelFunctionsSchemaIcon p = new DTMChannelFunctionsSchemaIcon();
                            p.Deserialize(ref reader);
                            System.Array.Resize(ref this.iconField, this.iconField.Length + 1);
                            iconField[iconField.Length - 1] = p;
                            break;
                        case "Status":
                            DTMChannelFunctionsSchemaStatus status = new DTMChannelFunctionsSchemaStatus();
                            status.Deserialize(ref reader);
                            System.Array.Resize(ref this.statusField, this.statusField.Length + 1);
                            statusField[statusField.Length - 1] = status;
                            break;
                        case "ApplicationId":
                            AppId_ApplicationId applicationId = new AppId_ApplicationId();
                            applicationId.Deserialize(ref reader);
                            System.Array.Resize(ref this.applicationIdField, this.applicationIdField.Length + 1);
                            applicationIdField[applicationIdField.Length - 1] = applicationId;
                            break;

                    }
                }

                //when EndElement check if current element closes Type
                if (reader.LocalName == "StandardFunction" && reader.NodeType == System.Xml.XmlNodeType.EndElement
                    && entryDepth == reader.Depth) { break; }
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMChannelFunctionsSchemaStandardFunctions
    {

        private AppId_ApplicationId[] appId_ApplicationIdField;

        private DTMChannelFunctionsSchemaStatus[] statusField;

        private object[] groupInDTMChannelFunctionsSchemaStandardFunctions;

        private string fdt_nodeIdField;

        private string fdt_nameField;

        private string helpField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ApplicationId", Namespace = "x-schema:FDTApplicationIdSchema.xml")]
        public AppId_ApplicationId[] appId_ApplicationId
        {
            get
            {
                return this.appId_ApplicationIdField;
            }
            set
            {
                this.appId_ApplicationIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Status")]
        public DTMChannelFunctionsSchemaStatus[] Status
        {
            get
            {
                return this.statusField;
            }
            set
            {
                this.statusField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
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

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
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

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string help
        {
            get
            {
                return this.helpField;
            }
            set
            {
                this.helpField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Function", typeof(DTMChannelFunctionsSchemaFunction))]
        [System.Xml.Serialization.XmlElementAttribute("Functions", typeof(DTMChannelFunctionsSchemaFunctions))]
        public object[] groupStandardFunctions
        {
            get
            {
                return this.groupInDTMChannelFunctionsSchemaStandardFunctions;
            }
            set
            {
                this.groupInDTMChannelFunctionsSchemaStandardFunctions = value;
            }
        }

        /// <remarks/>
        public DTMChannelFunctionsSchemaStandardFunctions()
        {
            this.statusField = new DTMChannelFunctionsSchemaStatus[0];
            this.appId_ApplicationIdField = new AppId_ApplicationId[0];
            this.groupInDTMChannelFunctionsSchemaStandardFunctions = new object[0];
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            // Read through all attributes
            bool isEmptyElement = reader.IsEmptyElement;
            int entryDepth = reader.Depth;
            System.Xml.XmlNodeType root = System.Xml.XmlNodeType.Attribute;

            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == root)
                {

                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            {
                                this.nodeId = (reader.Value);
                                break;
                            }
                        case "name":
                            {
                                this.name = (reader.Value);
                                break;
                            }
                        case "help":
                            {
                                this.help = (reader.Value);
                                break;
                            }

                    }
                }
            }

            // Read through all elements
            while (!isEmptyElement && reader.Read())
            {
                // Create object for element, Because we have to create the object anyway we resulve Type->prefered->serializer in the process
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {

                    switch (reader.LocalName)
                    {
                        case "ApplicationId":
                            AppId_ApplicationId p = new AppId_ApplicationId();
                            p.Deserialize(ref reader);
                            System.Array.Resize(ref this.appId_ApplicationIdField, this.appId_ApplicationIdField.Length + 1);
                            appId_ApplicationIdField[appId_ApplicationIdField.Length - 1] = p;
                            break;
                        case "Status":
                            DTMChannelFunctionsSchemaStatus status = new DTMChannelFunctionsSchemaStatus();
                            status.Deserialize(ref reader);
                            System.Array.Resize(ref this.statusField, this.statusField.Length + 1);
                            statusField[statusField.Length - 1] = status;
                            break;
                        case "Function":
                            DTMChannelFunctionsSchemaFunction function = new DTMChannelFunctionsSchemaFunction();
                            function.Deserialize(ref reader);
                            System.Array.Resize(ref this.groupInDTMChannelFunctionsSchemaStandardFunctions, this.groupInDTMChannelFunctionsSchemaStandardFunctions.Length + 1);
                            groupInDTMChannelFunctionsSchemaStandardFunctions[groupInDTMChannelFunctionsSchemaStandardFunctions.Length - 1] = function;
                            break;
                        case "Functions":
                            DTMChannelFunctionsSchemaFunctions functions = new DTMChannelFunctionsSchemaFunctions();
                            functions.Deserialize(ref reader);
                            System.Array.Resize(ref this.groupInDTMChannelFunctionsSchemaStandardFunctions, this.groupInDTMChannelFunctionsSchemaStandardFunctions.Length + 1);
                            groupInDTMChannelFunctionsSchemaStandardFunctions[groupInDTMChannelFunctionsSchemaStandardFunctions.Length - 1] = functions;
                            break;

                    }
                }

                //when EndElement check if current element closes Type
                if (reader.LocalName == "StandardFunctions" && reader.NodeType == System.Xml.XmlNodeType.EndElement
                    && entryDepth == reader.Depth) { break; }
            }
        }
    }
}
