namespace Draviria.DeviceSchema {
    using System.Xml.Serialization;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMFunctionsSchemaFunction {
        
        private DTMFunctionsSchemaIcon[] iconField;
        
        private DTMFunctionsSchemaStatus[] statusField;
        
        private AppId_FDTApplicationIds[] appId_FDTApplicationIdsField;
        
        private string fdt_nodeIdField;
        
        private string labelField;
        
        private string fdt_nameField;
        
        private string helpField;
        
        private int hasGUIField;
        
        private bool hasGUIFieldSpecified;
        
        private int printableField;
        
        private bool printableFieldSpecified;
        
        private int resizableField;
        
        private bool resizableFieldSpecified;
        
        private int functionIdField;
        
        private bool functionIdFieldSpecified;
        
        public DTMFunctionsSchemaFunction() {
            this.iconField = new DTMFunctionsSchemaIcon[0];
            this.statusField = new DTMFunctionsSchemaStatus[0];
            this.appId_FDTApplicationIdsField = new AppId_FDTApplicationIds[0];
        }
        
        [System.Xml.Serialization.XmlElementAttribute("Icon")]
        public DTMFunctionsSchemaIcon[] Icon {
            get {
                return this.iconField;
            }
            set {
                this.iconField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("Status")]
        public DTMFunctionsSchemaStatus[] Status {
            get {
                return this.statusField;
            }
            set {
                this.statusField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("FDTApplicationIds", Namespace="x-schema:FDTApplicationIdSchema.xml")]
        public AppId_FDTApplicationIds[] FDTApplicationIds {
            get {
                return this.appId_FDTApplicationIdsField;
            }
            set {
                this.appId_FDTApplicationIdsField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string label {
            get {
                return this.labelField;
            }
            set {
                this.labelField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string name {
            get {
                return this.fdt_nameField;
            }
            set {
                this.fdt_nameField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string help {
            get {
                return this.helpField;
            }
            set {
                this.helpField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int hasGUI {
            get {
                return this.hasGUIField;
            }
            set {
                this.hasGUIField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool hasGUISpecified {
            get {
                return this.hasGUIFieldSpecified;
            }
            set {
                this.hasGUIFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int printable {
            get {
                return this.printableField;
            }
            set {
                this.printableField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool printableSpecified {
            get {
                return this.printableFieldSpecified;
            }
            set {
                this.printableFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int resizable {
            get {
                return this.resizableField;
            }
            set {
                this.resizableField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool resizableSpecified {
            get {
                return this.resizableFieldSpecified;
            }
            set {
                this.resizableFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int functionId {
            get {
                return this.functionIdField;
            }
            set {
                this.functionIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool functionIdSpecified {
            get {
                return this.functionIdFieldSpecified;
            }
            set {
                this.functionIdFieldSpecified = value;
            }
        }
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            var isEmpty = reader.IsEmptyElement;
            int Depth = reader.Depth;
            while (reader.MoveToNextAttribute ())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            fdt_nodeIdField = reader.Value;
                            break;
                        case "label":
                            labelField = reader.Value;
                            break;
                       case "name":
                            fdt_nameField = reader.Value;
                            break;
                        case "help":
                            helpField = reader.Value;
                                break;
                        case "hasGUI":
                            if (reader.Value != System.String.Empty)
                            {
                                hasGUIField = reader.ReadContentAsInt();
                                hasGUIFieldSpecified = true;
                            }
                            break;
                        case "printable":
                            if (reader.Value != System.String.Empty)
                            {
                                printableField = reader.ReadContentAsInt();
                                printableFieldSpecified = true;
                            }
                            break;
                        case "resizable":
                            if (reader.Value != System.String.Empty)
                            {
                                resizableField = reader.ReadContentAsInt();
                                resizableFieldSpecified = true;
                            }
                            break;
                        case "functionId":
                            if (reader.Value != System.String.Empty)
                            {
                                functionIdField = reader.ReadContentAsInt();
                                functionIdFieldSpecified = true;
                            }
                            break;
                    }
                }
            }
            while (!isEmpty && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "Icon":
                            DTMFunctionsSchemaIcon myIcon = new DTMFunctionsSchemaIcon();
                            myIcon.Deserialize(ref reader);
                            System.Array.Resize(ref iconField, iconField.Length + 1);
                            iconField[iconField.Length - 1] = myIcon;
                            break;
                        case "Status":
                            DTMFunctionsSchemaStatus myStatus = new DTMFunctionsSchemaStatus();
                            myStatus.Deserialize(ref reader);
                            System.Array.Resize(ref statusField, statusField.Length + 1);
                            statusField[statusField.Length - 1] = myStatus;
                            break;
                        case "FDTApplicationIds":
                            AppId_FDTApplicationIds myFDTApplicationIds = new AppId_FDTApplicationIds();
                            myFDTApplicationIds.Deserialize(ref reader);
                            System.Array.Resize(ref appId_FDTApplicationIdsField, appId_FDTApplicationIdsField.Length + 1);
                            appId_FDTApplicationIdsField[appId_FDTApplicationIdsField.Length - 1] = myFDTApplicationIds;
                            break;
                    }
                }
                if (reader.LocalName == "Function" && reader.NodeType == System.Xml.XmlNodeType.EndElement && Depth == reader.Depth)
                {
                    return;
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class AppId_FDTApplicationIds {
        
        private AppId_ApplicationId[] appId_ApplicationIdField;
        
        private string fdt_nodeIdField;
  
        [System.Xml.Serialization.XmlElementAttribute("ApplicationId", Namespace="x-schema:FDTApplicationIdSchema.xml")]
        public AppId_ApplicationId[] ApplicationId {
            get {
                return this.appId_ApplicationIdField;
            }
            set {
                this.appId_ApplicationIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        public AppId_FDTApplicationIds() {
            this.appId_ApplicationIdField = new AppId_ApplicationId[0];
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            var isEmpty = reader.IsEmptyElement;
            int Depth = reader.Depth;
            while (reader.MoveToNextAttribute ())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            fdt_nodeIdField = reader.Value;
                                break;
                    }
                }
            }
            while (!isEmpty && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "ApplicationId":
                            AppId_ApplicationId myAppId = new AppId_ApplicationId();
                            myAppId.Deserialize(ref reader);
                            System.Array.Resize(ref appId_ApplicationIdField, appId_ApplicationIdField.Length + 1);
                            appId_ApplicationIdField[appId_ApplicationIdField.Length - 1] = myAppId;
                            break;
                    }
                }
                if (reader.LocalName == "FDTApplicationIds" && reader.NodeType == System.Xml.XmlNodeType.EndElement && Depth == reader.Depth)
                {
                    return;
                }
            }
        }
}
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMFunctionsSchemaMimeType {
        
        private string mimetypeField;
        
        [System.Xml.Serialization.XmlAttributeAttribute("mime-type")]
        public string mimetype {
            get {
                return this.mimetypeField;
            }
            set {
                this.mimetypeField = value;
            }
        }
        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            var isEmpty = reader.IsEmptyElement;
            int Depth = reader.Depth;
            while (reader.MoveToNextAttribute ())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "mime-type":
                            mimetypeField = reader.Value;
                                break;
                    }
                }
            }
        }
}
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMFunctionsSchemaOpenWith {
        
        private string programNameField;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string programName {
            get {
                return this.programNameField;
            }
            set {
                this.programNameField = value;
            }
        }
        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            var isEmpty = reader.IsEmptyElement;
            int Depth = reader.Depth;
            while (reader.MoveToNextAttribute ())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "programName":
                            programNameField = reader.Value;
                                break;
                    }
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMFunctionsSchemaStandardFunction {
        
        private DTMFunctionsSchemaIcon[] iconField;
        
        private DTMFunctionsSchemaStatus[] statusField;
        
        private AppId_ApplicationId appId_ApplicationIdField;
        
        private string fdt_nodeIdField;
        
        private string fdt_nameField;
        
        private string helpField;
        
        private int printableStandardFunctionField;
        
        private bool printableStandardFunctionFieldSpecified;
        
        private int resizableStandardFunctionField;
        
        private bool resizableStandardFunctionFieldSpecified;
        
        private int functionIdField;
        
        private bool functionIdFieldSpecified;
        
        [System.Xml.Serialization.XmlElementAttribute("Icon")]
        public DTMFunctionsSchemaIcon[] Icon {
            get {
                return this.iconField;
            }
            set {
                this.iconField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("Status")]
        public DTMFunctionsSchemaStatus[] Status {
            get {
                return this.statusField;
            }
            set {
                this.statusField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("ApplicationId", Namespace="x-schema:FDTApplicationIdSchema.xml")]
        public AppId_ApplicationId ApplicationId {
            get {
                return this.appId_ApplicationIdField;
            }
            set {
                this.appId_ApplicationIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string name {
            get {
                return this.fdt_nameField;
            }
            set {
                this.fdt_nameField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string help {
            get {
                return this.helpField;
            }
            set {
                this.helpField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int printableStandardFunction {
            get {
                return this.printableStandardFunctionField;
            }
            set {
                this.printableStandardFunctionField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool printableStandardFunctionSpecified {
            get {
                return this.printableStandardFunctionFieldSpecified;
            }
            set {
                this.printableStandardFunctionFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int resizableStandardFunction {
            get {
                return this.resizableStandardFunctionField;
            }
            set {
                this.resizableStandardFunctionField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool resizableStandardFunctionSpecified {
            get {
                return this.resizableStandardFunctionFieldSpecified;
            }
            set {
                this.resizableStandardFunctionFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int functionId {
            get {
                return this.functionIdField;
            }
            set {
                this.functionIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool functionIdSpecified {
            get {
                return this.functionIdFieldSpecified;
            }
            set {
                this.functionIdFieldSpecified = value;
            }
        }
        
        public DTMFunctionsSchemaStandardFunction() {
            this.iconField = new DTMFunctionsSchemaIcon[0];
            this.statusField = new DTMFunctionsSchemaStatus[0];
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            var isEmpty = reader.IsEmptyElement;
            int Depth = reader.Depth;
            while (reader.MoveToNextAttribute ())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            fdt_nodeIdField = reader.Value;
                            break;
                        case "name":
                            fdt_nameField = reader.Value;
                            break;
                        case "help":
                            helpField = reader.Value;
                                break;
                        case "printableStandardFunction":
                            if (reader.Value != System.String.Empty)
                            {
                                printableStandardFunctionField = reader.ReadContentAsInt();
                                printableStandardFunctionFieldSpecified = true;
                            }
                            break;
                        case "resizableStandardFunction":
                            if (reader.Value != System.String.Empty)
                            {
                                resizableStandardFunctionField = reader.ReadContentAsInt();
                                resizableStandardFunctionFieldSpecified = true;
                            }
                            break;
                        case "functionId":
                            if (reader.Value != System.String.Empty)
                            {
                                functionIdField = reader.ReadContentAsInt();
                                functionIdFieldSpecified = true;
                            }
                            break;
                    }
                }
            }
            while (!isEmpty && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "Icon":
                            DTMFunctionsSchemaIcon myIcon = new DTMFunctionsSchemaIcon();
                            myIcon.Deserialize(ref reader);
                            System.Array.Resize(ref iconField, iconField.Length + 1);
                            iconField[iconField.Length - 1] = myIcon;
                            break;
                        case "Status":
                            DTMFunctionsSchemaStatus myStatus = new DTMFunctionsSchemaStatus();
                            myStatus.Deserialize(ref reader);
                            System.Array.Resize(ref statusField, statusField.Length + 1);
                            statusField[statusField.Length - 1] = myStatus;
                            break;
                        case "ApplicationId":
                            appId_ApplicationIdField = new AppId_ApplicationId();
                            appId_ApplicationIdField.Deserialize(ref reader);
                            break;
                    }
                }
                if (reader.LocalName == "StandardFunction" && reader.NodeType == System.Xml.XmlNodeType.EndElement && Depth == reader.Depth)
                {
                    return;
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMFunctionsSchemaStandardFunctions {
        
        private AppId_ApplicationId appId_ApplicationIdField;
        
        private DTMFunctionsSchemaStatus[] statusField;
        
        private object[] groupInDTMFunctionsSchemaStandardFunctions;
        
        private string fdt_nodeIdField;
        
        private string fdt_nameField;
        
        private string helpField;
        
        private uint moduleIdField;
        
        private bool moduleIdFieldSpecified;
                
        [System.Xml.Serialization.XmlElementAttribute("ApplicationId", Namespace="x-schema:FDTApplicationIdSchema.xml")]
        public AppId_ApplicationId ApplicationId {
            get {
                return this.appId_ApplicationIdField;
            }
            set {
                this.appId_ApplicationIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("Status")]
        public DTMFunctionsSchemaStatus[] Status {
            get {
                return this.statusField;
            }
            set {
                this.statusField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("Functions", typeof(DTMFunctionsSchemaFunctions))]
        [System.Xml.Serialization.XmlElementAttribute("Function", typeof(DTMFunctionsSchemaFunction))]
        public object[] groupStandardFunctions {
            get {
                return this.groupInDTMFunctionsSchemaStandardFunctions;
            }
            set {
                this.groupInDTMFunctionsSchemaStandardFunctions = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string name {
            get {
                return this.fdt_nameField;
            }
            set {
                this.fdt_nameField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string help {
            get {
                return this.helpField;
            }
            set {
                this.helpField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public uint moduleId {
            get {
                return this.moduleIdField;
            }
            set {
                this.moduleIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool moduleIdSpecified {
            get {
                return this.moduleIdFieldSpecified;
            }
            set {
                this.moduleIdFieldSpecified = value;
            }
        }
        
        public DTMFunctionsSchemaStandardFunctions() {
            this.statusField = new DTMFunctionsSchemaStatus[0];
            this.groupInDTMFunctionsSchemaStandardFunctions = new object[0];
        }
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            var isEmpty = reader.IsEmptyElement;
            int Depth = reader.Depth;
            while (reader.MoveToNextAttribute ())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            fdt_nodeIdField = reader.Value;
                            break;
                        case "name":
                            fdt_nameField = reader.Value;
                            break;
                        case "help":
                            helpField = reader.Value;
                                break;
                        case "moduleId":
                            if (reader.Value != System.String.Empty)
                            {
                                moduleIdField = (uint)reader.ReadContentAsLong();
                                moduleIdFieldSpecified = true;
                            }
                            break;
                    }
                }
            }
            while (!isEmpty && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "ApplicationId":
                            appId_ApplicationIdField = new AppId_ApplicationId();
                            appId_ApplicationIdField.Deserialize(ref reader);
                            break;
                        case "Status":
                            DTMFunctionsSchemaStatus myStatus = new DTMFunctionsSchemaStatus();
                            myStatus.Deserialize(ref reader);
                            System.Array.Resize(ref statusField, statusField.Length + 1);
                            statusField[statusField.Length - 1] = myStatus;
                            break;
                        case "Function":
                            DTMFunctionsSchemaFunction myFunction = new DTMFunctionsSchemaFunction();
                            myFunction.Deserialize(ref reader);
                            System.Array.Resize(ref groupInDTMFunctionsSchemaStandardFunctions, groupInDTMFunctionsSchemaStandardFunctions.Length + 1);
                            groupInDTMFunctionsSchemaStandardFunctions[groupInDTMFunctionsSchemaStandardFunctions.Length - 1] = myFunction;
                            break;
                        case "Functions":
                            DTMFunctionsSchemaFunctions myFunctions = new DTMFunctionsSchemaFunctions();
                            myFunctions.Deserialize(ref reader);
                            System.Array.Resize(ref groupInDTMFunctionsSchemaStandardFunctions, groupInDTMFunctionsSchemaStandardFunctions.Length + 1);
                            groupInDTMFunctionsSchemaStandardFunctions[groupInDTMFunctionsSchemaStandardFunctions.Length - 1] = myFunctions;
                            break;
                    }
                }
                if (reader.LocalName == "StandardFunctions" && reader.NodeType == System.Xml.XmlNodeType.EndElement && Depth == reader.Depth)
                {
                    return;
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class AppId_ApplicationId {
        
        private string fdt_nodeIdField;
        
        private string appId_applicationIdField;
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string applicationId {
            get {
                return this.appId_applicationIdField;
            }
            set {
                this.appId_applicationIdField = value;
            }
        }
        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            var isEmpty = reader.IsEmptyElement;
            int Depth = reader.Depth;
            while (reader.MoveToNextAttribute ())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            fdt_nodeIdField = reader.Value;
                            break;
                        case "applicationId":
                            appId_applicationIdField = reader.Value;
                            break;
                    }
                }
            }
        }
}
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMFunctionsSchemaStatus {
        
        private string fdt_nodeIdField;
        
        private int toggleField;
        
        private bool toggleFieldSpecified;
        
        private int checkedField;
        
        private bool checkedFieldSpecified;
        
        private int enabledField;
        
        private bool enabledFieldSpecified;
        
        private int hiddenField;
        
        private bool hiddenFieldSpecified;
        
        private int separatorField;
        
        private bool separatorFieldSpecified;
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int toggle {
            get {
                return this.toggleField;
            }
            set {
                this.toggleField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool toggleSpecified {
            get {
                return this.toggleFieldSpecified;
            }
            set {
                this.toggleFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int @checked {
            get {
                return this.checkedField;
            }
            set {
                this.checkedField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool checkedSpecified {
            get {
                return this.checkedFieldSpecified;
            }
            set {
                this.checkedFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int enabled {
            get {
                return this.enabledField;
            }
            set {
                this.enabledField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool enabledSpecified {
            get {
                return this.enabledFieldSpecified;
            }
            set {
                this.enabledFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int hidden {
            get {
                return this.hiddenField;
            }
            set {
                this.hiddenField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool hiddenSpecified {
            get {
                return this.hiddenFieldSpecified;
            }
            set {
                this.hiddenFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int separator {
            get {
                return this.separatorField;
            }
            set {
                this.separatorField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool separatorSpecified {
            get {
                return this.separatorFieldSpecified;
            }
            set {
                this.separatorFieldSpecified = value;
            }
        }
        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            var isEmpty = reader.IsEmptyElement;
            int Depth = reader.Depth;
            while (reader.MoveToNextAttribute ())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            fdt_nodeIdField = reader.Value;
                            break;
                        case "toggle":
                            if (reader.Value != System.String.Empty)
                            {
                                toggleField = reader.ReadContentAsInt();
                                toggleFieldSpecified = true;
                            }
                            break;
                        case "checked":
                            if (reader.Value != System.String.Empty)
                            {
                                checkedField = reader.ReadContentAsInt();
                                checkedFieldSpecified = true;
                            }
                            break;
                        case "enabled":
                            if (reader.Value != System.String.Empty)
                            {
                                enabledField = reader.ReadContentAsInt();
                                enabledFieldSpecified = true;
                            }
                            break;
                        case "hidden":
                            if (reader.Value != System.String.Empty)
                            {
                                hiddenField = reader.ReadContentAsInt();
                                hiddenFieldSpecified = true;
                            }
                            break;
                        case "separator":
                            if (reader.Value != System.String.Empty)
                            {
                                separatorField = reader.ReadContentAsInt();
                                separatorFieldSpecified = true;
                            }
                            break;
                    }
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMFunctionsSchemaIcon {
        
        private string fdt_nodeIdField;
        
        private string pathField;
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string path {
            get {
                return this.pathField;
            }
            set {
                this.pathField = value;
            }
        }
        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            var isEmpty = reader.IsEmptyElement;
            int Depth = reader.Depth;
            while (reader.MoveToNextAttribute ())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            fdt_nodeIdField = reader.Value;
                            break;
                        case "path":
                            pathField = reader.Value;
                            break;
                    }
                }
            }
        }
    }
}
