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
    public class DTMItemListSchemaRangeDescriptions {
        
        private DTMItemListSchemaRangeDescription[] rangeDescriptionField;
        
        private string fdt_nodeIdField;

        public DTMItemListSchemaRangeDescriptions()
        {
            this.rangeDescriptionField = new DTMItemListSchemaRangeDescription[0];
        }

        [System.Xml.Serialization.XmlElementAttribute("RangeDescription")]
        public DTMItemListSchemaRangeDescription[] RangeDescription {
            get {
                return this.rangeDescriptionField;
            }
            set {
                this.rangeDescriptionField = value;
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

                        case "RangeDescription":
                        {

                            DTMItemListSchemaRangeDescription member = new DTMItemListSchemaRangeDescription();
                            member.Deserialize(ref reader);

                            System.Array.Resize<DTMItemListSchemaRangeDescription>(ref this.rangeDescriptionField, this.rangeDescriptionField.Length + 1);
                            this.rangeDescriptionField[this.rangeDescriptionField.Length - 1] = member;

                            break;
                        }
                        //-----------------------------------------------------
                    }
                }

                if (reader.LocalName == "RangeDescriptions" && reader.NodeType == System.Xml.XmlNodeType.EndElement && outerDepth == reader.Depth)
                    break;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class DTMItemListSchemaRangeDescription {
        
        private DTMItemListSchemaLowerRangeDescription lowerRangeDescriptionField;
        
        private DTMItemListSchemaUpperRangeDescription upperRangeDescriptionField;
        
        private Fdt_LowerRawValue[] fdt_LowerRawValueField;
        
        private Fdt_UpperRawValue[] fdt_UpperRawValueField;
        
        private string fdt_nodeIdField;

        public DTMItemListSchemaRangeDescription()
        {
            this.fdt_LowerRawValueField = new Fdt_LowerRawValue[0];
            this.fdt_UpperRawValueField = new Fdt_UpperRawValue[0];
        }

        [System.Xml.Serialization.XmlElementAttribute("LowerRangeDescription")]
        public DTMItemListSchemaLowerRangeDescription LowerRangeDescription {
            get {
                return this.lowerRangeDescriptionField;
            }
            set {
                this.lowerRangeDescriptionField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("UpperRangeDescription")]
        public DTMItemListSchemaUpperRangeDescription UpperRangeDescription {
            get {
                return this.upperRangeDescriptionField;
            }
            set {
                this.upperRangeDescriptionField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("LowerRawValue", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_LowerRawValue[] fdt_LowerRawValue {
            get {
                return this.fdt_LowerRawValueField;
            }
            set {
                this.fdt_LowerRawValueField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("UpperRawValue", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_UpperRawValue[] fdt_UpperRawValue {
            get {
                return this.fdt_UpperRawValueField;
            }
            set {
                this.fdt_UpperRawValueField = value;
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

                        case "LowerRangeDescription":
                        {
                            this.lowerRangeDescriptionField = new DTMItemListSchemaLowerRangeDescription();
                            this.lowerRangeDescriptionField.Deserialize(ref reader);

                            break;
                        }
                        //-----------------------------------------------------

                        case "UpperRangeDescription":
                        {
                            this.upperRangeDescriptionField = new DTMItemListSchemaUpperRangeDescription();
                            this.upperRangeDescriptionField.Deserialize(ref reader);

                            break;
                        }
                        //-----------------------------------------------------

                        case "LowerRawValue":
                        {

                            Fdt_LowerRawValue member = new Fdt_LowerRawValue();
                            member.Deserialize(ref reader);

                            System.Array.Resize<Fdt_LowerRawValue>(ref this.fdt_LowerRawValueField, this.fdt_LowerRawValueField.Length + 1);
                            this.fdt_LowerRawValueField[this.fdt_LowerRawValueField.Length - 1] = member;

                            break;
                        }
                        //-----------------------------------------------------

                        case "UpperRawValue":
                        {

                            Fdt_UpperRawValue member = new Fdt_UpperRawValue();
                            member.Deserialize(ref reader);

                            System.Array.Resize<Fdt_UpperRawValue>(ref this.fdt_UpperRawValueField, this.fdt_UpperRawValueField.Length + 1);
                            this.fdt_UpperRawValueField[this.fdt_UpperRawValueField.Length - 1] = member;

                            break;
                        }
                        //-----------------------------------------------------
                    }
                }

                if (reader.LocalName == "RangeDescription" && reader.NodeType == System.Xml.XmlNodeType.EndElement && outerDepth == reader.Depth)
                    break;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class DTMItemListSchemaLowerRangeDescription {
        
        private object[] groupInLowerRangeDescriptionField;
        
        private string fdt_nodeIdField;

        public DTMItemListSchemaLowerRangeDescription()
        {
            this.groupInLowerRangeDescriptionField = new object[0];
        }

        [System.Xml.Serialization.XmlElementAttribute("StringData", typeof(Fdt_StringData), Namespace="x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("ItemReference", typeof(DTMItemListSchemaItemReference))]
        [System.Xml.Serialization.XmlElementAttribute("TimeData", typeof(Fdt_TimeData), Namespace="x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("NumberData", typeof(Fdt_NumberData), Namespace="x-schema:FDTDataTypesSchema.xml")]
        public object[] GroupInLowerRangeDescription {
            get {
                return this.groupInLowerRangeDescriptionField;
            }
            set {
                this.groupInLowerRangeDescriptionField = value;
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

                        case "ItemReference":
                        {

                            DTMItemListSchemaItemReference member = new DTMItemListSchemaItemReference();
                            member.Deserialize(ref reader);

                            System.Array.Resize<object>(ref this.groupInLowerRangeDescriptionField, this.groupInLowerRangeDescriptionField.Length + 1);
                            this.groupInLowerRangeDescriptionField[this.groupInLowerRangeDescriptionField.Length - 1] = member;

                            break;
                        }
                        //-----------------------------------------------------

                        case "StringData":
                        {

                            Fdt_StringData member = new Fdt_StringData();
                            member.Deserialize(ref reader);

                            System.Array.Resize<object>(ref this.groupInLowerRangeDescriptionField, this.groupInLowerRangeDescriptionField.Length + 1);
                            this.groupInLowerRangeDescriptionField[this.groupInLowerRangeDescriptionField.Length - 1] = member;

                            break;
                        }
                        //-----------------------------------------------------

                        case "NumberData":
                        {

                            Fdt_NumberData member = new Fdt_NumberData();
                            member.Deserialize(ref reader);

                            System.Array.Resize<object>(ref this.groupInLowerRangeDescriptionField, this.groupInLowerRangeDescriptionField.Length + 1);
                            this.groupInLowerRangeDescriptionField[this.groupInLowerRangeDescriptionField.Length - 1] = member;

                            break;
                        }
                        //-----------------------------------------------------

                        case "TimeData":
                        {

                            Fdt_TimeData member = new Fdt_TimeData();
                            member.Deserialize(ref reader);

                            System.Array.Resize<object>(ref this.groupInLowerRangeDescriptionField, this.groupInLowerRangeDescriptionField.Length + 1);
                            this.groupInLowerRangeDescriptionField[this.groupInLowerRangeDescriptionField.Length - 1] = member;

                            break;
                        }
                        //-----------------------------------------------------
                    }
                }

                if (reader.LocalName == "LowerRangeDescription" && reader.NodeType == System.Xml.XmlNodeType.EndElement && outerDepth == reader.Depth)
                    break;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class DTMItemListSchemaItemReference {
        
        private string fdt_nodeIdField;
        
        private string fdt_idrefField;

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
        public string idref {
            get {
                return this.fdt_idrefField;
            }
            set {
                this.fdt_idrefField = value;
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

                        case "idref":
                        {
                            this.fdt_idrefField = reader.Value;

                            break;
                        }
                        //-----------------------------------------------------
                    }
                }
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class DTMItemListSchemaUpperRangeDescription {
        
        private object[] groupInUpperRangeDescriptionField;
        
        private string fdt_nodeIdField;

        public DTMItemListSchemaUpperRangeDescription()
        {
            this.groupInUpperRangeDescriptionField = new object[0];
        }

        [System.Xml.Serialization.XmlElementAttribute("StringData", typeof(Fdt_StringData), Namespace="x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("NumberData", typeof(Fdt_NumberData), Namespace="x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("TimeData", typeof(Fdt_TimeData), Namespace="x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("ItemReference", typeof(DTMItemListSchemaItemReference))]
        public object[] GroupInUpperRangeDescription {
            get {
                return this.groupInUpperRangeDescriptionField;
            }
            set {
                this.groupInUpperRangeDescriptionField = value;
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

                        case "ItemReference":
                        {

                            DTMItemListSchemaItemReference member = new DTMItemListSchemaItemReference();
                            member.Deserialize(ref reader);

                            System.Array.Resize<object>(ref this.groupInUpperRangeDescriptionField, this.groupInUpperRangeDescriptionField.Length + 1);
                            this.groupInUpperRangeDescriptionField[this.groupInUpperRangeDescriptionField.Length - 1] = member;

                            break;
                        }
                        //-----------------------------------------------------

                        case "StringData":
                        {

                            Fdt_StringData member = new Fdt_StringData();
                            member.Deserialize(ref reader);

                            System.Array.Resize<object>(ref this.groupInUpperRangeDescriptionField, this.groupInUpperRangeDescriptionField.Length + 1);
                            this.groupInUpperRangeDescriptionField[this.groupInUpperRangeDescriptionField.Length - 1] = member;

                            break;
                        }
                        //-----------------------------------------------------

                        case "NumberData":
                        {

                            Fdt_NumberData member = new Fdt_NumberData();
                            member.Deserialize(ref reader);

                            System.Array.Resize<object>(ref this.groupInUpperRangeDescriptionField, this.groupInUpperRangeDescriptionField.Length + 1);
                            this.groupInUpperRangeDescriptionField[this.groupInUpperRangeDescriptionField.Length - 1] = member;

                            break;
                        }
                        //-----------------------------------------------------

                        case "TimeData":
                        {

                            Fdt_TimeData member = new Fdt_TimeData();
                            member.Deserialize(ref reader);

                            System.Array.Resize<object>(ref this.groupInUpperRangeDescriptionField, this.groupInUpperRangeDescriptionField.Length + 1);
                            this.groupInUpperRangeDescriptionField[this.groupInUpperRangeDescriptionField.Length - 1] = member;

                            break;
                        }
                        //-----------------------------------------------------
                    }
                }

                if (reader.LocalName == "UpperRangeDescription" && reader.NodeType == System.Xml.XmlNodeType.EndElement && outerDepth == reader.Depth)
                    break;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class DTMItemListSchemaValueDescription {
        
        private DTMItemListSchemaPossibleEnumerations[] possibleEnumerationsField;
        
        private string fdt_nodeIdField;

        public DTMItemListSchemaValueDescription()
        {
            this.possibleEnumerationsField = new DTMItemListSchemaPossibleEnumerations[0];
        }

        [System.Xml.Serialization.XmlElementAttribute("PossibleEnumerations")]
        public DTMItemListSchemaPossibleEnumerations[] PossibleEnumerations {
            get {
                return this.possibleEnumerationsField;
            }
            set {
                this.possibleEnumerationsField = value;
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

                        case "PossibleEnumerations":
                        {

                            DTMItemListSchemaPossibleEnumerations member = new DTMItemListSchemaPossibleEnumerations();
                            member.Deserialize(ref reader);

                            System.Array.Resize<DTMItemListSchemaPossibleEnumerations>(ref this.possibleEnumerationsField, this.possibleEnumerationsField.Length + 1);
                            this.possibleEnumerationsField[this.possibleEnumerationsField.Length - 1] = member;

                            break;
                        }
                        //-----------------------------------------------------
                    }
                }

                if (reader.LocalName == "ValueDescription" && reader.NodeType == System.Xml.XmlNodeType.EndElement && outerDepth == reader.Depth)
                    break;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class DTMItemListSchemaPossibleEnumerations {
        
        private object groupInPossibleEnumerationsField;
        
        private string fdt_nodeIdField;

        [System.Xml.Serialization.XmlElementAttribute("BitEnumeratorEntries", typeof(Fdt_BitEnumeratorEntries), Namespace="x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("EnumeratorEntries", typeof(Fdt_EnumeratorEntries), Namespace="x-schema:FDTDataTypesSchema.xml")]
        public object GroupInPossibleEnumerations {
            get {
                return this.groupInPossibleEnumerationsField;
            }
            set {
                this.groupInPossibleEnumerationsField = value;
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

                        case "EnumeratorEntries":
                        {
                            Fdt_EnumeratorEntries subnode = new Fdt_EnumeratorEntries();
                            subnode.Deserialize(ref reader);
                            this.groupInPossibleEnumerationsField = subnode;

                            break;
                        }
                        //-----------------------------------------------------

                        case "BitEnumeratorEntries":
                        {
                            Fdt_BitEnumeratorEntries subnode = new Fdt_BitEnumeratorEntries();
                            subnode.Deserialize(ref reader);
                            this.groupInPossibleEnumerationsField = subnode;

                            break;
                        }
                        //-----------------------------------------------------
                    }
                }

                if (reader.LocalName == "PossibleEnumerations" && reader.NodeType == System.Xml.XmlNodeType.EndElement && outerDepth == reader.Depth)
                    break;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class Fdt_CommunicationError {
        
        private string fdt_nodeIdField;
        
        private string fdt_communicationErrorField;
        
        private string fdt_tagField;
        
        private byte[] fdt_errorCodeField;
        
        private string fdt_descriptorField;

        public Fdt_CommunicationError()
        {
            this.fdt_errorCodeField = new byte[0];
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
        public string communicationError {
            get {
                return this.fdt_communicationErrorField;
            }
            set {
                this.fdt_communicationErrorField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string tag {
            get {
                return this.fdt_tagField;
            }
            set {
                this.fdt_tagField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml", DataType="hexBinary")]
        public byte[] errorCode {
            get {
                return this.fdt_errorCodeField;
            }
            set {
                this.fdt_errorCodeField = value;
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

                        case "communicationError":
                        {
                            this.fdt_communicationErrorField = reader.Value;

                            break;
                        }
                        //-----------------------------------------------------

                        case "tag":
                        {
                            this.fdt_tagField = reader.Value;

                            break;
                        }
                        //-----------------------------------------------------

                        case "errorCode":
                        {
                            if (reader.Value != string.Empty)
                            {
                                int count = reader.Value.Length / 2;
                                System.Array.Resize<byte>(ref this.fdt_errorCodeField, count);
                                reader.ReadContentAsBinHex(this.fdt_errorCodeField, 0, count);
                            }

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

        public void CopyTo(Fdt_CommunicationError destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_communicationErrorField = this.fdt_communicationErrorField;
            destination.fdt_tagField = this.fdt_tagField;

            //-----------------------------------------------------------------

            destination.fdt_errorCodeField = new System.Byte[this.fdt_errorCodeField.Length];
            this.fdt_errorCodeField.CopyTo((System.Array)destination.fdt_errorCodeField, 0);

            //-----------------------------------------------------------------

            destination.fdt_descriptorField = this.fdt_descriptorField;
        }
    }
}
