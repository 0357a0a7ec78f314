using System;
using System.ComponentModel;
using System.Xml;
using System.Xml.Serialization;

namespace Draviria.DeviceSchema
{
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [Serializable]
    [DesignerCategoryAttribute("code")]
    public class DTMParameterSchemaBusInformation {
        private string[,] schemasName;
        private Fdt_BusRedundancy[] fdt_BusRedundancyField;
        private object[] groupInBusInformation;
        private string fdt_nodeIdField;
        private string fdt_busCategoryField;
        
        public DTMParameterSchemaBusInformation() {
            schemasName = new string[,] {
                { "fdt", "FDTDataTypesSchema.xml" },
                { "mb", "HITModbusAddressSchema.xml" },
                { "", "DTMParameterSchema.xml" }
            };
            this.fdt_BusRedundancyField = new Fdt_BusRedundancy[0];
            this.groupInBusInformation = new object[0];
        }
        
        [System.Xml.Serialization.XmlElementAttribute("BusRedundancy", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_BusRedundancy[] BusRedundancy {
            get {
                return this.fdt_BusRedundancyField;
            }
            set {
                this.fdt_BusRedundancyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("UserDefinedBus", typeof(DTMParameterSchemaUserDefinedBus))]
        [System.Xml.Serialization.XmlElementAttribute("SlaveAddress", typeof(DTMParameterSchemaSlaveAddress))]
        [System.Xml.Serialization.XmlElementAttribute("MasterSlaveBus", typeof(DTMParameterSchemaMasterSlaveBus))]
        public object[] GroupInBusInformation {
            get {
                return this.groupInBusInformation;
            }
            set {
                this.groupInBusInformation = value;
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
        public string busCategory {
            get {
                return this.fdt_busCategoryField;
            }
            set {
                this.fdt_busCategoryField = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            bool isEmpty = reader.IsEmptyElement;
            int baseDepth = reader.Depth;
            
            while (reader.MoveToNextAttribute()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                        case "busCategory":
                            this.fdt_busCategoryField = reader.Value.ToLowerInvariant();
                            break;
                    }
                }
            }

            if (isEmpty) return;

            // Read next node.
            while (reader.Read()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Element) {
                    switch (reader.LocalName) {
                        case "BusRedundancy":
                            Fdt_BusRedundancy busRedundancy = new Fdt_BusRedundancy();
                            busRedundancy.Deserialize(ref reader);
                            Array.Resize<Fdt_BusRedundancy>(ref this.fdt_BusRedundancyField, this.fdt_BusRedundancyField.Length + 1);
                            this.fdt_BusRedundancyField[this.fdt_BusRedundancyField.Length - 1] = busRedundancy;
                            break;
                        case "SlaveAddress":
                            DTMParameterSchemaSlaveAddress slaveAddress = new DTMParameterSchemaSlaveAddress();
                            slaveAddress.Deserialize(ref reader);
                            Array.Resize<object>(ref this.groupInBusInformation, this.groupInBusInformation.Length + 1);
                            this.groupInBusInformation[this.groupInBusInformation.Length - 1] = slaveAddress;
                            break;
                        case "MasterSlaveBus":
                            DTMParameterSchemaMasterSlaveBus masterSlaveBus = new DTMParameterSchemaMasterSlaveBus();
                            masterSlaveBus.Deserialize(ref reader);
                            Array.Resize<object>(ref this.groupInBusInformation, this.groupInBusInformation.Length + 1);
                            this.groupInBusInformation[this.groupInBusInformation.Length - 1] = masterSlaveBus;
                            break;
                        case "UserDefinedBus":
                            DTMParameterSchemaUserDefinedBus userDefinedBus = new DTMParameterSchemaUserDefinedBus();
                            userDefinedBus.Deserialize(ref reader);
                            Array.Resize<object>(ref this.groupInBusInformation, this.groupInBusInformation.Length + 1);
                            this.groupInBusInformation[this.groupInBusInformation.Length - 1] = userDefinedBus;
                            break;
                    }
                }

                if (reader.LocalName == "BusInformation" && reader.NodeType == XmlNodeType.EndElement && baseDepth == reader.Depth)
                    break;
            }
        }

        public void CopyTo(DTMParameterSchemaBusInformation destination) {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_busCategoryField = this.fdt_busCategoryField;

            foreach (Fdt_BusRedundancy item in this.fdt_BusRedundancyField) {
                Fdt_BusRedundancy copy = new Fdt_BusRedundancy();
                item.CopyTo(copy);
                int destinations = destination.fdt_BusRedundancyField.Length;
                Array.Resize<Fdt_BusRedundancy>(ref destination.fdt_BusRedundancyField, destinations + 1);
                destination.fdt_BusRedundancyField[destinations] = copy;
            }
            
            foreach (object item in this.groupInBusInformation) {
                object copy = null;
                if (item is DTMParameterSchemaSlaveAddress) {
                    copy = new DTMParameterSchemaSlaveAddress();
                    ((DTMParameterSchemaSlaveAddress) item).CopyTo((DTMParameterSchemaSlaveAddress) copy);
                }
                
                if (item is DTMParameterSchemaMasterSlaveBus) {
                    copy = new DTMParameterSchemaMasterSlaveBus();
                    ((DTMParameterSchemaMasterSlaveBus) item).CopyTo((DTMParameterSchemaMasterSlaveBus) copy);
                }
                
                if (item is DTMParameterSchemaUserDefinedBus) {
                    copy = new DTMParameterSchemaUserDefinedBus();
                    ((DTMParameterSchemaUserDefinedBus) item).CopyTo((DTMParameterSchemaUserDefinedBus) copy);
                }
                
                int destinations = destination.groupInBusInformation.Length;
                Array.Resize<object>(ref destination.groupInBusInformation, destinations + 1);
                destination.groupInBusInformation[destinations] = copy;
            }
        }

        public void Load(System.String xmltext) {
            XdrSchemaXmlDocument xdr = new XdrSchemaXmlDocument(schemasName);
            xdr.LoadXmlDoc(xmltext);
            System.Xml.XmlNodeReader reader = new System.Xml.XmlNodeReader((XmlNode) xdr.XmlObject);
            this.Deserialize(ref reader);
        }
        
      }
    
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [Serializable]
    [DesignerCategoryAttribute("code")]
    public class Fdt_BusRedundancy {
        
        private uint fdt_busRedundancyField;
        
        private bool fdt_busRedundancyFieldSpecified;

        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public uint busRedundancy {
            get {
                return this.fdt_busRedundancyField;
            }
            set {
                this.fdt_busRedundancyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool busRedundancySpecified {
            get {
                return this.fdt_busRedundancyFieldSpecified;
            }
            set {
                this.fdt_busRedundancyFieldSpecified = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            bool isEmpty = reader.IsEmptyElement;
            int baseDepth = reader.Depth;
            
            while (reader.MoveToNextAttribute()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "busRedundancy":
                            if (reader.Value == "")
                                continue;
                            this.fdt_busRedundancyField = (uint) reader.ReadContentAsLong();
                            this.fdt_busRedundancyFieldSpecified = true;
                            break;
                    }
                }
            }
        }

        public void CopyTo(Fdt_BusRedundancy destination) {
            destination.fdt_busRedundancyField = this.fdt_busRedundancyField;
            destination.fdt_busRedundancyFieldSpecified = this.fdt_busRedundancyFieldSpecified;
        }
        
      }
    
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [Serializable]
    [DesignerCategoryAttribute("code")]
    public class DTMParameterSchemaExportedVariables {
        
        private Fdt_DtmVariables fdt_DtmVariablesField;
        private string fdt_nodeIdField;
        
        public DTMParameterSchemaExportedVariables() {
        }
        
        [System.Xml.Serialization.XmlElementAttribute("DtmVariables", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_DtmVariables DtmVariables {
            get {
                return this.fdt_DtmVariablesField;
            }
            set {
                this.fdt_DtmVariablesField = value;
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
            int baseDepth = reader.Depth;

            while (reader.MoveToNextAttribute()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                    }
                }
            }

            if (isEmpty) return;

            // Read next node.
            while (reader.Read()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Element) {
                    switch (reader.LocalName) {
                        case "DtmVariables":
                            fdt_DtmVariablesField = new Fdt_DtmVariables();
                            fdt_DtmVariablesField.Deserialize(ref reader);
                            break;
                    }
                }

                if (reader.LocalName == "ExportedVariables" && reader.NodeType == XmlNodeType.EndElement && baseDepth == reader.Depth)
                    break;
            }
        }

        public void CopyTo(DTMParameterSchemaExportedVariables destination) {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;

            if (this.fdt_DtmVariablesField != null) {
                destination.fdt_DtmVariablesField = new Fdt_DtmVariables();
                this.fdt_DtmVariablesField.CopyTo(destination.fdt_DtmVariablesField);
            }
        }
        
      }
    
}
