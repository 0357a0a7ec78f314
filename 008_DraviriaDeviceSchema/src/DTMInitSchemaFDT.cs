namespace Draviria.DeviceSchema {
    using System.Xml.Serialization;
    
    /// <remarks>Root of the init document: the device types a new DTM instance is made for.</remarks>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute(ElementName="FDT", Namespace="x-schema:DTMInitSchema.xml", IsNullable=false)]
    public class DTMInitSchemaFDT {
        
        private Fdt_DtmDeviceType[] fdt_DtmDeviceTypeField;
        
        public DTMInitSchemaFDT() {
            this.fdt_DtmDeviceTypeField = new Fdt_DtmDeviceType[0];
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("DtmDeviceType", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_DtmDeviceType[] DtmDeviceType {
            get {
                return this.fdt_DtmDeviceTypeField;
            }
            set {
                this.fdt_DtmDeviceTypeField = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            bool isEmptyElement = reader.IsEmptyElement;
            int initialDepth = reader.Depth;

            while (!isEmptyElement && reader.Read()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Element) {
                    switch (reader.LocalName) {
                        case "DtmDeviceType":
                            Fdt_DtmDeviceType temporaryDtmDeviceType = new Fdt_DtmDeviceType();
                            temporaryDtmDeviceType.Deserialize(ref reader);
                            System.Array.Resize(ref this.fdt_DtmDeviceTypeField, this.fdt_DtmDeviceTypeField.Length + 1);
                            this.fdt_DtmDeviceTypeField[this.fdt_DtmDeviceTypeField.Length - 1] = temporaryDtmDeviceType;
                            break;
                    }
                }

                if (reader.LocalName == "FDT"
                    && reader.NodeType == System.Xml.XmlNodeType.EndElement
                    && initialDepth == reader.Depth) {
                    return;
                }
            }
        }
    }
}
