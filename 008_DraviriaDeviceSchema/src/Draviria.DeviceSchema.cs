/*
 * Loads XML text that is validated against XDR schemas and turns it into typed user-information
 * objects, and writes those objects back out as XML. XdrSchemaXmlDocument builds a schema
 * collection and a namespace manager from a two-column array of prefix and schema file name, and
 * turns any error-severity validation event into a FormatException. FDTUserInformationSchema
 * supplies its own array, loads the text through that document, then walks the loaded DOM with one
 * XmlNodeReader that it passes by ref to FDTUserInformationSchemaFDT, which passes it on to
 * FDTUserInformationSchemaFDTUserInformation. SchemaPath is static and shared, and the constructor
 * reads it, so it must be set before any document is built.
 */
namespace Draviria.DeviceSchema
{
    using System;
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.IO;
    using System.Xml;
    using System.Xml.Schema;
    using System.Xml.Serialization;

    /// <summary>
    /// Holds one XmlDocument that is filled by a validating load against the schemas given to the
    /// constructor; each LoadXmlDoc call loads into the same document instance.
    /// </summary>
    public class XdrSchemaXmlDocument
    {
        /// <summary>
        /// Shared by every instance; each validation event, warnings included, is reported here
        /// before any exception is thrown.
        /// </summary>
        internal static TraceSource trace = new TraceSource("DeviceSchema");
        /// <summary>
        /// Each row is a pair of prefix and schema file name, for example {"fdt",
        /// "FDTDataTypesSchema.xml"}.
        /// </summary>
        private string[,] m_schemasName;
        private XmlDocument m_xmlDoc;
        private XmlNamespaceManager nsMgr;
        /// <summary>
        /// Schemas are keyed by the namespace "x-schema:" followed by the file name, which is the
        /// same URI the namespace manager maps each prefix to.
        /// </summary>
        private XmlSchemaCollection m_schemas;
        /// <summary>
        /// Prepended as plain text to every schema file name, so a directory must end with its
        /// separator; the empty default leaves the file names unchanged.
        /// </summary>
        private static string schemaPath = string.Empty;

        /// <summary>
        /// Example: with SchemaPath "schemas/" and the row {"fdt", "FDTDataTypesSchema.xml"}, the
        /// schema is read from "schemas/FDTDataTypesSchema.xml", stored under
        /// "x-schema:FDTDataTypesSchema.xml", and the prefix fdt is mapped to that URI.
        /// </summary>
        public XdrSchemaXmlDocument(string[,] schemas)
        {
            this.m_schemasName = schemas;
            this.m_schemas = new XmlSchemaCollection();
            // Attached before the Add calls so that problems reported while the schemas load reach
            // the same handler that logs and throws.
            this.m_schemas.ValidationEventHandler += new ValidationEventHandler(this.XmlValidEventHandler);
            int length = schemas.GetLength(0);
            for (int i = 0; i < length; i++)
            {
                this.m_schemas.Add("x-schema:" + schemas[i, 1], schemaPath + schemas[i, 1]);
            }
            this.m_xmlDoc = new XmlDocument();
            // The manager shares the document's name table so that prefixes and names resolve to
            // the same atomized strings the document uses.
            this.nsMgr = new XmlNamespaceManager(this.m_xmlDoc.NameTable);
            for (int j = 0; j < length; j++)
            {
                // A row whose prefix is empty, as in FDTUserInformationSchema, makes that schema
                // the default namespace.
                this.nsMgr.AddNamespace(schemas[j, 0], "x-schema:" + schemas[j, 1]);
            }
        }

        ~XdrSchemaXmlDocument()
        {
            this.m_schemasName = null;
        }

        /// <summary>
        /// Always returns true; a failure surfaces only as an exception, either FormatException
        /// from the validation handler or an XML parse error from Load.
        /// </summary>
        public bool LoadXmlDoc(string xmlText)
        {
            XmlValidatingReader reader = new XmlValidatingReader(xmlText, XmlNodeType.Document, null);
            // With no resolver, no external resources referenced by the text are fetched during
            // the load.
            reader.XmlResolver = null;
            reader.Schemas.Add(this.m_schemas);
            reader.ValidationType = ValidationType.XDR;
            // The reader keeps its own handler list, so the handler is attached here as well as on
            // the collection.
            reader.ValidationEventHandler += new ValidationEventHandler(this.XmlValidEventHandler);
            this.m_xmlDoc.Load(reader);
            return true;
        }

