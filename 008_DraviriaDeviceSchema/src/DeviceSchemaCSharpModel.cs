namespace Draviria.DeviceSchema {
    using System;
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class Fdt_Variant
    {

        private object fdt_GroupInVariant;

        private string fdt_nodeIdField;

        private string fdt_dataTypeField;

        private uint fdt_byteLengthField;

        private bool fdt_byteLengthFieldSpecified;

        private string fdt_displayFormatField;

        [System.Xml.Serialization.XmlElementAttribute("BitEnumeratorVariable", typeof(Fdt_BitEnumeratorVariable), Namespace = "x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("StructuredVariable", typeof(Fdt_StructuredVariable), Namespace = "x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("TimeData", typeof(Fdt_TimeData), Namespace = "x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("EnumeratorVariable", typeof(Fdt_EnumeratorVariable), Namespace = "x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("BinaryVariable", typeof(Fdt_BinaryVariable), Namespace = "x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("StringData", typeof(Fdt_StringData), Namespace = "x-schema:FDTDataTypesSchema.xml")]
        [System.Xml.Serialization.XmlElementAttribute("NumberData", typeof(Fdt_NumberData), Namespace = "x-schema:FDTDataTypesSchema.xml")]
        public object GroupInVariant {
            get {
                return this.fdt_GroupInVariant;
            }
            set {
                this.fdt_GroupInVariant = value;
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
        public string dataType {
            get {
                return this.fdt_dataTypeField;
            }
            set {
                this.fdt_dataTypeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public uint byteLength {
            get {
                return this.fdt_byteLengthField;
            }
            set {
                this.fdt_byteLengthField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool byteLengthSpecified {
            get {
                return this.fdt_byteLengthFieldSpecified;
            }
            set {
                this.fdt_byteLengthFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string displayFormat {
            get {
                return this.fdt_displayFormatField;
            }
            set {
                this.fdt_displayFormatField = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            int defaultDepth = reader.Depth;
            Boolean isEmptyElement = reader.IsEmptyElement;

            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                        case "dataType":
                            this.fdt_dataTypeField = reader.Value;
                            break;
                        case "byteLength":
                            if (reader.Value != String.Empty)
                            {
                                this.fdt_byteLengthField = (UInt32)reader.ReadContentAsLong();
                                this.fdt_byteLengthFieldSpecified = true;
                            }
                            break;
                        case "displayFormat":
                            this.fdt_displayFormatField = reader.Value;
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
                        case "StringData":
                            Fdt_StringData stringData = new Fdt_StringData();
                            stringData.Deserialize(ref reader);
                            this.fdt_GroupInVariant = stringData;
                            break;
                        case "NumberData":
                            Fdt_NumberData numberData = new Fdt_NumberData();
                            numberData.Deserialize(ref reader);
                            this.fdt_GroupInVariant = numberData;
                            break;
                        case "TimeData":
                            Fdt_TimeData timeData = new Fdt_TimeData();
                            timeData.Deserialize(ref reader);
                            this.fdt_GroupInVariant = timeData;
                            break;
                        case "EnumeratorVariable":
                            Fdt_EnumeratorVariable enumeratorVariable = new Fdt_EnumeratorVariable();
                            enumeratorVariable.Deserialize(ref reader);
                            this.fdt_GroupInVariant = enumeratorVariable;
                            break;
                        case "BitEnumeratorVariable":
                            Fdt_BitEnumeratorVariable bitEnumeratorVariable = new Fdt_BitEnumeratorVariable();
                            bitEnumeratorVariable.Deserialize(ref reader);
                            this.fdt_GroupInVariant = bitEnumeratorVariable;
                            break;
                        case "BinaryVariable":
                            Fdt_BinaryVariable binaryVariable = new Fdt_BinaryVariable();
                            binaryVariable.Deserialize(ref reader);
                            this.fdt_GroupInVariant = binaryVariable;
                            break;
                        case "StructuredVariable":
                            Fdt_StructuredVariable structuredVariable = new Fdt_StructuredVariable();
                            structuredVariable.Deserialize(ref reader);
                            this.fdt_GroupInVariant = structuredVariable;
                            break;
                    }
                }
                if (reader.LocalName == "Variant"
                    && reader.NodeType == System.Xml.XmlNodeType.EndElement
                    && defaultDepth == reader.Depth)
                {
                    break;
                }
            }
        }

        public void CopyTo(Fdt_Variant destination)
        {
            // リソース設定のコピー
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_dataTypeField = this.fdt_dataTypeField;
            destination.fdt_byteLengthField = this.fdt_byteLengthField;
            destination.fdt_byteLengthFieldSpecified = this.fdt_byteLengthFieldSpecified;
            destination.fdt_displayFormatField = this.fdt_displayFormatField;

            // 各オブジェクトのコピー
            object value = null;

            if (this.fdt_GroupInVariant is Fdt_StringData)
            {
                value = new Fdt_StringData();
                ((Fdt_StringData)this.fdt_GroupInVariant).CopyTo((Fdt_StringData)value);
            }

            if (this.fdt_GroupInVariant is Fdt_NumberData)
            {
                value = new Fdt_NumberData();
                ((Fdt_NumberData)this.fdt_GroupInVariant).CopyTo((Fdt_NumberData)value);
            }

            if (this.fdt_GroupInVariant is Fdt_TimeData)
            {
                value = new Fdt_TimeData();
                ((Fdt_TimeData)this.fdt_GroupInVariant).CopyTo((Fdt_TimeData)value);
            }

            if (this.fdt_GroupInVariant is Fdt_EnumeratorVariable)
            {
                value = new Fdt_EnumeratorVariable();
                ((Fdt_EnumeratorVariable)this.fdt_GroupInVariant).CopyTo((Fdt_EnumeratorVariable)value);
            }

            if (this.fdt_GroupInVariant is Fdt_BitEnumeratorVariable)
            {
                value = new Fdt_BitEnumeratorVariable();
                ((Fdt_BitEnumeratorVariable)this.fdt_GroupInVariant).CopyTo((Fdt_BitEnumeratorVariable)value);
            }

            if (this.fdt_GroupInVariant is Fdt_BinaryVariable)
            {
                value = new Fdt_BinaryVariable();
                ((Fdt_BinaryVariable)this.fdt_GroupInVariant).CopyTo((Fdt_BinaryVariable)value);
            }

            if (this.fdt_GroupInVariant is Fdt_StructuredVariable)
            {
                value = new Fdt_StructuredVariable();
                ((Fdt_StructuredVariable)this.fdt_GroupInVariant).CopyTo((Fdt_StructuredVariable)value);
            }

            destination.fdt_GroupInVariant = value;
        }

        /// <summary>
        /// signed int値(文字列 ～ int型) 変換メソッド
        /// </summary>
        /// <param name="value">変換する対象の文字列</param>
        /// <returns>変換により得られるオブジェクト</returns>
        private object ConvertToIntXX(string value)
        {
            object retVal = null;

            switch (this.fdt_byteLengthField)
            {
                case 1:
                    retVal = SByte.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case 2:
                    retVal = Int16.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case 4:
                default:
                    retVal = Int32.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case 5:
                case 6:
                case 7:
                case 8:
                    retVal = Int64.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
                    break;
            }

            return retVal;
        }

        /// <summary>
        /// signed int値(byte配列 ～ int型) 変換メソッド
        /// </summary>
        /// <param name="value">変換する対象のbyte配列</param>
        /// <returns>変換により得られるオブジェクト</returns>
        private object ConvertToIntXX(byte[] value)
        {
            object retVal = null;

            // エンディアンの入れ替えに備える
            byte[] tmp = new byte[Math.Max(value.Length, 8)];
            tmp.Initialize();
            value.CopyTo(tmp, 0);
            switch(this.fdt_byteLengthField)
            {
                case 1:
                    retVal = ((SByte)tmp[0]);
                    break;
                case 2:
                    retVal = BitConverter.ToInt16(tmp, 0);
                    break;
                case 4:
                default:
                    retVal = BitConverter.ToInt32(tmp, 0);
                    break;
                case 5:
                case 6:
                case 7:
                case 8:
                    retVal = BitConverter.ToInt64(tmp, 0);
                    break;
            }

            return retVal;
        }

        /// <summary>
        /// unsigned int値(文字列 ～ uint型) 変換メソッド
        /// </summary>
        /// <param name="value">変換する対象の文字列</param>
        /// <returns>変換により得られるオブジェクト</returns>
        private object ConvertToUintXX(string value)
        {
            object retVal = null;

            switch (this.fdt_byteLengthField)
            {
                case 1:
                    retVal = Byte.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case 2:
                    retVal = UInt16.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case 4:
                default:
                    retVal = UInt32.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case 5:
                case 6:
                case 7:
                case 8:
                    retVal = UInt64.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
                    break;
            }

            return retVal;
        }

        /// <summary>
        /// unsigned int値(byte配列 ～ uint型) 変換メソッド
        /// </summary>
        /// <param name="value">変換する対象のbyte配列</param>
        /// <returns>変換により得られるオブジェクト</returns>
        private object ConvertToUintXX(byte[] value)
        {
            object retVal = null;

            // エンディアンの入れ替えに備える
            byte[] tmp = new byte[Math.Max(value.Length, 8)];
            tmp.Initialize();
            value.CopyTo(tmp, 0);
            switch (this.fdt_byteLengthField)
            {
                case 1:
                    retVal = tmp[0];
                    break;
                case 2:
                    retVal = BitConverter.ToUInt16(tmp, 0);
                    break;
                case 4:
                default:
                    retVal = BitConverter.ToUInt32(tmp, 0);
                    break;
                case 5:
                case 6:
                case 7:
                case 8:
                    retVal = BitConverter.ToUInt64(tmp, 0);
                    break;
            }

            return retVal;
        }

        /// <summary>
        /// 指定されたデータ型に即した文字列からオブジェクト化して返却する。
        /// </summary>
        /// <param name="value">変換対象の文字列</param>
        /// <returns>指定されたデータ型に合わせ、変換を行ったオブジェクト</returns>
        private object ConvertToSpecifiedType(string value)
        {
            object retVal = null;

            switch (this.fdt_dataTypeField)
            {
                case "byte":
                    retVal = Byte.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case "float":
                    retVal = Single.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case "double":
                    retVal = Double.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case "int":
                    retVal = this.ConvertToIntXX(value);
                    break;
                case "unsigned":
                    retVal = this.ConvertToUintXX(value);
                    break;
                case "enumerator":
                    // 文字列値のみ
                    break;
                case "bitEnumerator":
                    break;
                case "index":
                    retVal = UInt32.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case "ascii":
                    retVal = value;
                    break;
                case "packedAscii":
                    // 文字列値のみ
                    break;
                case "password":
                    // 文字列値のみ
                    break;
                case "bitString":
                    // 文字列値のみ
                    break;
                case "hexString":
                    // 文字列値のみ
                    break;
                case "date":
                    retVal = DateTime.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case "time":
                    retVal = DateTime.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case "dateAndTime":
                    retVal = DateTime.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case "duration":
                    retVal = TimeSpan.Parse(value);
                    break;
                case "binary":
                    break;
                case "structured":
                    // String値なし
                    break;
                case "dtmSpecific":
                    break;
                default:
                    // 規格化されていないデータ型?
                    break;
            }

            return retVal;
        }

        /// <summary>
        /// 指定されたデータ型に即したdecimal数値からオブジェクト化して返却する。
        /// </summary>
        /// <param name="value">変換対象のdecimal値</param>
        /// <returns>指定されたデータ型に合わせ、変換を行ったオブジェクト</returns>
        private object ConvertToSpecifiedType(decimal value)
        {
            object retVal = null;

            switch (this.fdt_dataTypeField)
            {
                case "byte":
                    retVal = Byte.Parse(value.ToString(System.Globalization.CultureInfo.InvariantCulture), System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case "float":
                    retVal = Single.Parse(value.ToString(System.Globalization.CultureInfo.InvariantCulture), System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case "double":
                    retVal = Double.Parse(value.ToString(System.Globalization.CultureInfo.InvariantCulture), System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case "int":
                    retVal = this.ConvertToIntXX(value.ToString(System.Globalization.CultureInfo.InvariantCulture));
                    break;
                case "unsigned":
                    retVal = this.ConvertToUintXX(value.ToString(System.Globalization.CultureInfo.InvariantCulture));
                    break;
                case "enumerator":
                    break;
                case "bitEnumerator":
                    break;
                case "index":
                    retVal = UInt32.Parse(value.ToString(System.Globalization.CultureInfo.InvariantCulture), System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case "ascii":
                    retVal = value.ToString(System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case "packedAscii":
                    break;
                case "password":
                    break;
                case "bitString":
                    break;
                case "hexString":
                    break;
                case "date":
                    break;
                case "time":
                    break;
                case "dateAndTime":
                    break;
                case "duration":
                    break;
                case "binary":
                    break;
                case "structured":
                    break;
                case "dtmSpecific":
                    break;
                default:
                    // 規格化されていないデータ型?
                    break;
            }

            return retVal;
        }

        /// <summary>
        /// 指定されたデータ型に即した時刻データからオブジェクト化して返却する。
        /// </summary>
        /// <param name="value">変換対象の時刻</param>
        /// <returns>指定されたデータ型に合わせ、変換を行ったオブジェクト</returns>
        private object ConvertToSpecifiedType(DateTime value)
        {
            object retVal = null;

            switch (this.fdt_dataTypeField)
            {
                case "byte":
                    break;
                case "float":
                    break;
                case "double":
                    break;
                case "int":
                    break;
                case "unsigned":
                    break;
                case "enumerator":
                    break;
                case "bitEnumerator":
                    break;
                case "index":
                    break;
                case "ascii":
                    retVal = value.ToString(System.Globalization.CultureInfo.InvariantCulture);
                    break;
                case "packedAscii":
                    break;
                case "password":
                    break;
                case "bitString":
                    break;
                case "hexString":
                    break;
                case "date":
                    retVal = value.Date;
                    break;
                case "time":
                    retVal = value.TimeOfDay;
                    break;
                case "dateAndTime":
                    retVal = value;
                    break;
                case "duration":
                    retVal = value.TimeOfDay;
                    break;
                case "binary":
                    break;
                case "structured":
                    break;
                case "dtmSpecific":
                    break;
                default:
                    // 規格化されていないデータ型?
                    break;
            }

            return retVal;
        }

        /// <summary>
        /// 指定されたデータ型に即した列挙値データからオブジェクト化して返却する。
        /// </summary>
        /// <param name="value">変換対象の列挙値</param>
        /// <returns>指定されたデータ型に合わせ、変換を行ったオブジェクト</returns>
        private object ConvertToSpecifiedType(Fdt_EnumeratorEntry value)
        {
            object retVal = null;

            switch (this.fdt_dataTypeField)
            {
                case "byte":
                    break;
                case "float":
                    break;
                case "double":
                    break;
                case "int":
                    break;
                case "unsigned":
                    break;
                case "enumerator":
                    retVal = value.name;
                    break;
                case "bitEnumerator":
                    break;
                case "index":
                    retVal = value.index;
                    break;
                case "ascii":
                    retVal = value.name;
                    break;
                case "packedAscii":
                    break;
                case "password":
                    break;
                case "bitString":
                    break;
                case "hexString":
                    break;
                case "date":
                    break;
                case "time":
                    break;
                case "dateAndTime":
                    break;
                case "duration":
                    break;
                case "binary":
                    break;
                case "structured":
                    break;
                case "dtmSpecific":
                    break;
                default:
                    // 規格化されていないデータ型?
                    break;
            }
            return retVal;
        }

        /// <summary>
        /// 指定されたデータ型に即した列挙値データからオブジェクト化して返却する。
        /// </summary>
        /// <param name="value">変換対象の列挙値</param>
        /// <returns>指定されたデータ型に合わせ、変換を行ったオブジェクト</returns>
        private object ConvertToNumber(Fdt_EnumeratorEntry value)
        {
            object retVal = value.index;
            return retVal;
        }

        /// <summary>
        /// 指定されたデータ型に即した配列データからオブジェクト化して返却する。
        /// </summary>
        /// <param name="value">変換対象のbyte配列</param>
        /// <returns>指定されたデータ型に合わせ、変換を行ったオブジェクト</returns>
        private object ConvertToSpecifiedType(byte[] value)
        {
            object retVal = null;

            switch (this.fdt_dataTypeField)
            {
                case "byte":
                    retVal = value;
                    break;
                case "float":
                    retVal = BitConverter.ToSingle(value, 0); // アライメント?
                    break;
                case "double":
                    retVal = BitConverter.ToDouble(value, 0); // アライメント?
                    break;
                case "int":
                    retVal = this.ConvertToIntXX(value);
                    break;
                case "unsigned":
                    retVal = this.ConvertToUintXX(value);
                    break;
                case "enumerator":
                    // 文字列値のみ
                    break;
                case "bitEnumerator":
                    break;
                case "index":
                    // 文字列値のみ
                    break;
                case "ascii":
                    char[] characters = new char[value.Length];
                    for (int i = 0; i < value.Length; i++)
                    {
                        characters[i] = Convert.ToChar(value[i]);
                    }
                    retVal = new string(characters);
                    break;
                case "packedAscii":
                    break;
                case "password":
                    break;
                case "bitString":
                    string bitString = string.Empty;
                    for (int i = 0; i < value.Length; i++)
                    {
                        bitString += Convert.ToString(value[i], 2).PadLeft(8, '0');
                    }
                    retVal = bitString;
                    break;
                case "hexString":
                    string hexString = string.Empty;
                    for (int i = 0; i < value.Length; i++)
                    {
                        hexString += Convert.ToString(value[i], 16).PadLeft(2, '0');
                    }
                    retVal = hexString;
                    break;
                case "date":
                    break;
                case "time":
                    break;
                case "dateAndTime":
                    break;
                case "duration":
                    break;
                case "binary":
                    retVal = value;
                    break;
                case "structured":
                    break;
                case "dtmSpecific":
                    retVal = value;
                    break;
                default:
                    // 規格化されていないデータ型?
                    break;
            }
            return retVal;
        }

        /// <summary>
        /// 指定されたデータ型に即した配列データからオブジェクト化して返却する。
        /// </summary>
        /// <param name="value">変換対象のbyte配列</param>
        /// <param name="elements">構造体の各要素</param>
        /// <returns>指定されたデータ型に合わせ、変換を行ったオブジェクト</returns>
        private object ConvertToSpecifiedType(byte[] value, Fdt_StructuredElement[] elements)
        {
            object retVal = null;

            switch (this.fdt_dataTypeField)
            {
                case "structured":
                    {   // LBS→MBSで格納されていると判断
                        ulong[] tmp = new ulong[elements.Length];
                        string bitString = string.Empty;
                        for (int i = 0; i < value.Length; i++)
                        {
                            bitString += Convert.ToString(value[i], 2).PadLeft(8, '0');
                        }
                        int tmpCnt = 0;
                        int ofst = 0;
                        foreach (Fdt_StructuredElement element in elements)
                        {
                            int len = (int)element.bitLength;
                            string tmpString = bitString.Substring(ofst, len);
                            ofst += len;
                            tmp[tmpCnt++] = Convert.ToUInt64(tmpString, 2);
                        }
                        retVal = tmp;
                    }
                    break;
            }
            return retVal;
        }

        /// <summary>
        /// DDダイアログに表示する値として、内部的な値を 
        /// 数値、列挙値?、時刻?の何れかとして変換して返却する。
        /// 未知のオブジェクトが格納されていた場合はnullを返却する。
        /// なお、Boolean値となるが、enumeratorを描画する場合は、
        /// indexのみの列挙値がオブジェクト化され返却される。
        /// </summary>
        /// <returns>変換結果</returns>
        public object ToNumberValueAsPossible()
        {
            object retVal = null;

            try
            {
                Type type = this.fdt_GroupInVariant.GetType();
                if (type == typeof(Fdt_StringData))
                {
                    string value = ((Fdt_StringData)this.fdt_GroupInVariant).fdt_string;
                    retVal = this.ConvertToSpecifiedType(value);
                }

                if (type == typeof(Fdt_NumberData))
                {
                    decimal value = ((Fdt_NumberData)this.fdt_GroupInVariant).number;
                    retVal = this.ConvertToSpecifiedType(value);
                }

                if (type == typeof(Fdt_TimeData))
                {
                    DateTime value = ((Fdt_TimeData)this.fdt_GroupInVariant).time;
                    retVal = this.ConvertToSpecifiedType(value);
                }

                if (type == typeof(Fdt_EnumeratorVariable))
                {
                    Fdt_EnumeratorVariable value = ((Fdt_EnumeratorVariable)this.fdt_GroupInVariant);
                    retVal = this.ConvertToNumber(value.Variable.EnumeratorEntry);
                }

                if (type == typeof(Fdt_BinaryVariable))
                {
                    Fdt_BinaryVariable value = ((Fdt_BinaryVariable)this.fdt_GroupInVariant);
                    retVal = this.ConvertToSpecifiedType(value.binData);
                }

                if (type == typeof(Fdt_StructuredVariable))
                {
                    Fdt_StructuredVariable value = ((Fdt_StructuredVariable)this.fdt_GroupInVariant);
                    byte[] bytes = value.BinaryVariable.binData;
                    retVal = this.ConvertToSpecifiedType(bytes, value.StructuredElements.StructuredElement);
                }
            }
            catch (System.Exception ex)
            {
                retVal = null;
            }

            return retVal;
        }

        /// <summary>
        /// 内部的な値を数値、列挙値、時刻の何れかに変換して返却する。
        /// 未知のオブジェクトが格納されていた場合はnullを返却する。
        /// </summary>
        /// <returns>変換結果</returns>
        public object ToValue()
        {
            object retVal = null;

            try
            {
                Type type = this.fdt_GroupInVariant.GetType();
                if (type == typeof(Fdt_StringData))
                {
                    string value = ((Fdt_StringData)this.fdt_GroupInVariant).fdt_string;
                    retVal = this.ConvertToSpecifiedType(value);
                }

                if (type == typeof(Fdt_NumberData))
                {
                    decimal value = ((Fdt_NumberData)this.fdt_GroupInVariant).number;
                    retVal = this.ConvertToSpecifiedType(value);
                }

                if (type == typeof(Fdt_TimeData))
                {
                    DateTime value = ((Fdt_TimeData)this.fdt_GroupInVariant).time;
                    retVal = this.ConvertToSpecifiedType(value);
                }

                if (type == typeof(Fdt_EnumeratorVariable))
                {
                    Fdt_EnumeratorVariable value = ((Fdt_EnumeratorVariable)this.fdt_GroupInVariant);
                    retVal = this.ConvertToSpecifiedType(value.Variable.EnumeratorEntry);
                }

                if (type == typeof(Fdt_BinaryVariable))
                {
                    Fdt_BinaryVariable value = ((Fdt_BinaryVariable)this.fdt_GroupInVariant);
                    retVal = this.ConvertToSpecifiedType(value.binData);
                }

                if (type == typeof(Fdt_StructuredVariable))
                {
                    Fdt_StructuredVariable value = ((Fdt_StructuredVariable)this.fdt_GroupInVariant);
                    byte[] bytes = value.BinaryVariable.binData;
                    retVal = this.ConvertToSpecifiedType(bytes, value.StructuredElements.StructuredElement);
                }
            }
            catch (System.Exception ex)
            {
                retVal = null;
            }

            return retVal;
        }

        /// <summary>
        /// 引数で指定された値 (文字列、数値、列挙値要素、bool値、時刻、バイト配列) で 
        /// DataTypeListで宣言されたデータ型(文字列、数値、本文参照、列挙値、ビット列挙値、時刻、バイト配列)
        /// の値を設定する。
        /// </summary>
        /// <param name="value">格納する値</param>
        public bool SetValue(object value)
        {
            bool retVal = false;
            Type type = this.fdt_GroupInVariant.GetType();

            if (type == typeof(Fdt_StringData))
            {
                //特に検査はしない
                retVal = ((Fdt_StringData)this.fdt_GroupInVariant).SetValue(value);
            }

            if (type == typeof(Fdt_NumberData))
            {
                // byte float double int unsigned index ascii　のみ可能
                retVal = ((Fdt_NumberData)this.fdt_GroupInVariant).SetValue(value);
            }

            if (type == typeof(Fdt_TimeData))
            {
                // date time dateAndTime duration ascii
                retVal = ((Fdt_TimeData)this.fdt_GroupInVariant).SetValue(value);
            }

            if (type == typeof(Fdt_EnumeratorVariable))
            {
                // enumerator index ascii　のみ可能
                retVal = ((Fdt_EnumeratorVariable)this.fdt_GroupInVariant).SetValue(value);
            }

            if (type == typeof(Fdt_BitEnumeratorVariable))
            {
                // bitEnumerator
                retVal = ((Fdt_BitEnumeratorVariable)this.fdt_GroupInVariant).SetValue(value);
            }

            if (type == typeof(Fdt_BinaryVariable))
            {
                // byte binary(NULLは可能?) dtmSpecific float double int unsigned string (isHexStrings属性に依存) bitString hexString のみ可能
                retVal = ((Fdt_BinaryVariable)this.fdt_GroupInVariant).SetValue(value);
            }

            if (type == typeof(Fdt_StructuredVariable))
            {
                // structured(とりあえず、今ユーザに公開しているデータ型のみ対応) のみ可能
                retVal = ((Fdt_StructuredVariable)this.fdt_GroupInVariant).SetValue(value);
            }

            return retVal;
        }

        /// <summary>
        /// 引数で指定した値に格納されている値と等しいか否かを判定する。
        /// 引数がnull、および引数と格納されている値がデータ型(数値、列挙値?、時刻、バイト配列)異なる場合は、falseを返却する。
        /// また、内部データがbyte配列、ulong配列の場合、型が一致していてもバイト長が等しくない場合は、falseとなる。
        /// </summary>
        /// <param name="value">比較対象 (格納して一致するなら、そのデータ型は内部的に、decimal, DateTime, ascii文字列値, enumerator index, byte配列, ulong配列 に変換されるということに注意)</param>
        /// <returns>一致しているならtrue, それ以外はfalse</returns>
        public bool ValueEquals(object value)
        {
            Type type;
            object obj;
            bool retVal = false;

            obj = this.ToValue();
            if (obj == null)
                return false;
            type = obj.GetType();

            if (value == null || value.GetType() != type)
                return false;

            if (type == typeof(byte[]))
            {
                int elems = ((byte[])obj).Length;
                if (elems == ((byte[])value).Length)
                {
                    retVal = true;
                    for (int i = 0; i < elems; i++)
                    {
                        if (((byte[])obj)[i] != ((byte[])value)[i])
                        {
                            retVal = false;
                            break;
                        }
                    }
                }
            }
            else if (type == typeof(ulong[]))
            {
                int elems = ((ulong[])obj).Length;
                if (elems == ((ulong[])value).Length)
                {
                    retVal = true;
                    for (int i = 0; i < elems; i++)
                    {
                        if (((ulong[])obj)[i] != ((ulong[])value)[i])
                        {
                            retVal = false;
                            break;
                        }
                    }
                }
            }
            else
            {
                retVal = value.Equals(obj);
            }

            return retVal;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class Fdt_EnumeratorEntry
    {

        private string fdt_nodeIdField;

        private uint fdt_indexField;

        private bool fdt_indexFieldSpecified;

        private string fdt_nameField;

        private string fdt_descriptorField;

        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
        public string nodeId
        {
            get
            {
                return this.fdt_nodeIdField;
            }
            set
            {
                this.fdt_nodeIdField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
        public uint index
        {
            get
            {
                return this.fdt_indexField;
            }
            set
            {
                this.fdt_indexField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool indexSpecified
        {
            get
            {
                return this.fdt_indexFieldSpecified;
            }
            set
            {
                this.fdt_indexFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string name
        {
            get
            {
                return this.fdt_nameField;
            }
            set
            {
                this.fdt_nameField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string descriptor
        {
            get
            {
                return this.fdt_descriptorField;
            }
            set
            {
                this.fdt_descriptorField = value;
            }
        }
        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                        case "index":
                            if (reader.Value != String.Empty)
                            {
                                this.fdt_indexField = (UInt32)reader.ReadContentAsLong();
                                this.fdt_indexFieldSpecified = true;
                            }
                            break;
                        case "name":
                            this.fdt_nameField = reader.Value;
                            break;
                        case "descriptor":
                            this.fdt_descriptorField = reader.Value;
                            break;
                    }
                }
            }
        }

        public void CopyTo(Fdt_EnumeratorEntry destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_nameField = this.fdt_nameField;
            destination.fdt_descriptorField = this.fdt_descriptorField;
            destination.fdt_indexField = this.fdt_indexField;
            destination.fdt_indexFieldSpecified = this.fdt_indexFieldSpecified;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class Fdt_SemanticInformation
    {

        private string fdt_nodeIdField;

        private string fdt_applicationDomainField;

        private string fdt_semanticIdField;

        private string fdt_addressField;

        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId
        {
            get
            {
                return this.fdt_nodeIdField;
            }
            set
            {
                this.fdt_nodeIdField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string applicationDomain
        {
            get
            {
                return this.fdt_applicationDomainField;
            }
            set
            {
                this.fdt_applicationDomainField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string semanticId
        {
            get
            {
                return this.fdt_semanticIdField;
            }
            set
            {
                this.fdt_semanticIdField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string address
        {
            get
            {
                return this.fdt_addressField;
            }
            set
            {
                this.fdt_addressField = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader)
        {
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
                {
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                        case "applicationDomain":
                            this.fdt_applicationDomainField = reader.Value;
                            break;
                        case "semanticId":
                            this.fdt_semanticIdField = reader.Value;
                            break;
                        case "address":
                            this.fdt_addressField = reader.Value;
                            break;
                    }
                }
            }
        }

        public void CopyTo(Fdt_SemanticInformation destination)
        {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_applicationDomainField = this.fdt_applicationDomainField;
            destination.fdt_semanticIdField = this.fdt_semanticIdField;
            destination.fdt_addressField = this.fdt_addressField;
        }
    }
}
