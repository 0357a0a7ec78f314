namespace Draviria.DeviceSchema {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMInformationSchemaDtmInfo {
        
        private DTMInformationSchemaFDTVersion[] fDTVersionField;
        
        private Fdt_VersionInformation[] fdt_VersionInformationField;
        
        private DTMInformationSchemaDtmSchemaPaths[] dtmSchemaPathsField;
        
        private DTMInformationSchemaDtmDeviceTypes[] dtmDeviceTypesField;
        
        private string fdt_nodeIdField;
        
        public DTMInformationSchemaDtmInfo() {
            this.fDTVersionField = new DTMInformationSchemaFDTVersion[0];
            this.fdt_VersionInformationField = new Fdt_VersionInformation[0];
            this.dtmSchemaPathsField = new DTMInformationSchemaDtmSchemaPaths[0];
            this.dtmDeviceTypesField = new DTMInformationSchemaDtmDeviceTypes[0];
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("FDTVersion")]
        public DTMInformationSchemaFDTVersion[] FDTVersion {
            get {
                return this.fDTVersionField;
            }
            set {
                this.fDTVersionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("VersionInformation", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_VersionInformation[] VersionInformation {
            get {
                return this.fdt_VersionInformationField;
            }
            set {
                this.fdt_VersionInformationField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("DtmSchemaPaths")]
        public DTMInformationSchemaDtmSchemaPaths[] DtmSchemaPaths {
            get {
                return this.dtmSchemaPathsField;
            }
            set {
                this.dtmSchemaPathsField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("DtmDeviceTypes")]
        public DTMInformationSchemaDtmDeviceTypes[] DtmDeviceTypes {
            get {
                return this.dtmDeviceTypesField;
            }
            set {
                this.dtmDeviceTypesField = value;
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

        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            bool isEmptyElement = reader.IsEmptyElement;
            int initialDepth = reader.Depth;
            while (reader.MoveToNextAttribute()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                    }
                }
            }

            while (!isEmptyElement && reader.Read()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Element) {
                    switch (reader.LocalName) {
                        case "FDTVersion":
                            DTMInformationSchemaFDTVersion temporaryFDTVersion
                                = new DTMInformationSchemaFDTVersion();
                            temporaryFDTVersion.Deserialize(ref reader);
                            System.Array.Resize(ref this.fDTVersionField, this.fDTVersionField.Length + 1);
                            this.fDTVersionField[this.fDTVersionField.Length - 1] = temporaryFDTVersion;
                            break;
                        case "VersionInformation":
                            Fdt_VersionInformation tempVersionInformation
                                = new Fdt_VersionInformation();
                            tempVersionInformation.Deserialize(ref reader);
                            System.Array.Resize(ref this.fdt_VersionInformationField, this.fdt_VersionInformationField.Length + 1);
                            this.fdt_VersionInformationField[this.fdt_VersionInformationField.Length - 1] = tempVersionInformation;
                            break;
                        case "DtmSchemaPaths":
                            DTMInformationSchemaDtmSchemaPaths temporaryDtmSchemaPaths
                                = new DTMInformationSchemaDtmSchemaPaths();
                            temporaryDtmSchemaPaths.Deserialize(ref reader);
                            System.Array.Resize(ref this.dtmSchemaPathsField, this.dtmSchemaPathsField.Length + 1);
                            this.dtmSchemaPathsField[this.dtmSchemaPathsField.Length - 1] = temporaryDtmSchemaPaths;
                            break;
                        case "DtmDeviceTypes":
                            DTMInformationSchemaDtmDeviceTypes temporaryDtmDeviceTypes
                                = new DTMInformationSchemaDtmDeviceTypes();
                            temporaryDtmDeviceTypes.Deserialize(ref reader);
                            System.Array.Resize(ref this.dtmDeviceTypesField, this.dtmDeviceTypesField.Length + 1);
                            this.dtmDeviceTypesField[this.dtmDeviceTypesField.Length - 1] = temporaryDtmDeviceTypes;
                            break;

                    }
                }

                // Forcibly break if the number of Sibling element is more than 2.
                if (reader.LocalName == "DtmInfo"
                    && reader.NodeType == System.Xml.XmlNodeType.EndElement
                    && initialDepth == reader.Depth) {
                    return;
                }
            }
        }

        public void CopyTo(DTMInformationSchemaDtmInfo destination) {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            
            destination.fDTVersionField = new DTMInformationSchemaFDTVersion[this.fDTVersionField.Length];
            for (int i = 0; i < this.fDTVersionField.Length; ++i) {
                destination.fDTVersionField[i] = new DTMInformationSchemaFDTVersion();
                this.fDTVersionField[i].CopyTo(destination.fDTVersionField[i]);
            }

            destination.fdt_VersionInformationField = new Fdt_VersionInformation[this.fdt_VersionInformationField.Length];
            for (int i=0; i < this.fdt_VersionInformationField.Length; ++i) {
                destination.fdt_VersionInformationField[i] = new Fdt_VersionInformation();
                this.fdt_VersionInformationField[i].CopyTo(destination.fdt_VersionInformationField[i]);
            }

            destination.dtmDeviceTypesField = new DTMInformationSchemaDtmDeviceTypes[this.dtmDeviceTypesField.Length];
            for (int i = 0; i < this.dtmDeviceTypesField.Length; ++i) {
                destination.dtmDeviceTypesField[i] = new DTMInformationSchemaDtmDeviceTypes();
                this.dtmDeviceTypesField[i].CopyTo(destination.dtmDeviceTypesField[i]);
            }

            destination.dtmSchemaPathsField = new DTMInformationSchemaDtmSchemaPaths[this.dtmSchemaPathsField.Length];
            for (int i = 0; i < this.dtmSchemaPathsField.Length; ++i) {
                destination.dtmSchemaPathsField[i] = new DTMInformationSchemaDtmSchemaPaths();
                this.dtmSchemaPathsField[i].CopyTo(destination.dtmSchemaPathsField[i]);
            }
        }
    }
}