        /// <summary>
        /// Warnings are only logged and the load goes on; only XmlSeverityType.Error stops it with
        /// a FormatException.
        /// </summary>
        private void XmlValidEventHandler(object sender, ValidationEventArgs ex)
        {
            trace.TraceEvent(TraceEventType.Error, 0, ex.ToString() + " " + ex.Severity + " " + ex.Message + "/Line:" + ex.Exception.LineNumber + "/Position:" + ex.Exception.LinePosition + "/Source:" + ex.Exception.Source);
            if (ex.Severity == XmlSeverityType.Error)
            {
                throw new FormatException(ex.ToString() + " " + ex.Message);
            }
        }

        public XmlDocument XmlObject
        {
            get
            {
                return this.m_xmlDoc;
            }
        }

        /// <summary>
        /// Static, so changing it affects every document constructed afterwards; documents that
        /// already exist keep the schemas they loaded.
        /// </summary>
        public static string SchemaPath
        {
            get
            {
                return schemaPath;
            }
            set
            {
                schemaPath = value;
            }
        }
    }

    /// <summary>
    /// The caller builds it, calls Deserialize with the XML text, then reads Items; SerializeXdr
    /// writes the first item back out.
    /// </summary>
    [Serializable, XmlType(AnonymousType=true), DesignerCategory("code"), GeneratedCode("xsd", "2.0.50727.42")]
    public class FDTUserInformationSchema
    {
        /// <summary>
        /// Built once for the FDT type, whose XmlRoot attribute supplies the element name and the
        /// namespace used when serializing.
        /// </summary>
        private static XmlSerializer serializer;
        private string[,] schemasName;
        private string xmlText;
        private FDTUserInformationSchemaFDT[] itemsField;

        static FDTUserInformationSchema()
        {
            serializer = new XmlSerializer(typeof(FDTUserInformationSchemaFDT));
        }

        /// <summary>
        /// The second row has an empty prefix, so its schema becomes the default namespace while
        /// loading and is left out of the prefixes written by SerializeXdr.
        /// </summary>
        public FDTUserInformationSchema()
        {
            string[,] schemas = new string[2, 2];
            schemas[0, 0] = "fdt";
            schemas[0, 1] = "FDTDataTypesSchema.xml";
            schemas[1, 0] = "";
            schemas[1, 1] = "FDTUserInformationSchema.xml";
            this.schemasName = schemas;
            // An empty array, not null, so Deserialize can grow it by one element per item without
            // a null check.
            this.itemsField = new FDTUserInformationSchemaFDT[0];
        }

        /// <summary>
        /// Found items are appended to Items rather than replacing them, so a second call adds to
        /// the result of the first.
        /// </summary>
        public void Deserialize(string parametersXml)
        {
            this.xmlText = parametersXml;
            XdrSchemaXmlDocument document = new XdrSchemaXmlDocument(this.schemasName);
            document.LoadXmlDoc(parametersXml);
            XmlNodeReader reader = new XmlNodeReader(document.XmlObject);
            // Before its first Read a new XmlNodeReader is not on any node, so this is false and
            // the loop always starts.
            bool isEmptyElement = reader.IsEmptyElement;
            while (!isEmptyElement && reader.Read())
            {
                if (reader.NodeType == XmlNodeType.Element)
                {
                    string localName = reader.LocalName;
                    if ((localName != null) && (localName == "FDT"))
                    {
                        FDTUserInformationSchemaFDT item = new FDTUserInformationSchemaFDT();
                        item.Deserialize(ref reader);
                        // The array grows by exactly one per FDT element found: two elements give
                        // a length of 2.
                        Array.Resize<FDTUserInformationSchemaFDT>(ref this.itemsField, this.itemsField.Length + 1);
                        this.itemsField[this.itemsField.Length - 1] = item;
                    }
                }
                // When a non-empty FDT element has been read, the child Deserialize leaves the
                // reader on its end tag, so this test ends parsing after that first FDT.
                if ((reader.LocalName == "FDT") && (reader.NodeType == XmlNodeType.EndElement))
                {
                    return;
                }
            }
        }

