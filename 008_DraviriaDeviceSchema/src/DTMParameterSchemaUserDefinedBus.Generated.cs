namespace Draviria.DeviceSchema {
    using System.Xml.Serialization;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DTMParameterSchemaUserDefinedBus {
        
        private object groupInUserDefinedBusField;
        
        [System.Xml.Serialization.XmlElementAttribute("ModbusTCP", typeof(HITModbusAddressSchemaModbusTCP)
        , Namespace="x-schema:HITModbusAddressSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("ModbusSerial", typeof(HITModbusAddressSchemaModbusSerial)
        , Namespace="x-schema:HITModbusAddressSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("ModbusUSB", typeof(HITModbusAddressSchemaModbusUSB)
        , Namespace="x-schema:HITModbusAddressSchema.xml")]
        public object GroupInUserDefinedBus {
            get {
                return this.groupInUserDefinedBusField;
            }
            set {
                this.groupInUserDefinedBusField = value;
            }
        }

        public virtual void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            int _Depth_ = reader.Depth;
            while (!reader.IsEmptyElement && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "ModbusSerial":
                            HITModbusAddressSchemaModbusSerial tmpGroupInUserDefinedBusField = new HITModbusAddressSchemaModbusSerial();
                            tmpGroupInUserDefinedBusField.Deserialize(ref reader);
                            this.groupInUserDefinedBusField = tmpGroupInUserDefinedBusField;
                            break;
                        case "ModbusTCP":
                            HITModbusAddressSchemaModbusTCP tmpGroupInUserDefinedBusField_1 = new HITModbusAddressSchemaModbusTCP();
                            tmpGroupInUserDefinedBusField_1.Deserialize(ref reader);
                            this.groupInUserDefinedBusField = tmpGroupInUserDefinedBusField_1;
                            break;
                        case "ModbusUSB":
                            HITModbusAddressSchemaModbusUSB tmpGroupInUserDefinedBusField_2 = new HITModbusAddressSchemaModbusUSB();
                            tmpGroupInUserDefinedBusField_2.Deserialize(ref reader);
                            this.groupInUserDefinedBusField = tmpGroupInUserDefinedBusField_2;
                            break;
                    }
                }
                if (reader.LocalName == "UserDefinedBus" && reader.NodeType == System.Xml.XmlNodeType.EndElement && _Depth_ == reader.Depth)
                {
                    break;
                }
            }
        }
        
        public virtual void CopyTo(DTMParameterSchemaUserDefinedBus destination)
        {
            if (groupInUserDefinedBusField is HITModbusAddressSchemaModbusSerial) {
                HITModbusAddressSchemaModbusSerial tmpGroupInUserDefinedBusField = new HITModbusAddressSchemaModbusSerial();
                ((HITModbusAddressSchemaModbusSerial)groupInUserDefinedBusField).CopyTo(tmpGroupInUserDefinedBusField);
                destination.groupInUserDefinedBusField = tmpGroupInUserDefinedBusField;
            }
            if (groupInUserDefinedBusField is HITModbusAddressSchemaModbusTCP) {
                HITModbusAddressSchemaModbusTCP tmpGroupInUserDefinedBusField = new HITModbusAddressSchemaModbusTCP();
                ((HITModbusAddressSchemaModbusTCP)groupInUserDefinedBusField).CopyTo(tmpGroupInUserDefinedBusField);
                destination.groupInUserDefinedBusField = tmpGroupInUserDefinedBusField;
            }
            if (groupInUserDefinedBusField is HITModbusAddressSchemaModbusUSB) {
                HITModbusAddressSchemaModbusUSB tmpGroupInUserDefinedBusField = new HITModbusAddressSchemaModbusUSB();
                ((HITModbusAddressSchemaModbusUSB)groupInUserDefinedBusField).CopyTo(tmpGroupInUserDefinedBusField);
                destination.groupInUserDefinedBusField = tmpGroupInUserDefinedBusField;
            }
        }
    }
}
