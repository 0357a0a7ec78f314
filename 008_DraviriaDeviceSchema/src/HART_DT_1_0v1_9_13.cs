namespace Draviria.DeviceSchema {
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class Fdt_BitVariable {
        
        private Fdt_EnumeratorEntry[] fdt_EnumeratorEntryField;
        
        private string fdt_nodeIdField;
        
        [System.Xml.Serialization.XmlElementAttribute("EnumeratorEntry", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_EnumeratorEntry[] EnumeratorEntry {
            get {
                return this.fdt_EnumeratorEntryField;
            }
            set {
                this.fdt_EnumeratorEntryField = value;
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

        public Fdt_BitVariable()
        {
            this.fdt_EnumeratorEntryField = new Fdt_EnumeratorEntry[0];
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool fdt_isNull;
            fdt_isNull = reader.IsEmptyElement;
            int fdt_cur_depth;
            fdt_cur_depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            continue;
                    }
                }
            }

            while (!fdt_isNull && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "EnumeratorEntry":
                            Fdt_EnumeratorEntry fdt_EnumeratorEntry;
                            fdt_EnumeratorEntry = new Fdt_EnumeratorEntry();
                            fdt_EnumeratorEntry.Deserialize(ref reader);
                            System.Array.Resize(ref this.fdt_EnumeratorEntryField, this.fdt_EnumeratorEntryField.Length + 1);
                            this.fdt_EnumeratorEntryField[this.fdt_EnumeratorEntryField.Length-1] = fdt_EnumeratorEntry;
                            continue; // to not read the next element
                    }
                }
                if (reader.LocalName == "BitVariable" && reader.NodeType == System.Xml.XmlNodeType.EndElement && fdt_cur_depth == reader.Depth)
                    return; 
            }
        }

        public void CopyTo(Fdt_BitVariable destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            Fdt_EnumeratorEntry destination_EnumeratorEntry;
            foreach (Fdt_EnumeratorEntry source_EnumeratorEntry in this.fdt_EnumeratorEntryField)
            {
                destination_EnumeratorEntry = new Fdt_EnumeratorEntry();
                source_EnumeratorEntry.CopyTo(destination_EnumeratorEntry);
                int i;
                i = destination.fdt_EnumeratorEntryField.Length;
                System.Array.Resize(ref destination.fdt_EnumeratorEntryField, i + 1);
                destination.fdt_EnumeratorEntryField[i] = destination_EnumeratorEntry;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class Fdt_BitEnumeratorEntries {
        
        private Fdt_EnumeratorEntry[] fdt_EnumeratorEntryField;
        
        private string fdt_nodeIdField;
        
        [System.Xml.Serialization.XmlElementAttribute("EnumeratorEntry", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_EnumeratorEntry[] EnumeratorEntry {
            get {
                return this.fdt_EnumeratorEntryField;
            }
            set {
                this.fdt_EnumeratorEntryField = value;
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

        public Fdt_BitEnumeratorEntries()
        {
            this.fdt_EnumeratorEntryField = new Fdt_EnumeratorEntry[0];
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool fdt_isNull;
            fdt_isNull = reader.IsEmptyElement;
            int fdt_cur_depth;
            fdt_cur_depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            continue;
                    }
                }
            }

            while (!fdt_isNull && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "EnumeratorEntry":
                            Fdt_EnumeratorEntry fdt_EnumeratorEntry;
                            fdt_EnumeratorEntry = new Fdt_EnumeratorEntry();
                            fdt_EnumeratorEntry.Deserialize(ref reader);
                            System.Array.Resize(ref this.fdt_EnumeratorEntryField, this.fdt_EnumeratorEntryField.Length + 1);
                            this.fdt_EnumeratorEntryField[this.fdt_EnumeratorEntryField.Length-1] = fdt_EnumeratorEntry;
                            continue; // to not read the next element
                    }
                }
                if (reader.LocalName == "BitEnumeratorEntries" && reader.NodeType == System.Xml.XmlNodeType.EndElement && fdt_cur_depth == reader.Depth)
                    return; 
            }
        }

        public void CopyTo(Fdt_BitEnumeratorEntries destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            Fdt_EnumeratorEntry destination_EnumeratorEntry;
            foreach (Fdt_EnumeratorEntry source_EnumeratorEntry in this.fdt_EnumeratorEntryField)
            {
                destination_EnumeratorEntry = new Fdt_EnumeratorEntry();
                source_EnumeratorEntry.CopyTo(destination_EnumeratorEntry);
                int i;
                i = destination.fdt_EnumeratorEntryField.Length;
                System.Array.Resize(ref destination.fdt_EnumeratorEntryField, i + 1);
                destination.fdt_EnumeratorEntryField[i] = destination_EnumeratorEntry;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class Fdt_Display {
        
        private string fdt_nodeIdField;
        
        private string fdt_stringField;

        public Fdt_Display()
        {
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
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="string", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string fdt_string {
            get {
                return this.fdt_stringField;
            }
            set {
                this.fdt_stringField = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool fdt_isNull;
            fdt_isNull = reader.IsEmptyElement;
            int fdt_cur_depth;
            fdt_cur_depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            continue;
                        case "string":
                            this.fdt_stringField = reader.Value;
                            continue;
                    }
                }
            }
        }

        public void CopyTo(Fdt_Display destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_stringField = this.fdt_stringField;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class Fdt_DtmVariable {
        
        private Fdt_SemanticInformation[] fdt_SemanticInformationField;
        
        private Fdt_Value fdt_ValueField;
        
        private Fdt_Unit[] fdt_UnitField;
        
        private Fdt_Ranges[] fdt_RangesField;
        
        private Fdt_StatusInformation[] fdt_StatusInformationField;
        
        private string fdt_nodeIdField;
        
        private string fdt_nameField;
        
        private string fdt_descriptorField;
        
        private string fdt_statusFlagField;
        
        private string fdt_labelField;

        public Fdt_DtmVariable()
        {
            this.fdt_SemanticInformationField = new Fdt_SemanticInformation[0];
            this.fdt_UnitField = new Fdt_Unit[0];
            this.fdt_RangesField = new Fdt_Ranges[0];
            this.fdt_StatusInformationField = new Fdt_StatusInformation[0];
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
        
        [System.Xml.Serialization.XmlElementAttribute("Value", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_Value Value {
            get {
                return this.fdt_ValueField;
            }
            set {
                this.fdt_ValueField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("Unit", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_Unit[] Unit {
            get {
                return this.fdt_UnitField;
            }
            set {
                this.fdt_UnitField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("Ranges", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_Ranges[] Ranges {
            get {
                return this.fdt_RangesField;
            }
            set {
                this.fdt_RangesField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("StatusInformation", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_StatusInformation[] StatusInformation {
            get {
                return this.fdt_StatusInformationField;
            }
            set {
                this.fdt_StatusInformationField = value;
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
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string descriptor {
            get {
                return this.fdt_descriptorField;
            }
            set {
                this.fdt_descriptorField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string statusFlag {
            get {
                return this.fdt_statusFlagField;
            }
            set {
                this.fdt_statusFlagField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string label {
            get {
                return this.fdt_labelField;
            }
            set {
                this.fdt_labelField = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool fdt_isNull;
            fdt_isNull = reader.IsEmptyElement;
            int fdt_cur_depth;
            fdt_cur_depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            continue;
                        case "name":
                            this.fdt_nameField = reader.Value;
                            continue;
                        case "descriptor":
                            this.fdt_descriptorField = reader.Value;
                            continue;
                        case "statusFlag":
                            this.fdt_statusFlagField = reader.Value;
                            continue;
                        case "label":
                            this.fdt_labelField = reader.Value;
                            continue;
                    }
                }
            }

            while (!fdt_isNull && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "SemanticInformation":
                            Fdt_SemanticInformation fdt_SemanticInformation;
                            fdt_SemanticInformation = new Fdt_SemanticInformation();
                            fdt_SemanticInformation.Deserialize(ref reader);
                            System.Array.Resize(ref this.fdt_SemanticInformationField, this.fdt_SemanticInformationField.Length + 1);
                            this.fdt_SemanticInformationField[this.fdt_SemanticInformationField.Length-1] = fdt_SemanticInformation;
                            continue; // to not read the next element
                        case "Value":
                            this.fdt_ValueField = new Fdt_Value();
                            this.fdt_ValueField.Deserialize(ref reader);
                            continue; // to not read the next element
                        case "Unit":
                            Fdt_Unit fdt_Unit;
                            fdt_Unit = new Fdt_Unit();
                            fdt_Unit.Deserialize(ref reader);
                            System.Array.Resize(ref this.fdt_UnitField, this.fdt_UnitField.Length + 1);
                            this.fdt_UnitField[this.fdt_UnitField.Length-1] = fdt_Unit;
                            continue; // to not read the next element
                        case "Ranges":
                            Fdt_Ranges fdt_Ranges;
                            fdt_Ranges = new Fdt_Ranges();
                            fdt_Ranges.Deserialize(ref reader);
                            System.Array.Resize(ref this.fdt_RangesField, this.fdt_RangesField.Length + 1);
                            this.fdt_RangesField[this.fdt_RangesField.Length-1] = fdt_Ranges;
                            continue; // to not read the next element
                        case "StatusInformation":
                            Fdt_StatusInformation fdt_StatusInformation;
                            fdt_StatusInformation = new Fdt_StatusInformation();
                            fdt_StatusInformation.Deserialize(ref reader);
                            System.Array.Resize(ref this.fdt_StatusInformationField, this.fdt_StatusInformationField.Length + 1);
                            this.fdt_StatusInformationField[this.fdt_StatusInformationField.Length-1] = fdt_StatusInformation;
                            continue; // to not read the next element
                    }
                }
                if (reader.LocalName == "DtmVariable" && reader.NodeType == System.Xml.XmlNodeType.EndElement && fdt_cur_depth == reader.Depth)
                    return; 
            }
        }

        public void CopyTo(Fdt_DtmVariable destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_nameField = this.fdt_nameField;
            destination.fdt_descriptorField = this.fdt_descriptorField;
            destination.fdt_statusFlagField = this.fdt_statusFlagField;
            destination.fdt_labelField = this.fdt_labelField;
            Fdt_SemanticInformation destination_SemanticInformation;
            foreach (Fdt_SemanticInformation source_SemanticInformation in this.fdt_SemanticInformationField)
            {
                destination_SemanticInformation = new Fdt_SemanticInformation();
                source_SemanticInformation.CopyTo(destination_SemanticInformation);
                int i;
                i = destination.fdt_SemanticInformationField.Length;
                System.Array.Resize(ref destination.fdt_SemanticInformationField, i + 1);
                destination.fdt_SemanticInformationField[i] = destination_SemanticInformation;
            }
            if (this.fdt_ValueField != null)
            {
                destination.fdt_ValueField = new Fdt_Value();
                this.fdt_ValueField.CopyTo(destination.fdt_ValueField);
            }
            Fdt_Unit destination_Unit;
            foreach (Fdt_Unit source_Unit in this.fdt_UnitField)
            {
                destination_Unit = new Fdt_Unit();
                source_Unit.CopyTo(destination_Unit);
                int i;
                i = destination.fdt_UnitField.Length;
                System.Array.Resize(ref destination.fdt_UnitField, i + 1);
                destination.fdt_UnitField[i] = destination_Unit;
            }
            Fdt_Ranges destination_Ranges;
            foreach (Fdt_Ranges source_Ranges in this.fdt_RangesField)
            {
                destination_Ranges = new Fdt_Ranges();
                source_Ranges.CopyTo(destination_Ranges);
                int i;
                i = destination.fdt_RangesField.Length;
                System.Array.Resize(ref destination.fdt_RangesField, i + 1);
                destination.fdt_RangesField[i] = destination_Ranges;
            }
            Fdt_StatusInformation destination_StatusInformation;
            foreach (Fdt_StatusInformation source_StatusInformation in this.fdt_StatusInformationField)
            {
                destination_StatusInformation = new Fdt_StatusInformation();
                source_StatusInformation.CopyTo(destination_StatusInformation);
                int i;
                i = destination.fdt_StatusInformationField.Length;
                System.Array.Resize(ref destination.fdt_StatusInformationField, i + 1);
                destination.fdt_StatusInformationField[i] = destination_StatusInformation;
            }
        }

        ///<summary>
        ///    Sets the value.
        ///</summary>
        ///<remarks>
        ///    Only string values are accepted; they are written into the label of the variable.
        ///</remarks>
        ///<param name="value">The value to be written into the variable</param>
        ///<returns>
        ///    true if successfull, false otherwise.
        ///</returns>
        public bool SetValue(object value)
        {
            bool retval = false;

            // Selection of the correct function
            System.Type valueType = value.GetType();

            if(valueType == typeof(string)){
                retval = WriteToVariant((string) value);
            }
            return retval;
        }

        private bool WriteToVariant(string value)
        {
            bool retval = false;
            fdt_labelField = value;
            retval = true;
            return retval;
        }
    }

    /// <summary>The values of Fdt_Value's readAccess and writeAccess (1: access).</summary>
    public static class Fdt_Access { public const int Common_Access_none = 0; }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class Fdt_Value {
        
        private object fdt_GroupInValue;
        
        private string fdt_nodeIdField;
        
        private int fdt_readAccessField;
        
        private bool fdt_readAccessFieldSpecified;
        
        private int fdt_writeAccessField;
        
        private bool fdt_writeAccessFieldSpecified;

        public Fdt_Value()
        {
        }

        [System.Xml.Serialization.XmlElementAttribute("Display", typeof(Fdt_Display), Namespace="x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("Variant", typeof(Fdt_Variant), Namespace="x-schema:FDTDataTypesSchema.xml")]
        public object GroupInValue {
            get {
                return this.fdt_GroupInValue;
            }
            set {
                this.fdt_GroupInValue = value;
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

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool fdt_isNull;
            fdt_isNull = reader.IsEmptyElement;
            int fdt_cur_depth;
            fdt_cur_depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            continue;
                        case "readAccess":
                            if (reader.Value == string.Empty)
                                continue;
                            this.fdt_readAccessField = reader.ReadContentAsInt();
                            this.fdt_readAccessFieldSpecified = true;
                            continue;
                        case "writeAccess":
                            if (reader.Value == string.Empty)
                                continue;
                            this.fdt_writeAccessField = reader.ReadContentAsInt();
                            this.fdt_writeAccessFieldSpecified = true;
                            continue;
                    }
                }
            }

            while (!fdt_isNull && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "Display":
                            Fdt_Display fdt_Display;
                            fdt_Display = new Fdt_Display();
                            fdt_Display.Deserialize(ref reader);
                            this.fdt_GroupInValue = fdt_Display;
                            continue; // to not read the next element
                        case "Variant":
                            Fdt_Variant fdt_Variant;
                            fdt_Variant = new Fdt_Variant();
                            fdt_Variant.Deserialize(ref reader);
                            this.fdt_GroupInValue = fdt_Variant;
                            continue; // to not read the next element
                    }
                }
                if (reader.LocalName == "Value" && reader.NodeType == System.Xml.XmlNodeType.EndElement && fdt_cur_depth == reader.Depth)
                    return; 
            }
        }

        public void CopyTo(Fdt_Value destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_readAccessField = this.fdt_readAccessField;
            destination.fdt_readAccessFieldSpecified = this.fdt_readAccessFieldSpecified;
            destination.fdt_writeAccessField = this.fdt_writeAccessField;
            destination.fdt_writeAccessFieldSpecified = this.fdt_writeAccessFieldSpecified;
            if(this.fdt_GroupInValue is Fdt_Display)
            {
                Fdt_Display destination_Display;
                destination_Display = new Fdt_Display();
                ((Fdt_Display)this.fdt_GroupInValue).CopyTo(destination_Display);
                destination.fdt_GroupInValue = destination_Display;
            }
            if(this.fdt_GroupInValue is Fdt_Variant)
            {
                Fdt_Variant destination_Variant;
                destination_Variant = new Fdt_Variant();
                ((Fdt_Variant)this.fdt_GroupInValue).CopyTo(destination_Variant);
                destination.fdt_GroupInValue = destination_Variant;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class Fdt_Ranges {
        
        private Fdt_Range[] fdt_RangeField;
        
        private int fdt_readAccessField;
        
        private bool fdt_readAccessFieldSpecified;
        
        private int fdt_writeAccessField;
        
        private bool fdt_writeAccessFieldSpecified;
        
        private string fdt_nodeIdField;
        
        [System.Xml.Serialization.XmlElementAttribute("Range", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_Range[] Range {
            get {
                return this.fdt_RangeField;
            }
            set {
                this.fdt_RangeField = value;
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
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }

        public Fdt_Ranges()
        {
            this.fdt_RangeField = new Fdt_Range[0];
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            bool fdt_isNull;
            fdt_isNull = reader.IsEmptyElement;
            int fdt_cur_depth;
            fdt_cur_depth = reader.Depth;
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            continue;
                        case "readAccess":
                            if (reader.Value == string.Empty)
                                continue;
                            this.fdt_readAccessField = reader.ReadContentAsInt();
                            this.fdt_readAccessFieldSpecified = true;
                            continue;
                        case "writeAccess":
                            if (reader.Value == string.Empty)
                                continue;
                            this.fdt_writeAccessField = reader.ReadContentAsInt();
                            this.fdt_writeAccessFieldSpecified = true;
                            continue;
                    }
                }
            }

            while (!fdt_isNull && reader.Read())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (reader.LocalName)
                    {
                        case "Range":
                            Fdt_Range fdt_Range;
                            fdt_Range = new Fdt_Range();
                            fdt_Range.Deserialize(ref reader);
                            System.Array.Resize(ref this.fdt_RangeField, this.fdt_RangeField.Length + 1);
                            this.fdt_RangeField[this.fdt_RangeField.Length-1] = fdt_Range;
                            continue; // to not read the next element
                    }
                }
                if (reader.LocalName == "Ranges" && reader.NodeType == System.Xml.XmlNodeType.EndElement && fdt_cur_depth == reader.Depth)
                    return; 
            }
        }

        public void CopyTo(Fdt_Ranges destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_readAccessField = this.fdt_readAccessField;
            destination.fdt_readAccessFieldSpecified = this.fdt_readAccessFieldSpecified;
            destination.fdt_writeAccessField = this.fdt_writeAccessField;
            destination.fdt_writeAccessFieldSpecified = this.fdt_writeAccessFieldSpecified;
            Fdt_Range destination_Range;
            foreach (Fdt_Range source_Range in this.fdt_RangeField)
            {
                destination_Range = new Fdt_Range();
                source_Range.CopyTo(destination_Range);
                int i;
                i = destination.fdt_RangeField.Length;
                System.Array.Resize(ref destination.fdt_RangeField, i + 1);
                destination.fdt_RangeField[i] = destination_Range;
            }
        }
    }
}
