using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Draviria.DeviceSchema
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class Fdt_EnumeratorVariable {
        
        private Fdt_Variable fdt_VariableField;
        
        private Fdt_EnumeratorEntries[] fdt_EnumeratorEntriesField;
        
        private string fdt_nodeIdField;

        public Fdt_EnumeratorVariable() {
            this.fdt_EnumeratorEntriesField = new Fdt_EnumeratorEntries[0];
        }

        [System.Xml.Serialization.XmlElementAttribute("Variable", Namespace = "x-schema:FDTDataTypesSchema.xml")]
        public Fdt_Variable Variable {
            get {
                return this.fdt_VariableField;
            }
            set {
                this.fdt_VariableField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("EnumeratorEntries", Namespace = "x-schema:FDTDataTypesSchema.xml")]
        public Fdt_EnumeratorEntries[] EnumeratorEntries {
            get {
                return this.fdt_EnumeratorEntriesField;
            }
            set {
                this.fdt_EnumeratorEntriesField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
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
            int depth_StructuredData = reader.Depth;

            // Fill attribuites
            while(reader.MoveToNextAttribute()) {
                if(reader.NodeType==System.Xml.XmlNodeType.Attribute) {
                    switch(reader.LocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField=reader.Value;
                        break;
                    } // switch
                } // if
            } // while

            // Fill elements
            while(!isEmpty && reader.Read()) {
                if(reader.NodeType==System.Xml.XmlNodeType.Element) {
                    switch(reader.LocalName) {
                        case "Variable":
                            this.fdt_VariableField=new Fdt_Variable();
                            this.fdt_VariableField.Deserialize(ref reader);
                            break;

                        case "EnumeratorEntries":
                            Fdt_EnumeratorEntries fdt_EnumeratorEntriesObj=new Fdt_EnumeratorEntries();
                            fdt_EnumeratorEntriesObj.Deserialize(ref reader);
                            Array.Resize(ref this.fdt_EnumeratorEntriesField,this.fdt_EnumeratorEntriesField.Length+1);
                            this.fdt_EnumeratorEntriesField[this.fdt_EnumeratorEntriesField.Length-1]=fdt_EnumeratorEntriesObj;
                        break;
                    } // switch
                } // if
                if ((reader.LocalName=="EnumeratorVariable")&&(reader.NodeType==System.Xml.XmlNodeType.EndElement)&&(depth_StructuredData==reader.Depth))
                    return;
            } // while
        }

        public void CopyTo(Fdt_EnumeratorVariable destination) {
            destination.fdt_nodeIdField=this.fdt_nodeIdField;
            destination.fdt_VariableField=this.fdt_VariableField==null ? null : new Fdt_Variable();
            if(this.fdt_VariableField!=null) this.fdt_VariableField.CopyTo(destination.fdt_VariableField);
            foreach(Fdt_EnumeratorEntries iter in this.fdt_EnumeratorEntriesField) {
                Fdt_EnumeratorEntries temp=new Fdt_EnumeratorEntries();
                iter.CopyTo(temp);
                int size=destination.fdt_EnumeratorEntriesField.Length;
                Array.Resize(ref destination.fdt_EnumeratorEntriesField,size+1);
                destination.fdt_EnumeratorEntriesField[size]=temp; 
            }
        }

        public bool SetValue(object value) {
            bool retVal=false;

            Type typeVal=value.GetType();

            if(typeVal==typeof(string)) retVal=WriteToVariant((string)value);
            if(typeVal==typeof(float)) retVal=WriteToVariant((float)value);
            if(typeVal==typeof(double)) retVal=WriteToVariant((double)value);
            if(typeVal==typeof(sbyte)) retVal=WriteToVariant((sbyte)value);
            if(typeVal==typeof(short)) retVal=WriteToVariant((short)value);
            if(typeVal==typeof(int)) retVal=WriteToVariant((int)value);
            if(typeVal==typeof(long)) retVal=WriteToVariant((long)value);
            if(typeVal==typeof(byte)) retVal=WriteToVariant((byte)value);
            if(typeVal==typeof(ushort)) retVal=WriteToVariant((ushort)value);
            if(typeVal==typeof(uint)) retVal=WriteToVariant((uint)value);
            if(typeVal==typeof(ulong)) retVal=WriteToVariant((ulong)value);
            if(typeVal==typeof(DateTime)) retVal=WriteToVariant((DateTime)value);
            if(typeVal==typeof(TimeSpan)) retVal=WriteToVariant((TimeSpan)value);
            if(typeVal==typeof(byte[])) retVal=WriteToVariant((byte[])value);
            if(typeVal==typeof(ulong[])) retVal=WriteToVariant((ulong[])value);
            if(typeVal==typeof(decimal)) retVal=WriteToVariant((uint)(decimal)value);

            return retVal;
        }

        private bool WriteToVariant(string value) {
            bool retVal=false;
            foreach(Fdt_EnumeratorEntries enumEntries in this.fdt_EnumeratorEntriesField) {
                foreach(Fdt_EnumeratorEntry enumEntry in enumEntries.EnumeratorEntry) {
                    if(value==enumEntry.name) {
                        this.fdt_VariableField.EnumeratorEntry.index=enumEntry.index;
                        this.fdt_VariableField.EnumeratorEntry.indexSpecified=true;
                        this.fdt_VariableField.EnumeratorEntry.name=value;
                        retVal=true;
                    }
                }
            }
            return retVal;
        }

        private bool WriteToVariant(float value) {
            return false;
        }

        private bool WriteToVariant(double value) {
            return false;
        }

        private bool WriteToVariant(sbyte value) {
            return false;
        }

        private bool WriteToVariant(short value) {
            return false;
        }

        private bool WriteToVariant(int value) {
            bool retVal=false;
            foreach(Fdt_EnumeratorEntries enumEntries in this.fdt_EnumeratorEntriesField) {
                foreach(Fdt_EnumeratorEntry enumEntry in enumEntries.EnumeratorEntry) {
                    if(value==(int)enumEntry.index) {
                        this.fdt_VariableField.EnumeratorEntry.index=(uint)value;
                        this.fdt_VariableField.EnumeratorEntry.indexSpecified=true;
                        this.fdt_VariableField.EnumeratorEntry.name=enumEntry.name;
                        retVal=true;
                    }
                }
            }
            return retVal;
        }

        private bool WriteToVariant(long value) {
            return false;
        }

        private bool WriteToVariant(byte value) {
            return false;
        }

        private bool WriteToVariant(ushort value) {
            return false;
        }

        private bool WriteToVariant(uint value) {
            bool retVal=false;
            foreach(Fdt_EnumeratorEntries enumEntries in this.fdt_EnumeratorEntriesField) {
                foreach(Fdt_EnumeratorEntry enumEntry in enumEntries.EnumeratorEntry) {
                    if(value==enumEntry.index) {
                        this.fdt_VariableField.EnumeratorEntry.index=value;
                        this.fdt_VariableField.EnumeratorEntry.indexSpecified=true;
                        this.fdt_VariableField.EnumeratorEntry.name=enumEntry.name;
                        retVal=true;
                    }
                }
            }
            return retVal;
        }

        private bool WriteToVariant(ulong value) {
            return false;
        }

        private bool WriteToVariant(DateTime value) {
            return false;
        }

        private bool WriteToVariant(TimeSpan value) {
            return false;
        }

        private bool WriteToVariant(byte[] value) {
            return false;
        }

        private bool WriteToVariant(ulong[] value) {
            return false;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class Fdt_Variable {
        
        private Fdt_EnumeratorEntry fdt_EnumeratorEntryField;
        
        private string fdt_nodeIdField;

        [System.Xml.Serialization.XmlElementAttribute("EnumeratorEntry", Namespace = "x-schema:FDTDataTypesSchema.xml")]
        public Fdt_EnumeratorEntry EnumeratorEntry {
            get {
                return this.fdt_EnumeratorEntryField;
            }
            set {
                this.fdt_EnumeratorEntryField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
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
            int depth_StructuredData = reader.Depth;

            // Fill attribuites
            while(reader.MoveToNextAttribute()) {
                if(reader.NodeType==System.Xml.XmlNodeType.Attribute) {
                    switch(reader.LocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField=reader.Value;
                        break;
                    } // switch
                } // if
            } // while

            // Fill elements
            while(!isEmpty && reader.Read()) {
                if(reader.NodeType==System.Xml.XmlNodeType.Element) {
                    switch(reader.LocalName) {
                        case "EnumeratorEntry":
                            this.fdt_EnumeratorEntryField=new Fdt_EnumeratorEntry();
                            this.fdt_EnumeratorEntryField.Deserialize(ref reader);
                            break;
                    } // switch
                } // if
                if ((reader.LocalName=="Variable")&&(reader.NodeType==System.Xml.XmlNodeType.EndElement)&&(depth_StructuredData==reader.Depth))
                    return;
            } // while
        }

        public void CopyTo(Fdt_Variable destination) {
            destination.fdt_nodeIdField=this.fdt_nodeIdField;
            destination.fdt_EnumeratorEntryField=this.fdt_EnumeratorEntryField==null ? null : new Fdt_EnumeratorEntry();
            if(this.fdt_EnumeratorEntryField!=null) this.fdt_EnumeratorEntryField.CopyTo(destination.fdt_EnumeratorEntryField);
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class Fdt_EnumeratorEntries {
        
        private Fdt_EnumeratorEntry[] fdt_EnumeratorEntryField;
        
        private string fdt_nodeIdField;

        public Fdt_EnumeratorEntries() {
            this.fdt_EnumeratorEntryField = new Fdt_EnumeratorEntry[0];
        }

        [System.Xml.Serialization.XmlElementAttribute("EnumeratorEntry", Namespace = "x-schema:FDTDataTypesSchema.xml")]
        public Fdt_EnumeratorEntry[] EnumeratorEntry {
            get {
                return this.fdt_EnumeratorEntryField;
            }
            set {
                this.fdt_EnumeratorEntryField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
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
            int depth_StructuredData = reader.Depth;

            // Fill attribuites
            while(reader.MoveToNextAttribute()) {
                if(reader.NodeType==System.Xml.XmlNodeType.Attribute) {
                    switch(reader.LocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField=reader.Value;
                        break;
                    } // switch
                } // if
            } // while

            // Fill elements
            while(!isEmpty && reader.Read()) {
                if(reader.NodeType==System.Xml.XmlNodeType.Element) {
                    switch(reader.LocalName) {
                        case "EnumeratorEntry":
                            Fdt_EnumeratorEntry fdt_EnumeratorEntryObj=new Fdt_EnumeratorEntry();
                            fdt_EnumeratorEntryObj.Deserialize(ref reader);
                            Array.Resize(ref this.fdt_EnumeratorEntryField,this.fdt_EnumeratorEntryField.Length+1);
                            this.fdt_EnumeratorEntryField[this.fdt_EnumeratorEntryField.Length-1]=fdt_EnumeratorEntryObj;
                        break;
                    } // switch
                } // if
                if ((reader.LocalName=="EnumeratorEntries")&&(reader.NodeType==System.Xml.XmlNodeType.EndElement)&&(depth_StructuredData==reader.Depth))
                    return;
            } // while
        }

        public void CopyTo(Fdt_EnumeratorEntries destination) {
            destination.fdt_nodeIdField=this.fdt_nodeIdField;
            foreach(Fdt_EnumeratorEntry iter in this.fdt_EnumeratorEntryField) {
                Fdt_EnumeratorEntry temp=new Fdt_EnumeratorEntry();
                iter.CopyTo(temp);
                int size=destination.fdt_EnumeratorEntryField.Length;
                Array.Resize(ref destination.fdt_EnumeratorEntryField,size+1);
                destination.fdt_EnumeratorEntryField[size]=temp; 
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class Fdt_NumberData {
        
        private string fdt_nodeIdField;
        
        private decimal fdt_numberField;
        
        private bool fdt_numberFieldSpecified;

        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
        public decimal number {
            get {
                return this.fdt_numberField;
            }
            set {
                this.fdt_numberField = value;
            }
        }
    
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool numberSpecified {
            get {
                return this.fdt_numberFieldSpecified;
            }
            set {
                this.fdt_numberFieldSpecified = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            bool isEmpty = reader.IsEmptyElement;
            int depth_StructuredData = reader.Depth;

            // Fill attribuites
            while(reader.MoveToNextAttribute()) {
                if(reader.NodeType==System.Xml.XmlNodeType.Attribute) {
                    switch(reader.LocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField=reader.Value;
                        break;

                        case "number":
                            if(reader.Value!=string.Empty) {
                                this.fdt_numberField=reader.ReadContentAsDecimal();
                                this.fdt_numberFieldSpecified=true;
                            }
                        break;
                    } // switch
                } // if
            } // while
        }

        public void CopyTo(Fdt_NumberData destination) {
            destination.fdt_nodeIdField=this.fdt_nodeIdField;
            destination.fdt_numberField=this.fdt_numberField;
            destination.fdt_numberFieldSpecified=this.fdt_numberFieldSpecified;
        }

        public bool SetValue(object value) {
            bool retVal=false;

            Type typeVal=value.GetType();

            if(typeVal==typeof(string)) retVal=WriteToVariant((string)value);
            if(typeVal==typeof(float)) retVal=WriteToVariant((float)value);
            if(typeVal==typeof(double)) retVal=WriteToVariant((double)value);
            if(typeVal==typeof(sbyte)) retVal=WriteToVariant((sbyte)value);
            if(typeVal==typeof(short)) retVal=WriteToVariant((short)value);
            if(typeVal==typeof(int)) retVal=WriteToVariant((int)value);
            if(typeVal==typeof(long)) retVal=WriteToVariant((long)value);
            if(typeVal==typeof(byte)) retVal=WriteToVariant((byte)value);
            if(typeVal==typeof(ushort)) retVal=WriteToVariant((ushort)value);
            if(typeVal==typeof(uint)) retVal=WriteToVariant((uint)value);
            if(typeVal==typeof(ulong)) retVal=WriteToVariant((ulong)value);
            if(typeVal==typeof(DateTime)) retVal=WriteToVariant((DateTime)value);
            if(typeVal==typeof(TimeSpan)) retVal=WriteToVariant((TimeSpan)value);
            if(typeVal==typeof(byte[])) retVal=WriteToVariant((byte[])value);
            if(typeVal==typeof(ulong[])) retVal=WriteToVariant((ulong[])value);
            if(typeVal==typeof(decimal)) retVal=WriteToVariant((decimal)value);

            return retVal;
        }

        private bool WriteToVariant(string value) {
            this.fdt_numberField=Convert.ToDecimal(value);
            this.fdt_numberFieldSpecified=true;
            return true;
        }

        private bool WriteToVariant(float value) {
            this.fdt_numberField=Convert.ToDecimal(value);
            this.fdt_numberFieldSpecified=true;
            return true;
        }

        private bool WriteToVariant(double value) {
            this.fdt_numberField=Convert.ToDecimal(value);
            this.fdt_numberFieldSpecified=true;
            return true;
        }

        private bool WriteToVariant(sbyte value) {
            this.fdt_numberField=Convert.ToDecimal(value);
            this.fdt_numberFieldSpecified=true;
            return true;
        }

        private bool WriteToVariant(short value) {
            this.fdt_numberField=Convert.ToDecimal(value);
            this.fdt_numberFieldSpecified=true;
            return true;
        }

        private bool WriteToVariant(int value) {
            this.fdt_numberField=Convert.ToDecimal(value);
            this.fdt_numberFieldSpecified=true;
            return true;
        }

        private bool WriteToVariant(long value) {
            this.fdt_numberField=Convert.ToDecimal(value);
            this.fdt_numberFieldSpecified=true;
            return true;
        }

        private bool WriteToVariant(byte value) {
            this.fdt_numberField=Convert.ToDecimal(value);
            this.fdt_numberFieldSpecified=true;
            return true;
        }

        private bool WriteToVariant(ushort value) {
            this.fdt_numberField=Convert.ToDecimal(value);
            this.fdt_numberFieldSpecified=true;
            return true;
        }

        private bool WriteToVariant(uint value) {
            this.fdt_numberField=Convert.ToDecimal(value);
            this.fdt_numberFieldSpecified=true;
            return true;
        }

        private bool WriteToVariant(ulong value) {
            this.fdt_numberField=Convert.ToDecimal(value);
            this.fdt_numberFieldSpecified=true;
            return true;
        }

        private bool WriteToVariant(decimal value) {
            this.fdt_numberField=Convert.ToDecimal(value);
            this.fdt_numberFieldSpecified=true;
            return true;
        }

        private bool WriteToVariant(DateTime value) {
            this.fdt_numberFieldSpecified=false;
            return false;
        }

        private bool WriteToVariant(TimeSpan value) {
            this.fdt_numberFieldSpecified=false;
            return false;
        }

        private bool WriteToVariant(byte[] value) {
            this.fdt_numberFieldSpecified=false;
            return false;
        }

        private bool WriteToVariant(ulong[] value) {
            this.fdt_numberFieldSpecified=false;
            return false;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class Fdt_StringData {
        
        private string fdt_nodeIdField;
        
        private string fdt_stringField;

        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute("string", Namespace = "x-schema:FDTDataTypesSchema.xml")]
        public string fdt_string {
            get {
                return this.fdt_stringField;
            }
            set {
                this.fdt_stringField = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            bool isEmpty = reader.IsEmptyElement;
            int depth_StructuredData = reader.Depth;

            // Fill attribuites
            while(reader.MoveToNextAttribute()) {
                if(reader.NodeType==System.Xml.XmlNodeType.Attribute) {
                    switch(reader.LocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField=reader.Value;
                        break;

                        case "string":
                            this.fdt_stringField=reader.Value;
                        break;
                    } // switch
                } // if
            } // while
        }

        public void CopyTo(Fdt_StringData destination) {
            destination.fdt_nodeIdField=this.fdt_nodeIdField;
            destination.fdt_stringField=this.fdt_stringField;
        }

        public bool SetValue(object value) {
            bool retVal=false;

            Type typeVal=value.GetType();

            if(typeVal==typeof(string)) retVal=WriteToVariant((string)value);
            if(typeVal==typeof(float)) retVal=WriteToVariant((float)value);
            if(typeVal==typeof(double)) retVal=WriteToVariant((double)value);
            if(typeVal==typeof(sbyte)) retVal=WriteToVariant((sbyte)value);
            if(typeVal==typeof(short)) retVal=WriteToVariant((short)value);
            if(typeVal==typeof(int)) retVal=WriteToVariant((int)value);
            if(typeVal==typeof(long)) retVal=WriteToVariant((long)value);
            if(typeVal==typeof(byte)) retVal=WriteToVariant((byte)value);
            if(typeVal==typeof(ushort)) retVal=WriteToVariant((ushort)value);
            if(typeVal==typeof(uint)) retVal=WriteToVariant((uint)value);
            if(typeVal==typeof(ulong)) retVal=WriteToVariant((ulong)value);
            if(typeVal==typeof(DateTime)) retVal=WriteToVariant((DateTime)value);
            if(typeVal==typeof(TimeSpan)) retVal=WriteToVariant((TimeSpan)value);
            if(typeVal==typeof(byte[])) retVal=WriteToVariant((byte[])value);
            if(typeVal==typeof(ulong[])) retVal=WriteToVariant((ulong[])value);

            return retVal;
        }

        private bool WriteToVariant(string value) {
            this.fdt_stringField=value;
            return true;
        }

        private bool WriteToVariant(float value) {
            this.fdt_stringField=value.ToString(System.Globalization.CultureInfo.InvariantCulture);
            return true;
        }

        private bool WriteToVariant(double value) {
            this.fdt_stringField=value.ToString(System.Globalization.CultureInfo.InvariantCulture);
            return true;
        }

        private bool WriteToVariant(sbyte value) {
            this.fdt_stringField=value.ToString(System.Globalization.CultureInfo.InvariantCulture);
            return true;
        }

        private bool WriteToVariant(short value) {
            this.fdt_stringField=value.ToString(System.Globalization.CultureInfo.InvariantCulture);
            return true;
        }

        private bool WriteToVariant(int value) {
            this.fdt_stringField=value.ToString(System.Globalization.CultureInfo.InvariantCulture);
            return true;
        }

        private bool WriteToVariant(long value) {
            this.fdt_stringField=value.ToString(System.Globalization.CultureInfo.InvariantCulture);
            return true;
        }

        private bool WriteToVariant(byte value) {
            this.fdt_stringField=value.ToString(System.Globalization.CultureInfo.InvariantCulture);
            return true;
        }

        private bool WriteToVariant(ushort value) {
            this.fdt_stringField=value.ToString(System.Globalization.CultureInfo.InvariantCulture);
            return true;
        }

        private bool WriteToVariant(uint value) {
            this.fdt_stringField=value.ToString(System.Globalization.CultureInfo.InvariantCulture);
            return true;
        }

        private bool WriteToVariant(ulong value) {
            this.fdt_stringField=value.ToString();
            return true;
        }

        private bool WriteToVariant(DateTime value) {
            this.fdt_stringField=value.ToString(System.Globalization.CultureInfo.InvariantCulture);
            return true;
        }

        private bool WriteToVariant(TimeSpan value) {
            this.fdt_stringField=value.ToString();
            return true;
        }

        private bool WriteToVariant(byte[] value) {
            return false;
        }

        private bool WriteToVariant(ulong[] value) {
            return false;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class Fdt_StructuredVariable {
        
        private Fdt_BinaryVariable fdt_BinaryVariableField;
        
        private Fdt_StructuredElements fdt_StructuredElementsField;
        
        private string fdt_nodeIdField;
        
        private string fdt_dataTypeDescriptorField;

        public Fdt_StructuredVariable() {
        }

        [System.Xml.Serialization.XmlElementAttribute("BinaryVariable", Namespace = "x-schema:FDTDataTypesSchema.xml")]
        public Fdt_BinaryVariable BinaryVariable {
            get {
                return this.fdt_BinaryVariableField;
            }
            set {
                this.fdt_BinaryVariableField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("StructuredElements", Namespace = "x-schema:FDTDataTypesSchema.xml")]
        public Fdt_StructuredElements StructuredElements {
            get {
                return this.fdt_StructuredElementsField;
            }
            set {
                this.fdt_StructuredElementsField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
        public string dataTypeDescriptor {
            get {
                return this.fdt_dataTypeDescriptorField;
            }
            set {
                this.fdt_dataTypeDescriptorField = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            bool isEmpty = reader.IsEmptyElement;
            int depth_StructuredData = reader.Depth;

            // Fill attribuites
            while(reader.MoveToNextAttribute()) {
                if(reader.NodeType==System.Xml.XmlNodeType.Attribute) {
                    switch(reader.LocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField=reader.Value;
                        break;

                        case "dataTypeDescriptor":
                            this.fdt_dataTypeDescriptorField = reader.Value;
                        break;
                    } // switch
                } // if
            } // while

            // Fill elements
            while(!isEmpty && reader.Read()) {
                if(reader.NodeType==System.Xml.XmlNodeType.Element) {
                    switch(reader.LocalName) {
                        case "BinaryVariable":
                            this.fdt_BinaryVariableField=new Fdt_BinaryVariable();
                            this.fdt_BinaryVariableField.Deserialize(ref reader);
                            break;

                        case "StructuredElements":
                            this.fdt_StructuredElementsField=new Fdt_StructuredElements();
                            this.fdt_StructuredElementsField.Deserialize(ref reader);
                            break;
                    } // switch
                } // if
                if ((reader.LocalName=="StructuredVariable")&&(reader.NodeType==System.Xml.XmlNodeType.EndElement)&&(depth_StructuredData==reader.Depth))
                    return;
            } // while
        }

        public void CopyTo(Fdt_StructuredVariable destination) {
            destination.fdt_nodeIdField=this.fdt_nodeIdField;
            destination.fdt_dataTypeDescriptorField=this.fdt_dataTypeDescriptorField;
            destination.fdt_BinaryVariableField=this.fdt_BinaryVariableField==null ? null : new Fdt_BinaryVariable();
            if(this.fdt_BinaryVariableField!=null) this.fdt_BinaryVariableField.CopyTo(destination.fdt_BinaryVariableField);
            destination.fdt_StructuredElementsField=this.fdt_StructuredElementsField==null ? null : new Fdt_StructuredElements();
            if(this.fdt_StructuredElementsField!=null) this.fdt_StructuredElementsField.CopyTo(destination.fdt_StructuredElementsField);
        }

        public bool SetValue(object value) {
            bool retVal=false;

            Type typeVal=value.GetType();

            if(typeVal==typeof(string)) retVal=WriteToVariant((string)value);
            if(typeVal==typeof(float)) retVal=WriteToVariant((float)value);
            if(typeVal==typeof(double)) retVal=WriteToVariant((double)value);
            if(typeVal==typeof(sbyte)) retVal=WriteToVariant((sbyte)value);
            if(typeVal==typeof(short)) retVal=WriteToVariant((short)value);
            if(typeVal==typeof(int)) retVal=WriteToVariant((int)value);
            if(typeVal==typeof(long)) retVal=WriteToVariant((long)value);
            if(typeVal==typeof(byte)) retVal=WriteToVariant((byte)value);
            if(typeVal==typeof(ushort)) retVal=WriteToVariant((ushort)value);
            if(typeVal==typeof(uint)) retVal=WriteToVariant((uint)value);
            if(typeVal==typeof(ulong)) retVal=WriteToVariant((ulong)value);
            if(typeVal==typeof(DateTime)) retVal=WriteToVariant((DateTime)value);
            if(typeVal==typeof(TimeSpan)) retVal=WriteToVariant((TimeSpan)value);
            if(typeVal==typeof(byte[])) retVal=WriteToVariant((byte[])value);
            if(typeVal==typeof(ulong[])) retVal=WriteToVariant((ulong[])value);

            return retVal;
        }

        private bool WriteToVariant(string value) {
            return false;
        }

        private bool WriteToVariant(float value) {
            return false;
        }

        private bool WriteToVariant(double value) {
            return false;
        }

        private bool WriteToVariant(sbyte value) {
            return false;
        }

        private bool WriteToVariant(short value) {
            return false;
        }

        private bool WriteToVariant(int value) {
            return false;
        }

        private bool WriteToVariant(long value) {
            return false;
        }

        private bool WriteToVariant(byte value) {
            return false;
        }

        private bool WriteToVariant(ushort value) {
            return false;
        }

        private bool WriteToVariant(uint value) {
            return false;
        }

        private bool WriteToVariant(ulong value) {
            return false;
        }

        private bool WriteToVariant(DateTime value) {
            return false;
        }

        private bool WriteToVariant(TimeSpan value) {
            return false;
        }

        private bool WriteToVariant(byte[] value) {
            return false;
        }

        private bool WriteToVariant(ulong[] value) {
            int index=0;
            string dataValue=string.Empty;
            foreach(Fdt_StructuredElement structuredElement in this.fdt_StructuredElementsField.StructuredElement)
            {
                int length=(int)structuredElement.bitLength;
                string tempValue=Convert.ToString((long)value[index++],2).PadLeft(64,'0');
                dataValue+=tempValue.Substring(tempValue.Length-length, length);
            }
            fdt_BinaryVariableField.binData=new byte[dataValue.Length/8];
            index=0;
            while(index<dataValue.Length) {
                string bin=dataValue.Substring(index,8);
                fdt_BinaryVariableField.binData[index/8]=Convert.ToByte(bin,2);
                index+=8;
            }
            return true;
        }
    }
}