        /// <summary>
        /// Throws IndexOutOfRangeException when Items is empty, because only the first item is
        /// written.
        /// </summary>
        public string SerializeXdr()
        {
            StringWriter textWriter = new StringWriter();
            XmlSerializerNamespaces namespaces = new XmlSerializerNamespaces();
            int length = this.schemasName.GetLength(0);
            for (int i = 0; i < length; i++)
            {
                // Only prefixed rows are registered; with the default rows just fdt is mapped, to
                // "x-schema:FDTDataTypesSchema.xml".
                if (this.schemasName[i, 0] != string.Empty)
                {
                    namespaces.Add(this.schemasName[i, 0], "x-schema:" + this.schemasName[i, 1]);
                }
            }
            serializer.Serialize(textWriter, this.itemsField[0], namespaces);
            return textWriter.ToString();
        }

        /// <summary>
        /// This attribute is read only by XmlSerializer; the Deserialize method here fills the
        /// array by hand.
        /// </summary>
        [XmlElement("FDT", Form=XmlSchemaForm.Unqualified)]
        public FDTUserInformationSchemaFDT[] Items
        {
            get
            {
                return this.itemsField;
            }
            set
            {
                this.itemsField = value;
            }
        }

        public string[,] SchemasName
        {
            get
            {
                return this.schemasName;
            }
        }

        /// <summary>
        /// Null until Deserialize runs; afterwards it holds the text from the most recent call,
        /// even if that load threw.
        /// </summary>
        public string FunctionsXmlText
        {
            get
            {
                return this.xmlText;
            }
        }
    }

    [Serializable, XmlType(AnonymousType=true), DebuggerStepThrough, DesignerCategory("code"), GeneratedCode("xsd", "2.0.50727.42"), XmlRoot(ElementName="FDT", Namespace="x-schema:FDTUserInformationSchema.xml", IsNullable=false)]
    public class FDTUserInformationSchemaFDT
    {
        private FDTUserInformationSchemaFDTUserInformation[] fDTUserInformationField;
        private string fdt_nodeIdField;

        [XmlElement("FDTUserInformation", Form=XmlSchemaForm.None)]
        public FDTUserInformationSchemaFDTUserInformation[] FDTUserInformation
        {
            get
            {
                return this.fDTUserInformationField;
            }
            set
            {
                this.fDTUserInformationField = value;
            }
        }

