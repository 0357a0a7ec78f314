namespace Draviria.DeviceSchema {
    using System.CodeDom.Compiler;
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class Fdt_DeviceTypeVariants {
        
        private Fdt_DeviceTypeVariant[] fdt_DeviceTypeVariantField;

        private string fdt_nodeIdField;
        
        /// <remarks/>
        private string[,] schemasName;
        
        public Fdt_DeviceTypeVariants() {
            this.schemasName= new string[2,2] { {"fdt", "FDTDataTypesSchema.xml"},{"", "DTMInformationSchema.xml"} };
            this.fdt_DeviceTypeVariantField = new Fdt_DeviceTypeVariant[0];
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("DeviceTypeVariant", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_DeviceTypeVariant[] DeviceTypeVariant {
            get {
                return this.fdt_DeviceTypeVariantField;
            }
            set {
                this.fdt_DeviceTypeVariantField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool fdt_isEmptyElement = reader.IsEmptyElement;
            int fdt_currentDepth = reader.Depth;
        
            while (reader.MoveToNextAttribute())
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
            switch (reader.LocalName) {
                case "nodeId":
                this.fdt_nodeIdField = reader.Value;
                break;

            }
        
            while (!fdt_isEmptyElement && reader.Read()) {
        
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                    switch (reader.LocalName) {
                    case "DeviceTypeVariant":
                        Fdt_DeviceTypeVariant deviceTypeVariant = new Fdt_DeviceTypeVariant();
                        deviceTypeVariant.Deserialize(ref reader);
                        System.Array.Resize(ref this.fdt_DeviceTypeVariantField, this.fdt_DeviceTypeVariantField.Length + 1);
                        this.fdt_DeviceTypeVariantField[this.fdt_DeviceTypeVariantField.Length - 1] = deviceTypeVariant;
                        break;
                    }
        
                if ((reader.LocalName == "DeviceTypeVariants" && reader.NodeType == System.Xml.XmlNodeType.EndElement) && fdt_currentDepth == reader.Depth)
                    return;
            }
        }
        
        public void CopyTo(Fdt_DeviceTypeVariants destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
        
            foreach (Fdt_DeviceTypeVariant fdt_temp in this.fdt_DeviceTypeVariantField) {
                Fdt_DeviceTypeVariant fdt_DeviceTypeVariant_temp = new Fdt_DeviceTypeVariant();
                fdt_temp.CopyTo(fdt_DeviceTypeVariant_temp);
                int temp_index = destination.fdt_DeviceTypeVariantField.Length;
                System.Array.Resize(ref destination.fdt_DeviceTypeVariantField, temp_index + 1);
                destination.fdt_DeviceTypeVariantField[temp_index] = fdt_DeviceTypeVariant_temp;
            }
        }
        
        /// Load Function
        public void Load(string xmltext) {
            XdrSchemaXmlDocument fdt_doc = new XdrSchemaXmlDocument(this.schemasName);
            fdt_doc.LoadXmlDoc(xmltext);
            System.Xml.XmlNodeReader fdt_reader = new System.Xml.XmlNodeReader((System.Xml.XmlNode)fdt_doc.XmlObject);
            this.Deserialize(ref fdt_reader);

        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class Fdt_DeviceTypeVariant {
        
        private string fdt_nodeIdField;
        
        private string fdt_deviceTypeVariantField;

        private string fdt_deviceTypeVariantInfoField;
        
        private string fdt_orderCodeField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string deviceTypeVariant {
            get {
                return this.fdt_deviceTypeVariantField;
            }
            set {
                this.fdt_deviceTypeVariantField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string deviceTypeVariantInfo {
            get {
                return this.fdt_deviceTypeVariantInfoField;
            }
            set {
                this.fdt_deviceTypeVariantInfoField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string orderCode {
            get {
                return this.fdt_orderCodeField;
            }
            set {
                this.fdt_orderCodeField = value;
            }
        }
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool fdt_isEmptyElement = reader.IsEmptyElement;
            int fdt_currentDepth = reader.Depth;
        
            while (reader.MoveToNextAttribute())
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
            switch (reader.LocalName) {
                case "nodeId":
                this.fdt_nodeIdField = reader.Value;
                break;

                case "deviceTypeVariant":
                this.fdt_deviceTypeVariantField = reader.Value;
                break;

                case "deviceTypeVariantInfo":
                this.fdt_deviceTypeVariantInfoField = reader.Value;
                break;

                case "orderCode":
                this.fdt_orderCodeField = reader.Value;
                break;
            }
        
        }
        
        public void CopyTo(Fdt_DeviceTypeVariant destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_deviceTypeVariantField = this.fdt_deviceTypeVariantField;
            destination.fdt_deviceTypeVariantInfoField = this.fdt_deviceTypeVariantInfoField;
            destination.fdt_orderCodeField = this.fdt_orderCodeField;
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class Fdt_DocumentExe {
        
        private string fdt_fileField;
        
        private string fdt_parametersField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string file {
            get {
                return this.fdt_fileField;
            }
            set {
                this.fdt_fileField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string parameters {
            get {
                return this.fdt_parametersField;
            }
            set {
                this.fdt_parametersField = value;
            }
        }
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool fdt_isEmptyElement = reader.IsEmptyElement;
            int fdt_currentDepth = reader.Depth;
        
            while (reader.MoveToNextAttribute())
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
            switch (reader.LocalName) {
                case "file":
                this.fdt_fileField = reader.Value;
                break;

                case "parameters":
                this.fdt_parametersField = reader.Value;
                break;
            }
        
        }
        
        public void CopyTo(Fdt_DocumentExe destination)
        {
            destination.fdt_fileField = this.fdt_fileField;
            destination.fdt_parametersField = this.fdt_parametersField;
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class Fdt_DocumentFile {
        
        private string fdt_fileField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string file {
            get {
                return this.fdt_fileField;
            }
            set {
                this.fdt_fileField = value;
            }
        }
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool fdt_isEmptyElement = reader.IsEmptyElement;
            int fdt_currentDepth = reader.Depth;
        
            while (reader.MoveToNextAttribute())
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
            switch (reader.LocalName) {
                case "file":
                this.fdt_fileField = reader.Value;
                break;
            }
        
        }
        
        public void CopyTo(Fdt_DocumentFile destination)
        {
            destination.fdt_fileField = this.fdt_fileField;
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class Fdt_DocumentUrl {
        
        private string fdt_urlField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string url {
            get {
                return this.fdt_urlField;
            }
            set {
                this.fdt_urlField = value;
            }
        }
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool fdt_isEmptyElement = reader.IsEmptyElement;
            int fdt_currentDepth = reader.Depth;
        
            while (reader.MoveToNextAttribute())
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
            switch (reader.LocalName) {
                case "url":
                this.fdt_urlField = reader.Value;
                break;
            }
        
        }
        
        public void CopyTo(Fdt_DocumentUrl destination)
        {
            destination.fdt_urlField = this.fdt_urlField;
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class Fdt_DtmDocument {
        
        private object[] fdt_GroupInDtmDocument;
        
        private string fdt_nodeIdField;
        
        private string fdt_labelField;
        
        private string fdt_helpField;
        
        private string fdt_documentClassificationField;
        
        private uint fdt_documentLanguageIdField;
        
        private bool fdt_documentLanguageIdFieldSpecified;
        
        public Fdt_DtmDocument() {
            this.fdt_GroupInDtmDocument = new object[0];
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("DocumentExe", typeof(Fdt_DocumentExe), Namespace="x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("DocumentUrl", typeof(Fdt_DocumentUrl), Namespace="x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("DocumentFile", typeof(Fdt_DocumentFile), Namespace="x-schema:FDTDataTypesSchema.xml")]
        public object[] GroupInDocument {
            get {
                return this.fdt_GroupInDtmDocument;
            }
            set {
                this.fdt_GroupInDtmDocument = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string label {
            get {
                return this.fdt_labelField;
            }
            set {
                this.fdt_labelField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string help {
            get {
                return this.fdt_helpField;
            }
            set {
                this.fdt_helpField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string documentClassification {
            get {
                return this.fdt_documentClassificationField;
            }
            set {
                this.fdt_documentClassificationField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public uint documentLanguageId {
            get {
                return this.fdt_documentLanguageIdField;
            }
            set {
                this.fdt_documentLanguageIdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool documentLanguageIdSpecified {
            get {
                return this.fdt_documentLanguageIdFieldSpecified;
            }
            set {
                this.fdt_documentLanguageIdFieldSpecified = value;
            }
        }
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool fdt_isEmptyElement = reader.IsEmptyElement;
            int fdt_currentDepth = reader.Depth;
        
            while (reader.MoveToNextAttribute())
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
            switch (reader.LocalName) {
                case "nodeId":
                this.fdt_nodeIdField = reader.Value;
                break;

                case "label":
                this.fdt_labelField = reader.Value;
                break;

                case "help":
                this.fdt_helpField = reader.Value;
                break;

                case "documentClassification":
                this.fdt_documentClassificationField = reader.Value;
                break;

                case "documentLanguageId":
                if (!(reader.Value == string.Empty)) {
                    this.fdt_documentLanguageIdField = (uint)reader.ReadContentAsLong();
                    this.fdt_documentLanguageIdFieldSpecified = true;
                }
                break;
            }
        
            while (!fdt_isEmptyElement && reader.Read()) {
        
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                    switch (reader.LocalName) {
                    case "DocumentFile":
                        Fdt_DocumentFile documentFile = new Fdt_DocumentFile();
                        documentFile.Deserialize(ref reader);
                        System.Array.Resize(ref this.fdt_GroupInDtmDocument, this.fdt_GroupInDtmDocument.Length + 1);
                        this.fdt_GroupInDtmDocument[this.fdt_GroupInDtmDocument.Length - 1] = documentFile;
                        break;
                    case "DocumentUrl":
                        Fdt_DocumentUrl documentUrl = new Fdt_DocumentUrl();
                        documentUrl.Deserialize(ref reader);
                        System.Array.Resize(ref this.fdt_GroupInDtmDocument, this.fdt_GroupInDtmDocument.Length + 1);
                        this.fdt_GroupInDtmDocument[this.fdt_GroupInDtmDocument.Length - 1] = documentUrl;
                        break;
                    case "DocumentExe":
                        Fdt_DocumentExe documentExe = new Fdt_DocumentExe();
                        documentExe.Deserialize(ref reader);
                        System.Array.Resize(ref this.fdt_GroupInDtmDocument, this.fdt_GroupInDtmDocument.Length + 1);
                        this.fdt_GroupInDtmDocument[this.fdt_GroupInDtmDocument.Length - 1] = documentExe;
                        break;
                    }
        
                if ((reader.LocalName == "DtmDocument" && reader.NodeType == System.Xml.XmlNodeType.EndElement) && fdt_currentDepth == reader.Depth)
                    return;
            }
        }
        
        public void CopyTo(Fdt_DtmDocument destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_labelField = this.fdt_labelField;
            destination.fdt_helpField = this.fdt_helpField;
            destination.fdt_documentClassificationField = this.fdt_documentClassificationField;
            destination.fdt_documentLanguageIdField = this.fdt_documentLanguageIdField;
            destination.fdt_documentLanguageIdFieldSpecified = this.fdt_documentLanguageIdFieldSpecified;
        
            foreach (object fdt_temp in this.fdt_GroupInDtmDocument) {
                object fdt_object_temp = null;

                if (fdt_temp is Fdt_DocumentFile) {
                    fdt_object_temp = new Fdt_DocumentFile();
                    ((Fdt_DocumentFile)fdt_temp).CopyTo((Fdt_DocumentFile)fdt_object_temp);
                }
                if (fdt_temp is Fdt_DocumentUrl) {
                    fdt_object_temp = new Fdt_DocumentUrl();
                    ((Fdt_DocumentUrl)fdt_temp).CopyTo((Fdt_DocumentUrl)fdt_object_temp);
                }
                if (fdt_temp is Fdt_DocumentExe) {
                    fdt_object_temp = new Fdt_DocumentExe();
                    ((Fdt_DocumentExe)fdt_temp).CopyTo((Fdt_DocumentExe)fdt_object_temp);
                }
                int fdt_index = destination.fdt_GroupInDtmDocument.Length;
                System.Array.Resize(ref destination.fdt_GroupInDtmDocument, fdt_index + 1);
                destination.fdt_GroupInDtmDocument[fdt_index] = fdt_object_temp;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class Fdt_VersionInformation {
        
        private string fdt_nodeIdField;

        private int fdt_readAccessField;
        
        private bool fdt_readAccessFieldSpecified;
        
        private int fdt_writeAccessField;
        
        private bool fdt_writeAccessFieldSpecified;
        
        private string fdt_nameField;
        
        private string fdt_vendorField;
        
        private string fdt_versionField;
        
        private System.DateTime fdt_dateField;
        
        private bool fdt_dateFieldSpecified;
        
        private string fdt_descriptorField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public int readAccess {
            get {
                return this.fdt_readAccessField;
            }
            set {
                this.fdt_readAccessField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool readAccessSpecified {
            get {
                return this.fdt_readAccessFieldSpecified;
            }
            set {
                this.fdt_readAccessFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public int writeAccess {
            get {
                return this.fdt_writeAccessField;
            }
            set {
                this.fdt_writeAccessField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool writeAccessSpecified {
            get {
                return this.fdt_writeAccessFieldSpecified;
            }
            set {
                this.fdt_writeAccessFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string name {
            get {
                return this.fdt_nameField;
            }
            set {
                this.fdt_nameField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string vendor {
            get {
                return this.fdt_vendorField;
            }
            set {
                this.fdt_vendorField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string version {
            get {
                return this.fdt_versionField;
            }
            set {
                this.fdt_versionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml", DataType="date")]
        public System.DateTime date {
            get {
                return this.fdt_dateField;
            }
            set {
                this.fdt_dateField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool dateSpecified {
            get {
                return this.fdt_dateFieldSpecified;
            }
            set {
                this.fdt_dateFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string descriptor {
            get {
                return this.fdt_descriptorField;
            }
            set {
                this.fdt_descriptorField = value;
            }
        }
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool fdt_isEmptyElement = reader.IsEmptyElement;
            int fdt_currentDepth = reader.Depth;
        
            while (reader.MoveToNextAttribute())
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
            switch (reader.LocalName) {
                case "nodeId":
                this.fdt_nodeIdField = reader.Value;
                break;

                case "readAccess":
                if (!(reader.Value == string.Empty)) {
                    this.fdt_readAccessField = reader.ReadContentAsInt();
                    this.fdt_readAccessFieldSpecified = true;
                }
                break;

                case "writeAccess":
                if (!(reader.Value == string.Empty)) {
                    this.fdt_writeAccessField = reader.ReadContentAsInt();
                    this.fdt_writeAccessFieldSpecified = true;
                }
                break;

                case "name":
                this.fdt_nameField = reader.Value;
                break;

                case "vendor":
                this.fdt_vendorField = reader.Value;
                break;

                case "version":
                this.fdt_versionField = reader.Value;
                break;

                case "date":
                if (!(reader.Value == string.Empty)) {
                    this.fdt_dateField = reader.ReadContentAsDateTime();
                    this.fdt_dateFieldSpecified = true;
                }
                break;

                case "descriptor":
                this.fdt_descriptorField = reader.Value;
                break;
            }
        
        }
        
        public void CopyTo(Fdt_VersionInformation destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_readAccessField = this.fdt_readAccessField;
            destination.fdt_readAccessFieldSpecified = this.fdt_readAccessFieldSpecified;
            destination.fdt_writeAccessField = this.fdt_writeAccessField;
            destination.fdt_writeAccessFieldSpecified = this.fdt_writeAccessFieldSpecified;
            destination.fdt_nameField = this.fdt_nameField;
            destination.fdt_vendorField = this.fdt_vendorField;
            destination.fdt_versionField = this.fdt_versionField;
            destination.fdt_dateField = this.fdt_dateField;
            destination.fdt_dateFieldSpecified = this.fdt_dateFieldSpecified;
            destination.fdt_descriptorField = this.fdt_descriptorField;
        }
    }
}
