namespace Draviria.DeviceSchema
{
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.Xml;
    using System.Xml.Schema;
    using System.Xml.Serialization;
    using System;



    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class HITModbusAddressSchemaModbusSerial {
        
        private string fdt_nodeIdField;
        
        private byte slaveAddressField;
        
        private bool slaveAddressFieldSpecified;

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string fdt_nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public byte slaveAddress {
            get {
                return this.slaveAddressField;
            }
            set {
                this.slaveAddressField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool slaveAddressSpecified {
            get {
                return this.slaveAddressFieldSpecified;
            }
            set {
                this.slaveAddressFieldSpecified = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            //-----------------------------------------------------------------

            bool empty = reader.IsEmptyElement;
            int outerDepth = reader.Depth;

            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    //---------------------------------------------------------

                    switch (reader.LocalName)
                    {
                        //-----------------------------------------------------

                        case "nodeId":
                        {
                            this.fdt_nodeIdField = reader.Value;

                            break;
                        }
                        //-----------------------------------------------------

                        case "slaveAddress":
                        {
                            if (!String.IsNullOrEmpty(reader.Value))
                            {
                                byte content = (Byte)reader.ReadContentAsInt();
                                this.slaveAddressField = content;
                                this.slaveAddressFieldSpecified = true;
                            }

                            break;
                        }
                        //-----------------------------------------------------
                    }
                }
            }
        }

        public void CopyTo(HITModbusAddressSchemaModbusSerial destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.slaveAddressField = this.slaveAddressField;
            destination.slaveAddressFieldSpecified = this.slaveAddressFieldSpecified;
        }
    }
}