        /// <summary>
        /// Written in the data-types namespace, so it appears with the fdt prefix registered by
        /// SerializeXdr.
        /// </summary>
        [XmlAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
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

        public FDTUserInformationSchemaFDT()
        {
            this.fDTUserInformationField = new FDTUserInformationSchemaFDTUserInformation[0];
        }

        /// <summary>
        /// Expects the reader on an FDT start tag; on return it sits on the matching end tag, or on
        /// the last attribute when the element is empty.
        /// </summary>
        internal void Deserialize(ref XmlNodeReader reader)
        {
            // Both values are taken before moving onto the attributes, because on an attribute
            // node IsEmptyElement is false and Depth is one more than the element's.
            bool isEmptyElement = reader.IsEmptyElement;
            int depth = reader.Depth;
            // Attributes are matched by local name only, so nodeId is accepted with or without a
            // prefix.
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == XmlNodeType.Attribute)
                {
                    string localName = reader.LocalName;
                    if ((localName != null) && (localName == "nodeId"))
                    {
                        this.fdt_nodeIdField = reader.Value;
                    }
                }
            }
            // Read from an attribute moves to the element's first child, so the attributes are not
            // visited again.
            while (!isEmptyElement && reader.Read())
            {
                if (reader.NodeType == XmlNodeType.Element)
                {
                    string localName = reader.LocalName;
                    if ((localName != null) && (localName == "FDTUserInformation"))
                    {
                        FDTUserInformationSchemaFDTUserInformation item = new FDTUserInformationSchemaFDTUserInformation();
                        item.Deserialize(ref reader);
                        Array.Resize<FDTUserInformationSchemaFDTUserInformation>(ref this.fDTUserInformationField, this.fDTUserInformationField.Length + 1);
                        this.fDTUserInformationField[this.fDTUserInformationField.Length - 1] = item;
                    }
                }
                // The depth check keeps a nested element named FDT from ending the loop early: an
                // outer FDT at depth 1 has its end tag at depth 1, while a nested one ends deeper.
                if (((reader.LocalName == "FDT") && (reader.NodeType == XmlNodeType.EndElement)) && (depth == reader.Depth))
                {
                    return;
                }
            }
        }
    }

    [Serializable, DesignerCategory("code"), GeneratedCode("xsd", "2.0.50727.42"), DebuggerStepThrough, XmlType(AnonymousType=true)]
    public class FDTUserInformationSchemaFDTUserInformation
    {
        private string fdt_nodeIdField;
        private string projectNameField;
        private string userNameField;
        private string userLevelField;
        private int oemServiceField;
        /// <summary>
        /// Following the XmlSerializer convention, an int or DateTime attribute is written only
        /// when its matching Specified flag is true.
        /// </summary>
        private bool oemServiceFieldSpecified;
        private int administratorField;
        private bool administratorFieldSpecified;
        private DateTime loginTimeField;
        private bool loginTimeFieldSpecified;
        private string loginLocationField;
        private string sessionDescriptionField;

        [XmlAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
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

        [XmlAttribute]
        public string projectName
        {
            get
            {
                return this.projectNameField;
            }
            set
            {
                this.projectNameField = value;
            }
        }

        [XmlAttribute]
        public string userName
        {
            get
            {
                return this.userNameField;
            }
            set
            {
                this.userNameField = value;
            }
        }

        [XmlAttribute]
        public string userLevel
        {
            get
            {
                return this.userLevelField;
            }
            set
            {
                this.userLevelField = value;
            }
        }

        [XmlAttribute]
        public int oemService
        {
            get
            {
                return this.oemServiceField;
            }
            set
            {
                this.oemServiceField = value;
            }
        }

        [XmlIgnore]
        public bool oemServiceSpecified
        {
            get
            {
                return this.oemServiceFieldSpecified;
            }
            set
            {
                this.oemServiceFieldSpecified = value;
            }
        }

        [XmlAttribute]
        public int administrator
        {
            get
            {
                return this.administratorField;
            }
            set
            {
                this.administratorField = value;
            }
        }

        [XmlIgnore]
        public bool administratorSpecified
        {
            get
            {
                return this.administratorFieldSpecified;
            }
            set
            {
                this.administratorFieldSpecified = value;
            }
        }

        [XmlAttribute]
        public DateTime loginTime
        {
            get
            {
                return this.loginTimeField;
            }
            set
            {
                this.loginTimeField = value;
            }
        }

        [XmlIgnore]
        public bool loginTimeSpecified
        {
            get
            {
                return this.loginTimeFieldSpecified;
            }
            set
            {
                this.loginTimeFieldSpecified = value;
            }
        }

        [XmlAttribute]
        public string loginLocation
        {
            get
            {
                return this.loginLocationField;
            }
            set
            {
                this.loginLocationField = value;
            }
        }

        [XmlAttribute]
        public string sessionDescription
        {
            get
            {
                return this.sessionDescriptionField;
            }
            set
            {
                this.sessionDescriptionField = value;
            }
        }

        /// <summary>
        /// Reads attributes only and never advances past the element, so the caller's next Read
        /// continues from the last attribute.
        /// </summary>
        internal void Deserialize(ref XmlNodeReader reader)
        {
            while (reader.MoveToNextAttribute())
            {
                if (reader.NodeType == XmlNodeType.Attribute)
                {
                    // Attribute names that are not listed are ignored, and their fields keep their
                    // defaults.
                    switch (reader.LocalName)
                    {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;

                        case "projectName":
                            this.projectNameField = reader.Value;
                            break;

                        case "userName":
                            this.userNameField = reader.Value;
                            break;

                        case "userLevel":
                            this.userLevelField = reader.Value;
                            break;

                        case "oemService":
                            // An empty value leaves the field at 0 and its Specified flag false,
                            // so an empty attribute is treated like one that is absent.
                            if (reader.Value != string.Empty)
                            {
                                // The value is parsed as an XML Schema integer, and text that is
                                // not a valid integer makes the whole deserialization throw.
                                this.oemServiceField = reader.ReadContentAsInt();
                                this.oemServiceFieldSpecified = true;
                            }
                            break;

                        case "administrator":
                            if (reader.Value != string.Empty)
                            {
                                this.administratorField = reader.ReadContentAsInt();
                                this.administratorFieldSpecified = true;
                            }
                            break;

                        case "loginTime":
                            if (reader.Value != string.Empty)
                            {
                                // Parsed as an XML Schema dateTime; as with the integer
                                // attributes, bad text throws and leaves loginTimeSpecified false.
                                this.loginTimeField = reader.ReadContentAsDateTime();
                                this.loginTimeFieldSpecified = true;
                            }
                            break;

                        case "loginLocation":
                            this.loginLocationField = reader.Value;
                            break;

                        case "sessionDescription":
                            this.sessionDescriptionField = reader.Value;
                            break;
                    }
                }
            }
        }
    }
}
