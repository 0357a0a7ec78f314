namespace Draviria.DeviceSchema {
    using System;
    using System.Xml.Serialization;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMParameterSchemaModule {
        
        private Fdt_VersionInformation[] fdt_VersionInformationField;
        
        private fdt_ChannelReferences[] fdt_ChannelReferencesField;
        
        private DTMParameterSchemaExportedVariables[] exportedVariablesField;
        
        private string fdt_nodeIdField;
        
        private int fdt_readAccessField;
        
        private bool fdt_readAccessFieldSpecified;
        
        private int fdt_writeAccessField;
        
        private bool fdt_writeAccessFieldSpecified;
        
        private uint moduleIdField;
        
        private bool moduleIdFieldSpecified;
        
        private uint moduleTypeIdField;
        
        private bool moduleTypeIdFieldSpecified;
        
        private uint slotField;
        
        private bool slotFieldSpecified;
        
        private int redundantField;
        
        private bool redundantFieldSpecified;
        
        private byte[] configurationDataField;

        public DTMParameterSchemaModule() {
            this.fdt_VersionInformationField = new Fdt_VersionInformation[0];
            this.fdt_ChannelReferencesField = new fdt_ChannelReferences[0];
            this.exportedVariablesField = new DTMParameterSchemaExportedVariables[0];
            this.configurationDataField = new byte[0];
        }

        [System.Xml.Serialization.XmlElementAttribute("VersionInformation"
        , Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_VersionInformation[] VersionInformation {
            get {
                return this.fdt_VersionInformationField;
            }
            set {
                this.fdt_VersionInformationField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("ChannelReferences"
        , Namespace="x-schema:FDTDataTypesSchema.xml")]
        public fdt_ChannelReferences[] ChannelReferences {
            get {
                return this.fdt_ChannelReferencesField;
            }
            set {
                this.fdt_ChannelReferencesField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("ExportedVariables")]
        public DTMParameterSchemaExportedVariables[] ExportedVariables {
            get {
                return this.exportedVariablesField;
            }
            set {
                this.exportedVariablesField = value;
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
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public uint moduleTypeId {
            get {
                return this.moduleTypeIdField;
            }
            set {
                this.moduleTypeIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool moduleTypeIdSpecified {
            get {
                return this.moduleTypeIdFieldSpecified;
            }
            set {
                this.moduleTypeIdFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public uint slot {
            get {
                return this.slotField;
            }
            set {
                this.slotField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool slotSpecified {
            get {
                return this.slotFieldSpecified;
            }
            set {
                this.slotFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int redundant {
            get {
                return this.redundantField;
            }
            set {
                this.redundantField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool redundantSpecified {
            get {
                return this.redundantFieldSpecified;
            }
            set {
                this.redundantFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="hexBinary")]
        public byte[] configurationData {
            get {
                return this.configurationDataField;
            }
            set {
                this.configurationDataField = value;
            }
        }
        
        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool IsEmptyElement = reader.IsEmptyElement;
            int _Depth_ = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            fdt_nodeIdField = reader.Value;
                            break;
                        case "readAccess":
                            if (reader.Value != string.Empty) {
                                fdt_readAccessField = reader.ReadContentAsInt();
                                fdt_readAccessFieldSpecified = true;
                            }
                            break;
                        case "writeAccess":
                            if (reader.Value != string.Empty) {
                                fdt_writeAccessField = reader.ReadContentAsInt();
                                fdt_writeAccessFieldSpecified = true;
                            }
                            break;
                        case "moduleId":
                            if (reader.Value != string.Empty) {
                                moduleIdField = (uint)reader.ReadContentAsLong();
                                moduleIdFieldSpecified = true;
                            }
                            break;
                        case "moduleTypeId":
                            if (reader.Value != string.Empty) {
                                moduleTypeIdField = (uint)reader.ReadContentAsLong();
                                moduleTypeIdFieldSpecified = true;
                            }
                            break;
                        case "slot":
                            if (reader.Value != string.Empty) {
                                slotField = (uint)reader.ReadContentAsLong();
                                slotFieldSpecified = true;
                            }
                            break;
                        case "redundant":
                            if (reader.Value != string.Empty) {
                                redundantField = reader.ReadContentAsInt();
                                redundantFieldSpecified = true;
                            }
                            break;
                        case "configurationData":
                            if (reader.Value != string.Empty) {
                                int length = reader.Value.Length / 2;
                                Array.Resize(ref configurationDataField, length);
                                reader.ReadContentAsBinHex(configurationDataField, 0, length);
                            }
                            break;
                    }
                }
            }
            while (!IsEmptyElement && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "VersionInformation":
                            Fdt_VersionInformation tmpFdt_VersionInformationField = new Fdt_VersionInformation();
                            tmpFdt_VersionInformationField.Deserialize(ref reader);
                            Array.Resize(ref fdt_VersionInformationField, fdt_VersionInformationField.Length + 1);
                            fdt_VersionInformationField[fdt_VersionInformationField.Length - 1] = tmpFdt_VersionInformationField;
                            break;
                        case "ChannelReferences":
                            fdt_ChannelReferences tmpfdt_ChannelReferencesField = new fdt_ChannelReferences();
                            tmpfdt_ChannelReferencesField.Deserialize(ref reader);
                            Array.Resize(ref fdt_ChannelReferencesField, fdt_ChannelReferencesField.Length + 1);
                            fdt_ChannelReferencesField[fdt_ChannelReferencesField.Length - 1] = tmpfdt_ChannelReferencesField;
                            break;
                        case "ExportedVariables":
                            DTMParameterSchemaExportedVariables tmpExportedVariablesField = new DTMParameterSchemaExportedVariables();
                            tmpExportedVariablesField.Deserialize(ref reader);
                            Array.Resize(ref exportedVariablesField, exportedVariablesField.Length + 1);
                            exportedVariablesField[exportedVariablesField.Length - 1] = tmpExportedVariablesField;
                            break;
                    }
                }
                if (reader.LocalName == "Module" && reader.NodeType == System.Xml.XmlNodeType.EndElement && _Depth_ == reader.Depth)
                {
                    break;
                }
            }
        }
        
        public void CopyTo(DTMParameterSchemaModule destination)
        {
            destination.fdt_nodeIdField = fdt_nodeIdField;
            destination.fdt_readAccessField = fdt_readAccessField;
            destination.fdt_readAccessFieldSpecified = fdt_readAccessFieldSpecified;
            destination.fdt_writeAccessField = fdt_writeAccessField;
            destination.fdt_writeAccessFieldSpecified = fdt_writeAccessFieldSpecified;
            destination.moduleIdField = moduleIdField;
            destination.moduleIdFieldSpecified = moduleIdFieldSpecified;
            destination.moduleTypeIdField = moduleTypeIdField;
            destination.moduleTypeIdFieldSpecified = moduleTypeIdFieldSpecified;
            destination.slotField = slotField;
            destination.slotFieldSpecified = slotFieldSpecified;
            destination.redundantField = redundantField;
            destination.redundantFieldSpecified = redundantFieldSpecified;
            destination.configurationDataField = (byte[])configurationDataField.Clone();

            foreach (Fdt_VersionInformation sourceFdt_VersionInformationField in this.fdt_VersionInformationField)
            {
                Fdt_VersionInformation tmpFdt_VersionInformationField = new Fdt_VersionInformation();
                sourceFdt_VersionInformationField.CopyTo(tmpFdt_VersionInformationField);
                int length = destination.fdt_VersionInformationField.Length;
                Array.Resize(ref destination.fdt_VersionInformationField, length + 1);
                destination.fdt_VersionInformationField[length] = tmpFdt_VersionInformationField;
            }
            foreach (fdt_ChannelReferences sourcefdt_ChannelReferencesField in this.fdt_ChannelReferencesField)
            {
                fdt_ChannelReferences tmpfdt_ChannelReferencesField = new fdt_ChannelReferences();
                sourcefdt_ChannelReferencesField.CopyTo(tmpfdt_ChannelReferencesField);
                int length = destination.fdt_ChannelReferencesField.Length;
                Array.Resize(ref destination.fdt_ChannelReferencesField, length + 1);
                destination.fdt_ChannelReferencesField[length] = tmpfdt_ChannelReferencesField;
            }
            foreach (DTMParameterSchemaExportedVariables sourceExportedVariablesField in this.exportedVariablesField)
            {
                DTMParameterSchemaExportedVariables tmpExportedVariablesField = new DTMParameterSchemaExportedVariables();
                sourceExportedVariablesField.CopyTo(tmpExportedVariablesField);
                int length = destination.exportedVariablesField.Length;
                Array.Resize(ref destination.exportedVariablesField, length + 1);
                destination.exportedVariablesField[length] = tmpExportedVariablesField;
            }
        }
    }
}
