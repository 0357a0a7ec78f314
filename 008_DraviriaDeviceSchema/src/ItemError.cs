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
    public class DTMItemListSchemaItemError {
        
        private object groupInItemErrorField;
        
        private string fdt_nodeIdField;

        [System.Xml.Serialization.XmlElementAttribute("ItemErrorDescription", typeof(DTMItemListSchemaItemErrorDescription))]
        [System.Xml.Serialization.XmlElementAttribute("CommunicationError", typeof(Fdt_CommunicationError), Namespace="x-schema:FDTDataTypesSchema.xml")]
        public object GroupInItemError {
            get {
                return this.groupInItemErrorField;
            }
            set {
                this.groupInItemErrorField = value;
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
                    }
                }
            }

            while ((empty != true) && (reader.Read()))
            {
                //-------------------------------------------------------------

                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    //---------------------------------------------------------

                    switch (reader.LocalName)
                    {
                        //-----------------------------------------------------

                        case "ItemErrorDescription":
                        {
                            DTMItemListSchemaItemErrorDescription subnode = new DTMItemListSchemaItemErrorDescription();
                            subnode.Deserialize(ref reader);
                            this.groupInItemErrorField = subnode;

                            break;
                        }
                        //-----------------------------------------------------

                        case "CommunicationError":
                        {
                            Fdt_CommunicationError subnode = new Fdt_CommunicationError();
                            subnode.Deserialize(ref reader);
                            this.groupInItemErrorField = subnode;

                            break;
                        }
                        //-----------------------------------------------------
                    }
                }

                if (reader.LocalName == "ItemError" && reader.NodeType == System.Xml.XmlNodeType.EndElement && outerDepth == reader.Depth)
                    break;
            }
        }

        public void CopyTo(DTMItemListSchemaItemError destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;

            //-----------------------------------------------------------------

            object groupInItemErrorFieldObj = null;

            if (this.groupInItemErrorField is DTMItemListSchemaItemErrorDescription)
            {
                groupInItemErrorFieldObj = new DTMItemListSchemaItemErrorDescription();
                ((DTMItemListSchemaItemErrorDescription)this.groupInItemErrorField).CopyTo((DTMItemListSchemaItemErrorDescription)groupInItemErrorFieldObj);
            }
            if (this.groupInItemErrorField is Fdt_CommunicationError)
            {

                groupInItemErrorFieldObj = new Fdt_CommunicationError();
                ((Fdt_CommunicationError)this.groupInItemErrorField).CopyTo((Fdt_CommunicationError)groupInItemErrorFieldObj);
            }
            destination.groupInItemErrorField = groupInItemErrorFieldObj;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class DTMItemListSchemaItemErrorDescription {
        
        private string fdt_nodeIdField;
        
        private string itemErrorDescriptionField;
        
        private string fdt_descriptorField;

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
        public string itemErrorDescription {
            get {
                return this.itemErrorDescriptionField;
            }
            set {
                this.itemErrorDescriptionField = value;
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

                        case "itemErrorDescription":
                        {
                            this.itemErrorDescriptionField = reader.Value;

                            break;
                        }
                        //-----------------------------------------------------

                        case "descriptor":
                        {
                            this.fdt_descriptorField = reader.Value;

                            break;
                        }
                        //-----------------------------------------------------
                    }
                }
            }
        }

        public void CopyTo(DTMItemListSchemaItemErrorDescription destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.itemErrorDescriptionField = this.itemErrorDescriptionField;
            destination.fdt_descriptorField = this.fdt_descriptorField;
        }
    }
}
