using System;

namespace Draviria.DeviceSchema
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMItemListSchemaDtmItemSelection {
        
        private string fdt_nodeIdField;
        
        private string fdt_idField;
        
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
        public string id {
            get {
                return this.fdt_idField;
            }
            set {
                this.fdt_idField = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            
            bool isEmpty = reader.IsEmptyElement;
            int depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType != System.Xml.XmlNodeType.Attribute) continue;
                switch (reader.LocalName)
                {
                    case "nodeId":
                        this.fdt_nodeIdField = reader.Value;
                        break;
                    case "id":
                        this.fdt_idField = reader.Value;
                        break;

                }
            }
        }
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMItemListSchemaDtmItemInfoList {
        
        private DTMItemListSchemaDtmItemInfo[] dtmItemInfoField;
        
        private DTMItemListSchemaDtmItemInfoGroup[] dtmItemInfoGroupField;
        
        private string fdt_nodeIdField;
        
        public DTMItemListSchemaDtmItemInfoList() {
            this.dtmItemInfoField = new DTMItemListSchemaDtmItemInfo[0];
            this.dtmItemInfoGroupField = new DTMItemListSchemaDtmItemInfoGroup[0];
        }
        
        [System.Xml.Serialization.XmlElementAttribute("DtmItemInfo")]
        public DTMItemListSchemaDtmItemInfo[] DtmItemInfo {
            get {
                return this.dtmItemInfoField;
            }
            set {
                this.dtmItemInfoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("DtmItemInfoGroup")]
        public DTMItemListSchemaDtmItemInfoGroup[] DtmItemInfoGroup {
            get {
                return this.dtmItemInfoGroupField;
            }
            set {
                this.dtmItemInfoGroupField = value;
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
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            
            bool isEmpty = reader.IsEmptyElement;
            int depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType != System.Xml.XmlNodeType.Attribute) continue;
                switch (reader.LocalName)
                {
                    case "nodeId":
                        this.fdt_nodeIdField = reader.Value;
                        break;
                }
            }
            if (isEmpty) return;

            while (reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "DtmItemInfo":
                            DTMItemListSchemaDtmItemInfo dtmItemInfo = new DTMItemListSchemaDtmItemInfo();
                            dtmItemInfo.Deserialize(ref reader);
                            Array.Resize<DTMItemListSchemaDtmItemInfo>(ref this.dtmItemInfoField, this.dtmItemInfoField.Length + 1);
                            this.dtmItemInfoField[this.dtmItemInfoField.Length - 1] = dtmItemInfo;
                            break;
                        case "DtmItemInfoGroup":
                            DTMItemListSchemaDtmItemInfoGroup dtmItemInfoGroup = new DTMItemListSchemaDtmItemInfoGroup();
                            dtmItemInfoGroup.Deserialize(ref reader);
                            Array.Resize<DTMItemListSchemaDtmItemInfoGroup>(ref this.dtmItemInfoGroupField, this.dtmItemInfoGroupField.Length + 1);
                            this.dtmItemInfoGroupField[this.dtmItemInfoGroupField.Length - 1] = dtmItemInfoGroup;
                            break;

                    }
                }
                if (reader.LocalName == "DtmItemInfoList" && reader.NodeType == System.Xml.XmlNodeType.EndElement && depth == reader.Depth) {
                    return;
                }
            }
        }
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMItemListSchemaDtmItemInfo {
        
        private Fdt_SemanticInformation[] fdt_SemanticInformationField;
        
        private DTMItemListSchemaItemKind[] itemKindField;
        
        private DTMItemListSchemaUnitDescription unitDescriptionField;
        
        private object groupInDtmItemInfoField;
        
        private string fdt_nodeIdField;
        
        private string fdt_idField;
        
        private string fdt_nameField;
        
        private string fdt_dataTypeField;
        
        private string itemTypeField;
        
        private string fdt_descriptorField;
        
        private string moduleNameField;
        
        private int fdt_readAccessField;
        
        private bool fdt_readAccessFieldSpecified;
        
        private int fdt_writeAccessField;
        
        private bool fdt_writeAccessFieldSpecified;
        
        private string labelField;
        
        public DTMItemListSchemaDtmItemInfo() {
            this.fdt_SemanticInformationField = new Fdt_SemanticInformation[0];
            this.itemKindField = new DTMItemListSchemaItemKind[0];
        }
        
        [System.Xml.Serialization.XmlElementAttribute("SemanticInformation", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_SemanticInformation[] SemanticInformation {
            get {
                return this.fdt_SemanticInformationField;
            }
            set {
                this.fdt_SemanticInformationField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("ItemKind")]
        public DTMItemListSchemaItemKind[] ItemKind {
            get {
                return this.itemKindField;
            }
            set {
                this.itemKindField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("UnitDescription")]
        public DTMItemListSchemaUnitDescription UnitDescription {
            get {
                return this.unitDescriptionField;
            }
            set {
                this.unitDescriptionField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("RangeDescriptions", typeof(DTMItemListSchemaRangeDescriptions))]
        [System.Xml.Serialization.XmlElementAttribute("ValueDescription", typeof(DTMItemListSchemaValueDescription))]
        public object GroupInDtmItemInfo {
            get {
                return this.groupInDtmItemInfoField;
            }
            set {
                this.groupInDtmItemInfoField = value;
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
        public string id {
            get {
                return this.fdt_idField;
            }
            set {
                this.fdt_idField = value;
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
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string dataType {
            get {
                return this.fdt_dataTypeField;
            }
            set {
                this.fdt_dataTypeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string itemType {
            get {
                return this.itemTypeField;
            }
            set {
                this.itemTypeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string descriptor {
            get {
                return this.fdt_descriptorField;
            }
            set {
                this.fdt_descriptorField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string moduleName {
            get {
                return this.moduleNameField;
            }
            set {
                this.moduleNameField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public int readAccess {
            get {
                return this.fdt_readAccessField;
            }
            set {
                this.fdt_readAccessField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool readAccessSpecified {
            get {
                return this.fdt_readAccessFieldSpecified;
            }
            set {
                this.fdt_readAccessFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public int writeAccess {
            get {
                return this.fdt_writeAccessField;
            }
            set {
                this.fdt_writeAccessField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool writeAccessSpecified {
            get {
                return this.fdt_writeAccessFieldSpecified;
            }
            set {
                this.fdt_writeAccessFieldSpecified = value;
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
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            
            bool isEmpty = reader.IsEmptyElement;
            int depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType != System.Xml.XmlNodeType.Attribute) continue;
                switch (reader.LocalName)
                {
                    case "nodeId":
                        this.fdt_nodeIdField = reader.Value;
                        break;
                    case "id":
                        this.fdt_idField = reader.Value;
                        break;
                    case "name":
                        this.fdt_nameField = reader.Value;
                        break;
                    case "dataType":
                        this.fdt_dataTypeField = reader.Value;
                        break;
                    case "itemType":
                        this.itemTypeField = reader.Value;
                        break;
                    case "descriptor":
                        this.fdt_descriptorField = reader.Value;
                        break;
                    case "moduleName":
                        this.moduleNameField = reader.Value;
                        break;
                    case "readAccess":
                        if (reader.Value != string.Empty) { 
                            this.fdt_readAccessField = reader.ReadContentAsInt();
                            this.fdt_readAccessFieldSpecified = true;
                        }
                        break;
                    case "writeAccess":
                        if (reader.Value != string.Empty) { 
                            this.fdt_writeAccessField = reader.ReadContentAsInt();
                            this.fdt_writeAccessFieldSpecified = true;
                        }
                        break;
                    case "label":
                        this.labelField = reader.Value;
                        break;

                }
            }
            if (isEmpty) return;

            while (reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "SemanticInformation":
                            Fdt_SemanticInformation semanticInformation = new Fdt_SemanticInformation();
                            semanticInformation.Deserialize(ref reader);
                            Array.Resize<Fdt_SemanticInformation>(ref this.fdt_SemanticInformationField, this.fdt_SemanticInformationField.Length + 1);
                            this.fdt_SemanticInformationField[this.fdt_SemanticInformationField.Length - 1] = semanticInformation;
                            break;
                        case "ItemKind":
                            DTMItemListSchemaItemKind itemKind = new DTMItemListSchemaItemKind();
                            itemKind.Deserialize(ref reader);
                            Array.Resize<DTMItemListSchemaItemKind>(ref this.itemKindField, this.itemKindField.Length + 1);
                            this.itemKindField[this.itemKindField.Length - 1] = itemKind;
                            break;
                        case "UnitDescription":
                            this.unitDescriptionField = new DTMItemListSchemaUnitDescription();
                            this.unitDescriptionField.Deserialize(ref reader);
                            break;
                        case "RangeDescriptions":
                            DTMItemListSchemaRangeDescriptions rangeDescriptions = new DTMItemListSchemaRangeDescriptions();
                            rangeDescriptions.Deserialize(ref reader);
                            this.groupInDtmItemInfoField = rangeDescriptions;
                            break;
                        case "ValueDescription":
                            DTMItemListSchemaValueDescription valueDescription = new DTMItemListSchemaValueDescription();
                            valueDescription.Deserialize(ref reader);
                            this.groupInDtmItemInfoField = valueDescription;
                            break;

                    }
                }
                if (reader.LocalName == "DtmItemInfo" && reader.NodeType == System.Xml.XmlNodeType.EndElement && depth == reader.Depth) {
                    return;
                }
            }
        }
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMItemListSchemaDtmItemInfoGroup {
        
        private Fdt_SemanticInformation[] fdt_SemanticInformationField;
        
        private DTMItemListSchemaDtmItemInfo[] dtmItemInfoField;
        
        private DTMItemListSchemaDtmItemInfoGroup[] dtmItemInfoGroupField;
        
        private string fdt_nodeIdField;
        
        private string fdt_nameField;
        
        private string labelField;
        
        public DTMItemListSchemaDtmItemInfoGroup() {
            this.fdt_SemanticInformationField = new Fdt_SemanticInformation[0];
            this.dtmItemInfoField = new DTMItemListSchemaDtmItemInfo[0];
            this.dtmItemInfoGroupField = new DTMItemListSchemaDtmItemInfoGroup[0];
        }
        
        [System.Xml.Serialization.XmlElementAttribute("SemanticInformation", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_SemanticInformation[] fdt_SemanticInformation {
            get {
                return this.fdt_SemanticInformationField;
            }
            set {
                this.fdt_SemanticInformationField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("DtmItemInfo")]
        public DTMItemListSchemaDtmItemInfo[] DtmItemInfo {
            get {
                return this.dtmItemInfoField;
            }
            set {
                this.dtmItemInfoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("DtmItemInfoGroup")]
        public DTMItemListSchemaDtmItemInfoGroup[] DtmItemInfoGroup {
            get {
                return this.dtmItemInfoGroupField;
            }
            set {
                this.dtmItemInfoGroupField = value;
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
        public string label {
            get {
                return this.labelField;
            }
            set {
                this.labelField = value;
            }
        }
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            
            bool isEmpty = reader.IsEmptyElement;
            int depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType != System.Xml.XmlNodeType.Attribute) continue;
                switch (reader.LocalName)
                {
                    case "nodeId":
                        this.fdt_nodeIdField = reader.Value;
                        break;
                    case "name":
                        this.fdt_nameField = reader.Value;
                        break;
                    case "label":
                        this.labelField = reader.Value;
                        break;

                }
            }
            if (isEmpty) return;

            while (reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "SemanticInformation":
                            Fdt_SemanticInformation semanticInformation = new Fdt_SemanticInformation();
                            semanticInformation.Deserialize(ref reader);
                            Array.Resize<Fdt_SemanticInformation>(ref this.fdt_SemanticInformationField, this.fdt_SemanticInformationField.Length + 1);
                            this.fdt_SemanticInformationField[this.fdt_SemanticInformationField.Length - 1] = semanticInformation;
                            break;
                        case "DtmItemInfo":
                            DTMItemListSchemaDtmItemInfo dtmItemInfo = new DTMItemListSchemaDtmItemInfo();
                            dtmItemInfo.Deserialize(ref reader);
                            Array.Resize<DTMItemListSchemaDtmItemInfo>(ref this.dtmItemInfoField, this.dtmItemInfoField.Length + 1);
                            this.dtmItemInfoField[this.dtmItemInfoField.Length - 1] = dtmItemInfo;
                            break;
                        case "DtmItemInfoGroup":
                            DTMItemListSchemaDtmItemInfoGroup dtmItemInfoGroup = new DTMItemListSchemaDtmItemInfoGroup();
                            dtmItemInfoGroup.Deserialize(ref reader);
                            Array.Resize<DTMItemListSchemaDtmItemInfoGroup>(ref this.dtmItemInfoGroupField, this.dtmItemInfoGroupField.Length + 1);
                            this.dtmItemInfoGroupField[this.dtmItemInfoGroupField.Length - 1] = dtmItemInfoGroup;
                            break;

                    }
                }
                if (reader.LocalName == "DtmItemInfoGroup" && reader.NodeType == System.Xml.XmlNodeType.EndElement && depth == reader.Depth) {
                    return;
                }
            }
        }
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMItemListSchemaDtmItem {
        
        private DTMItemListSchemaTimeStamp timeStampField;
        
        private DTMItemListSchemaQuality qualityField;
        
        private object groupInDtmItemField;
        
        private string fdt_nodeIdField;
        
        private string fdt_idField;
        
        [System.Xml.Serialization.XmlElementAttribute("TimeStamp")]
        public DTMItemListSchemaTimeStamp TimeStamp {
            get {
                return this.timeStampField;
            }
            set {
                this.timeStampField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("Quality")]
        public DTMItemListSchemaQuality Quality {
            get {
                return this.qualityField;
            }
            set {
                this.qualityField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("ItemError", typeof(DTMItemListSchemaItemError))]
        [System.Xml.Serialization.XmlElementAttribute("Variant", typeof(Fdt_Variant), Namespace="x-schema:FDTDataTypesSchema.xml")]
        public object GroupInDtmItem {
            get {
                return this.groupInDtmItemField;
            }
            set {
                this.groupInDtmItemField = value;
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
        public string id {
            get {
                return this.fdt_idField;
            }
            set {
                this.fdt_idField = value;
            }
        }
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            
            bool isEmpty = reader.IsEmptyElement;
            int depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType != System.Xml.XmlNodeType.Attribute) continue;
                switch (reader.LocalName)
                {
                    case "nodeId":
                        this.fdt_nodeIdField = reader.Value;
                        break;
                    case "id":
                        this.fdt_idField = reader.Value;
                        break;

                }
            }
            if (isEmpty) return;

            while (reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "TimeStamp":
                            DTMItemListSchemaTimeStamp timeStamp = new DTMItemListSchemaTimeStamp();
                            timeStamp.Deserialize(ref reader);
                            this.timeStampField = timeStamp;
                            break;
                        case "Quality":
                            DTMItemListSchemaQuality quality = new DTMItemListSchemaQuality();
                            quality.Deserialize(ref reader);
                            this.qualityField = quality;
                            break;
                        case "Variant":
                            Fdt_Variant variant = new Fdt_Variant();
                            variant.Deserialize(ref reader);
                            this.groupInDtmItemField = variant;
                            break;
                        case "ItemError":
                            DTMItemListSchemaItemError itemError = new DTMItemListSchemaItemError();
                            itemError.Deserialize(ref reader);
                            this.groupInDtmItemField = itemError;
                            break;

                    }
                }
                if (reader.LocalName == "DtmItem" && reader.NodeType == System.Xml.XmlNodeType.EndElement && depth == reader.Depth) {
                    return;
                }
            }
        }
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMItemListSchemaTimeStamp {
        
        private string fdt_nodeIdField;
        
        private System.DateTime fdt_timeField;
        
        private bool fdt_timeFieldSpecified;
        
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
        public System.DateTime time {
            get {
                return this.fdt_timeField;
            }
            set {
                this.fdt_timeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool timeSpecified {
            get {
                return this.fdt_timeFieldSpecified;
            }
            set {
                this.fdt_timeFieldSpecified = value;
            }
        }
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            
            bool isEmpty = reader.IsEmptyElement;
            int depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType != System.Xml.XmlNodeType.Attribute) continue;
                switch (reader.LocalName)
                {
                    case "nodeId":
                        this.fdt_nodeIdField = reader.Value;
                        break;
                    case "time":
                        if (reader.Value != string.Empty) { 
                            this.fdt_timeField = reader.ReadContentAsDateTime();
                            this.fdt_timeFieldSpecified = true;
                        }
                        break;

                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMItemListSchemaQuality {
        
        private string fdt_nodeIdField;
        
        private string qualityBitsField;
        
        private string limitBitsField;
        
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
        public string qualityBits {
            get {
                return this.qualityBitsField;
            }
            set {
                this.qualityBitsField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string limitBits {
            get {
                return this.limitBitsField;
            }
            set {
                this.limitBitsField = value;
            }
        }
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            
            bool isEmpty = reader.IsEmptyElement;
            int depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType != System.Xml.XmlNodeType.Attribute) continue;
                switch (reader.LocalName)
                {
                    case "nodeId":
                        this.fdt_nodeIdField = reader.Value;
                        break;
                    case "qualityBits":
                        this.qualityBitsField = reader.Value;
                        break;
                    case "limitBits":
                        this.limitBitsField = reader.Value;
                        break;

                }
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMItemListSchemaUnitDescription {
        
        private object[] groupInUnitDescriptionField;
        
        private string fdt_nodeIdField;
        
        public DTMItemListSchemaUnitDescription() {
            this.groupInUnitDescriptionField = new object[0];
        }
        
        [System.Xml.Serialization.XmlElementAttribute("ItemReference", typeof(DTMItemListSchemaItemReference))]
        [System.Xml.Serialization.XmlElementAttribute("EnumeratorEntry", typeof(Fdt_EnumeratorEntry), Namespace="x-schema:FDTDataTypesSchema.xml")]
        public object[] GroupInUnitDescription {
            get {
                return this.groupInUnitDescriptionField;
            }
            set {
                this.groupInUnitDescriptionField = value;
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
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            
            bool isEmpty = reader.IsEmptyElement;
            int depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType != System.Xml.XmlNodeType.Attribute) continue;
                switch (reader.LocalName)
                {
                    case "nodeId":
                        this.fdt_nodeIdField = reader.Value;
                        break;

                }
            }
            if (isEmpty) return;

            while (reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "ItemReference":
                            DTMItemListSchemaItemReference itemReference = new DTMItemListSchemaItemReference();
                            itemReference.Deserialize(ref reader);
                            Array.Resize<object>(ref this.groupInUnitDescriptionField, this.groupInUnitDescriptionField.Length + 1);
                            this.groupInUnitDescriptionField[this.groupInUnitDescriptionField.Length - 1] = itemReference;
                            break;
                        case "EnumeratorEntry":
                            Fdt_EnumeratorEntry enumeratorEntry = new Fdt_EnumeratorEntry();
                            enumeratorEntry.Deserialize(ref reader);
                            Array.Resize<object>(ref this.groupInUnitDescriptionField, this.groupInUnitDescriptionField.Length + 1);
                            this.groupInUnitDescriptionField[this.groupInUnitDescriptionField.Length - 1] = enumeratorEntry;
                            break;

                    }
                }
                if (reader.LocalName == "UnitDescription" && reader.NodeType == System.Xml.XmlNodeType.EndElement && depth == reader.Depth) {
                    return;
                }
            }
        }
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMItemListSchemaItemKind {
        
        private string fdt_nodeIdField;
        
        private string itemKindField;
        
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
        public string itemKind {
            get {
                return this.itemKindField;
            }
            set {
                this.itemKindField = value;
            }
        }
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            
            bool isEmpty = reader.IsEmptyElement;
            int depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType != System.Xml.XmlNodeType.Attribute) continue;
                switch (reader.LocalName)
                {
                    case "nodeId":
                        this.fdt_nodeIdField = reader.Value;
                        break;
                    case "itemKind":
                        this.itemKindField = reader.Value;
                        break;

                }
            }
        }
    }
}
