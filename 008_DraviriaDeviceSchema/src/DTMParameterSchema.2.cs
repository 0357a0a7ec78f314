namespace Draviria.DeviceSchema
{
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(ElementName="FDT", Namespace="x-schema:DTMParameterSchema.xml", IsNullable=false)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMParameterSchemaFDT {
        
        private Fdt_DtmDeviceType fdt_DtmDeviceTypeField;
        
        private DTMParameterSchemaDtmDevice dtmDeviceField;
        
        private string fdt_nodeIdField;
        
        private string fdt_storageStateField;
        
        private string fdt_dataSetStateField;
        
        private int fdt_modifiedInDeviceField;
        
        private bool fdt_modifiedInDeviceFieldSpecified;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("DtmDeviceType", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_DtmDeviceType DtmDeviceType {
            get {
                return this.fdt_DtmDeviceTypeField;
            }
            set {
                this.fdt_DtmDeviceTypeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("DtmDevice")]
        public DTMParameterSchemaDtmDevice DtmDevice {
            get {
                return this.dtmDeviceField;
            }
            set {
                this.dtmDeviceField = value;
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
        public string storageState {
            get {
                return this.fdt_storageStateField;
            }
            set {
                this.fdt_storageStateField = value;
            }
        }

       /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string dataSetState {
            get {
                return this.fdt_dataSetStateField;
            }
            set {
                this.fdt_dataSetStateField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public int modifiedInDevice {
            get {
                return this.fdt_modifiedInDeviceField;
            }
            set {
                this.fdt_modifiedInDeviceField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool modifiedInDeviceSpecified {
            get {
                return this.fdt_modifiedInDeviceFieldSpecified;
            }
            set {
                this.fdt_modifiedInDeviceFieldSpecified = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool isEmptyElement = reader.IsEmptyElement;
            int depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                        case "storageState":
                            this.fdt_storageStateField = reader.Value;
                            break;
                        case "dataSetState":
                            this.fdt_dataSetStateField = reader.Value;
                            break;
                        case "modifiedInDevice":
                            if (reader.Value != string.Empty)
                            {
                                this.fdt_modifiedInDeviceField = reader.ReadContentAsInt();
                                this.fdt_modifiedInDeviceFieldSpecified = true;
                            }
                            break;
                    }
                }
            }
            while (!isEmptyElement && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "DtmDeviceType":
                            this.fdt_DtmDeviceTypeField = new Fdt_DtmDeviceType();
                            this.fdt_DtmDeviceTypeField.Deserialize(ref reader);
                            break;
                        case "DtmDevice":
                            this.dtmDeviceField = new DTMParameterSchemaDtmDevice();
                            this.dtmDeviceField.Deserialize(ref reader);
                            break;
                    }
                }
                if (reader.LocalName == "FDT" && reader.NodeType == System.Xml.XmlNodeType.EndElement && depth == reader.Depth)
                {
                    break;
                }
            }
        }

        // copy all members that are not readonly/set only
        public void CopyTo(DTMParameterSchemaFDT destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_storageStateField = this.fdt_storageStateField;
            destination.fdt_dataSetStateField = this.fdt_dataSetStateField;
            destination.fdt_modifiedInDeviceField = this.fdt_modifiedInDeviceField;
            destination.fdt_modifiedInDeviceFieldSpecified = this.fdt_modifiedInDeviceFieldSpecified;
            destination.fdt_DtmDeviceTypeField = this.fdt_DtmDeviceTypeField == null ? null : new Fdt_DtmDeviceType();
            if (this.fdt_DtmDeviceTypeField != null) this.fdt_DtmDeviceTypeField.CopyTo(destination.fdt_DtmDeviceTypeField);
            destination.dtmDeviceField = this.dtmDeviceField == null ? null : new DTMParameterSchemaDtmDevice();
            if (this.dtmDeviceField != null) this.dtmDeviceField.CopyTo(destination.dtmDeviceField);
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMParameterSchemaDtmDevice {
        
        private fdt_ChannelReferences[] fdt_ChannelReferencesField;
        
        private DTMParameterSchemaBusInformation[] busInformationField;
        
        private DTMParameterSchemaInternalTopology[] internalTopologyField;
        
        private DTMParameterSchemaExportedVariables[] exportedVariablesField;
        
        private string fdt_nodeIdField;
        
        private int fdt_readAccessField;
        
        private bool fdt_readAccessFieldSpecified;
        
        private int fdt_writeAccessField;
        
        private bool fdt_writeAccessFieldSpecified;
        
        private string fdt_tagField;
        
        private int redundantField;
        
        private bool redundantFieldSpecified;
        
        public DTMParameterSchemaDtmDevice() {
            this.fdt_ChannelReferencesField = new fdt_ChannelReferences[0];
            this.busInformationField = new DTMParameterSchemaBusInformation[0];
            this.internalTopologyField = new DTMParameterSchemaInternalTopology[0];
            this.exportedVariablesField = new DTMParameterSchemaExportedVariables[0];
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ChannelReferences", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public fdt_ChannelReferences[] ChannelReferences {
            get {
                return this.fdt_ChannelReferencesField;
            }
            set {
                this.fdt_ChannelReferencesField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("BusInformation")]
        public DTMParameterSchemaBusInformation[] BusInformation {
            get {
                return this.busInformationField;
            }
            set {
                this.busInformationField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("InternalTopology")]
        public DTMParameterSchemaInternalTopology[] InternalTopology {
            get {
                return this.internalTopologyField;
            }
            set {
                this.internalTopologyField = value;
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
        public string tag {
            get {
                return this.fdt_tagField;
            }
            set {
                this.fdt_tagField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int redundant {
            get {
                return this.redundantField;
            }
            set {
                this.redundantField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool redundantSpecified {
            get {
                return this.redundantFieldSpecified;
            }
            set {
                this.redundantFieldSpecified = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool isEmptyElement = reader.IsEmptyElement;
            int depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                        case "readAccess":
                            if (reader.Value != string.Empty)
                            {
                                this.fdt_readAccessField = reader.ReadContentAsInt();
                                this.fdt_readAccessFieldSpecified = true;
                            }
                            break;
                        case "writeAccess":
                            if (reader.Value != string.Empty)
                            {
                                this.fdt_writeAccessField = reader.ReadContentAsInt();
                                this.fdt_writeAccessFieldSpecified = true;
                            }
                            break;
                        case "tag":
                            this.fdt_tagField = reader.Value;
                            break;
                        case "redundant":
                            if (reader.Value != string.Empty)
                            {
                                this.redundantField = reader.ReadContentAsInt();
                                this.redundantFieldSpecified = true;
                            }
                            break;
                    }
                }
            }
            while (!isEmptyElement && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "ChannelReferences":
                            fdt_ChannelReferences assign = new fdt_ChannelReferences();
                            assign.Deserialize(ref reader);
                            System.Array.Resize<fdt_ChannelReferences>(ref this.fdt_ChannelReferencesField, this.fdt_ChannelReferencesField.Length + 1);
                            this.fdt_ChannelReferencesField[this.fdt_ChannelReferencesField.Length - 1] = assign;
                            break;
                        case "BusInformation":
                            DTMParameterSchemaBusInformation busInformation = new DTMParameterSchemaBusInformation();
                            busInformation.Deserialize(ref reader);
                            System.Array.Resize<DTMParameterSchemaBusInformation>(ref this.busInformationField, this.busInformationField.Length + 1);
                            this.busInformationField[this.busInformationField.Length - 1] = busInformation;
                            break;
                        case "InternalTopology":
                            DTMParameterSchemaInternalTopology internalTopology = new DTMParameterSchemaInternalTopology();
                            internalTopology.Deserialize(ref reader);
                            System.Array.Resize<DTMParameterSchemaInternalTopology>(ref this.internalTopologyField, this.internalTopologyField.Length + 1);
                            this.internalTopologyField[this.internalTopologyField.Length - 1] = internalTopology;
                            break;
                        case "ExportedVariables":
                            DTMParameterSchemaExportedVariables exportedVariables = new DTMParameterSchemaExportedVariables();
                            exportedVariables.Deserialize(ref reader);
                            System.Array.Resize<DTMParameterSchemaExportedVariables>(ref this.exportedVariablesField, this.exportedVariablesField.Length + 1);
                            this.exportedVariablesField[this.exportedVariablesField.Length - 1] = exportedVariables;
                            break;
                    }
                }
                if (reader.LocalName == "DtmDevice" && reader.NodeType == System.Xml.XmlNodeType.EndElement && depth == reader.Depth)
                {
                    break;
                }
            }
        }

        // copy all members that are not readonly/set only
        public void CopyTo(DTMParameterSchemaDtmDevice destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_readAccessField = this.fdt_readAccessField;
            destination.fdt_readAccessFieldSpecified = this.fdt_readAccessFieldSpecified;
            destination.fdt_writeAccessField = this.fdt_writeAccessField;
            destination.fdt_writeAccessFieldSpecified = this.fdt_writeAccessFieldSpecified;
            destination.fdt_tagField = this.fdt_tagField;
            destination.redundantField = this.redundantField;
            destination.redundantFieldSpecified = this.redundantFieldSpecified;
            foreach(fdt_ChannelReferences fdt_ChannelReferencesItem in this.fdt_ChannelReferencesField) 
            {
                fdt_ChannelReferences fdt_ChannelReferencesItemCopy = new fdt_ChannelReferences();
                fdt_ChannelReferencesItem.CopyTo(fdt_ChannelReferencesItemCopy);
                int index = destination.fdt_ChannelReferencesField.Length;
                System.Array.Resize<fdt_ChannelReferences>(ref destination.fdt_ChannelReferencesField, index + 1);
                destination.fdt_ChannelReferencesField[index] = fdt_ChannelReferencesItemCopy;
            }
            foreach(DTMParameterSchemaBusInformation DTMParameterSchemaBusInformationItem in this.busInformationField) 
            {
                DTMParameterSchemaBusInformation DTMParameterSchemaBusInformationItemCopy = new DTMParameterSchemaBusInformation();
                DTMParameterSchemaBusInformationItem.CopyTo(DTMParameterSchemaBusInformationItemCopy);
                int index = destination.busInformationField.Length;
                System.Array.Resize<DTMParameterSchemaBusInformation>(ref destination.busInformationField, index + 1);
                destination.busInformationField[index] = DTMParameterSchemaBusInformationItemCopy;
            }
            foreach(DTMParameterSchemaInternalTopology DTMParameterSchemaInternalTopologyItem in this.internalTopologyField) 
            {
                DTMParameterSchemaInternalTopology DTMParameterSchemaInternalTopologyItemCopy = new DTMParameterSchemaInternalTopology();
                DTMParameterSchemaInternalTopologyItem.CopyTo(DTMParameterSchemaInternalTopologyItemCopy);
                int index = destination.internalTopologyField.Length;
                System.Array.Resize<DTMParameterSchemaInternalTopology>(ref destination.internalTopologyField, index + 1);
                destination.internalTopologyField[index] = DTMParameterSchemaInternalTopologyItemCopy;
            }
            foreach(DTMParameterSchemaExportedVariables DTMParameterSchemaExportedVariablesItem in this.exportedVariablesField) 
            {
                DTMParameterSchemaExportedVariables DTMParameterSchemaExportedVariablesItemCopy = new DTMParameterSchemaExportedVariables();
                DTMParameterSchemaExportedVariablesItem.CopyTo(DTMParameterSchemaExportedVariablesItemCopy);
                int index = destination.exportedVariablesField.Length;
                System.Array.Resize<DTMParameterSchemaExportedVariables>(ref destination.exportedVariablesField, index + 1);
                destination.exportedVariablesField[index] = DTMParameterSchemaExportedVariablesItemCopy;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMParameterSchemaInternalTopology {
        
        private DTMParameterSchemaBusInformation[] busInformationField;
        
        private DTMParameterSchemaInternalChannel[] internalChannelField;
        
        private int fdt_readAccessField;
        
        private bool fdt_readAccessFieldSpecified;
        
        private int fdt_writeAccessField;
        
        private bool fdt_writeAccessFieldSpecified;
        
        private string fdt_nodeIdField;
        
        public DTMParameterSchemaInternalTopology() {
            this.busInformationField = new DTMParameterSchemaBusInformation[0];
            this.internalChannelField = new DTMParameterSchemaInternalChannel[0];
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("BusInformation")]
        public DTMParameterSchemaBusInformation[] BusInformation {
            get {
                return this.busInformationField;
            }
            set {
                this.busInformationField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("InternalChannel")]
        public DTMParameterSchemaInternalChannel[] InternalChannel {
            get {
                return this.internalChannelField;
            }
            set {
                this.internalChannelField = value;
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
            bool isEmptyElement = reader.IsEmptyElement;
            int depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                        case "readAccess":
                            if (reader.Value != string.Empty)
                            {
                                this.fdt_readAccessField = reader.ReadContentAsInt();
                                this.fdt_readAccessFieldSpecified = true;
                            }
                            break;
                        case "writeAccess":
                            if (reader.Value != string.Empty)
                            {
                                this.fdt_writeAccessField = reader.ReadContentAsInt();
                                this.fdt_writeAccessFieldSpecified = true;
                            }
                            break;
                    }
                }
            }
            while (!isEmptyElement && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "BusInformation":
                            DTMParameterSchemaBusInformation assign = new DTMParameterSchemaBusInformation();
                            assign.Deserialize(ref reader);
                            System.Array.Resize<DTMParameterSchemaBusInformation>(ref this.busInformationField, this.busInformationField.Length + 1);
                            this.busInformationField[this.busInformationField.Length - 1] = assign;
                            break;
                        case "InternalChannel":
                            DTMParameterSchemaInternalChannel internalChannel = new DTMParameterSchemaInternalChannel();
                            internalChannel.Deserialize(ref reader);
                            System.Array.Resize<DTMParameterSchemaInternalChannel>(ref this.internalChannelField, this.internalChannelField.Length + 1);
                            this.internalChannelField[this.internalChannelField.Length - 1] = internalChannel;
                            break;
                    }
                }
                if (reader.LocalName == "InternalTopology" && reader.NodeType == System.Xml.XmlNodeType.EndElement && depth == reader.Depth)
                {
                    break;
                }
            }
        }

        // copy all members that are not readonly/set only
        public void CopyTo(DTMParameterSchemaInternalTopology destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_readAccessField = this.fdt_readAccessField;
            destination.fdt_readAccessFieldSpecified = this.fdt_readAccessFieldSpecified;
            destination.fdt_writeAccessField = this.fdt_writeAccessField;
            destination.fdt_writeAccessFieldSpecified = this.fdt_writeAccessFieldSpecified;
            foreach(DTMParameterSchemaBusInformation DTMParameterSchemaBusInformationItem in this.busInformationField) 
            {
                DTMParameterSchemaBusInformation DTMParameterSchemaBusInformationItemCopy = new DTMParameterSchemaBusInformation();
                DTMParameterSchemaBusInformationItem.CopyTo(DTMParameterSchemaBusInformationItemCopy);
                int index = destination.busInformationField.Length;
                System.Array.Resize<DTMParameterSchemaBusInformation>(ref destination.busInformationField, index + 1);
                destination.busInformationField[index] = DTMParameterSchemaBusInformationItemCopy;
            }
            foreach(DTMParameterSchemaInternalChannel DTMParameterSchemaInternalChannelItem in this.internalChannelField) 
            {
                DTMParameterSchemaInternalChannel DTMParameterSchemaInternalChannelItemCopy = new DTMParameterSchemaInternalChannel();
                DTMParameterSchemaInternalChannelItem.CopyTo(DTMParameterSchemaInternalChannelItemCopy);
                int index = destination.internalChannelField.Length;
                System.Array.Resize<DTMParameterSchemaInternalChannel>(ref destination.internalChannelField, index + 1);
                destination.internalChannelField[index] = DTMParameterSchemaInternalChannelItemCopy;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMParameterSchemaInternalChannel {
        
        private DTMParameterSchemaModule[] moduleField;
        
        private int fdt_readAccessField;
        
        private bool fdt_readAccessFieldSpecified;
        
        private int fdt_writeAccessField;
        
        private bool fdt_writeAccessFieldSpecified;
        
        private string fdt_nodeIdField;
        
        public DTMParameterSchemaInternalChannel() {
            this.moduleField = new DTMParameterSchemaModule[0];
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Module")]
        public DTMParameterSchemaModule[] Module {
            get {
                return this.moduleField;
            }
            set {
                this.moduleField = value;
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
            bool isEmptyElement = reader.IsEmptyElement;
            int depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                        case "readAccess":
                            if (reader.Value != string.Empty)
                            {
                                this.fdt_readAccessField = reader.ReadContentAsInt();
                                this.fdt_readAccessFieldSpecified = true;
                            }
                            break;
                        case "writeAccess":
                            if (reader.Value != string.Empty)
                            {
                                this.fdt_writeAccessField = reader.ReadContentAsInt();
                                this.fdt_writeAccessFieldSpecified = true;
                            }
                            break;
                    }
                }
            }
            while (!isEmptyElement && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "Module":
                            DTMParameterSchemaModule assign = new DTMParameterSchemaModule();
                            assign.Deserialize(ref reader);
                            System.Array.Resize<DTMParameterSchemaModule>(ref this.moduleField, this.moduleField.Length + 1);
                            this.moduleField[this.moduleField.Length - 1] = assign;
                            break;
                    }
                }
                if (reader.LocalName == "InternalChannel" && reader.NodeType == System.Xml.XmlNodeType.EndElement && depth == reader.Depth)
                {
                    break;
                }
            }
        }

        // copy all members that are not readonly/set only
        public void CopyTo(DTMParameterSchemaInternalChannel destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_readAccessField = this.fdt_readAccessField;
            destination.fdt_readAccessFieldSpecified = this.fdt_readAccessFieldSpecified;
            destination.fdt_writeAccessField = this.fdt_writeAccessField;
            destination.fdt_writeAccessFieldSpecified = this.fdt_writeAccessFieldSpecified;
            foreach(DTMParameterSchemaModule DTMParameterSchemaModuleItem in this.moduleField) 
            {
                DTMParameterSchemaModule DTMParameterSchemaModuleItemCopy = new DTMParameterSchemaModule();
                DTMParameterSchemaModuleItem.CopyTo(DTMParameterSchemaModuleItemCopy);
                int index = destination.moduleField.Length;
                System.Array.Resize<DTMParameterSchemaModule>(ref destination.moduleField, index + 1);
                destination.moduleField[index] = DTMParameterSchemaModuleItemCopy;
            }
        }
    }
}
