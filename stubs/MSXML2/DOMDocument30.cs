// Stands in for the MSXML 3.0 COM interop class DOMDocument30 / DOMDocument30Class (MSXML2), over
// System.Xml's XmlDocument. Own code written from its callers; it holds only the members they call.
using System;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.Schema;

namespace MSXML2
{
	public class DOMDocument30 : IXMLDOMDocument2
	{
		// MSXML gives failures an HRESULT; E_FAIL stands for all of them here.
		private const int E_FAIL = unchecked((int)0x80004005);

		// One location step: "name", "prefix:name" or "@name" between slashes.
		private static readonly Regex NameStep = new Regex(@"(^|/)(@?)([A-Za-z_][\w.\-]*(?::[A-Za-z_][\w.\-]*)?)(?=/|\[|$)");

		private XmlDocument document = new XmlDocument();
		private DomNode root;
		private IXMLDOMParseError lastError = ParseError.None;

		public DOMDocument30()
		{
			root = new DomNode(document);
		}

		/// <summary>The XMLSchemaCache30 that loadXML and validate check the document against.</summary>
		public object schemas { get; set; }

		/// <summary>Loading is always synchronous here.</summary>
		public bool async { get; set; }

		public IXMLDOMParseError parseError
		{
			get { return lastError; }
		}

		/// <summary>
		/// Parses the text and, when a schema cache is set, validates it (MSXML's validateOnParse).
		/// On failure the document is left empty and parseError tells why.
		/// </summary>
		public bool loadXML(string bstrXML)
		{
			XmlDocument parsed = new XmlDocument();
			try
			{
				parsed.LoadXml(bstrXML);
			}
			catch (XmlException ex)
			{
				SetDocument(new XmlDocument());
				lastError = new ParseError(E_FAIL, ex.Message, ex.LineNumber, ex.LinePosition);
				return false;
			}
			SetDocument(parsed);
			lastError = schemas == null ? ParseError.None : validate();
			if (lastError.errorCode != 0)
			{
				SetDocument(new XmlDocument());
				return false;
			}
			return true;
		}

		/// <summary>Checks the document against the schema cache; errorCode 0 means valid.</summary>
		public IXMLDOMParseError validate()
		{
			XmlValidatingReader reader = new XmlValidatingReader(document.OuterXml, XmlNodeType.Document, null);
			XMLSchemaCache30 cache = schemas as XMLSchemaCache30;
			if (cache != null)
			{
				reader.Schemas.Add(cache.Collection);
			}
			reader.ValidationType = ValidationType.Auto;
			XmlSchemaException first = null;
			reader.ValidationEventHandler += delegate(object sender, ValidationEventArgs e)
			{
				// XDR content models are open by default: content that the schema does not declare is allowed.
				if (first == null && e.Severity == XmlSeverityType.Error && e.Message.IndexOf("not declared", StringComparison.OrdinalIgnoreCase) < 0)
				{
					first = e.Exception;
				}
			};
			try
			{
				while (reader.Read())
				{
				}
			}
			catch (XmlException ex)
			{
				return new ParseError(E_FAIL, ex.Message, ex.LineNumber, ex.LinePosition);
			}
			finally
			{
				reader.Close();
			}
			return first == null ? ParseError.None : new ParseError(E_FAIL, first.Message, first.LineNumber, first.LinePosition);
		}

		/// <summary>
		/// MSXML 3 selects in XSL Pattern syntax, where "name" and "prefix:name" match the names as the
		/// document writes them. Each such step becomes a name() test, so no namespace table is needed.
		/// </summary>
		public IXMLDOMNodeList selectNodes(string queryString)
		{
			return new DomNodeList(document.SelectNodes(ToXPath(queryString)));
		}

		public IXMLDOMNode selectSingleNode(string queryString)
		{
			return DomNode.Wrap(document.SelectSingleNode(ToXPath(queryString)));
		}

		private static string ToXPath(string pattern)
		{
			return NameStep.Replace(pattern, m => m.Groups[1].Value + m.Groups[2].Value + "*[name()='" + m.Groups[3].Value + "']");
		}

		public IXMLDOMNode createNode(object type, string name, string namespaceURI)
		{
			XmlNodeType nodeType = (XmlNodeType)Convert.ToInt32(type);
			return DomNode.Wrap(document.CreateNode(nodeType, Prefix(name), LocalName(name), NamespaceOf(name, namespaceURI)));
		}

		public IXMLDOMElement createElement(string tagName)
		{
			return new DomNode(document.CreateElement(Prefix(tagName), LocalName(tagName), NamespaceOf(tagName, string.Empty)));
		}

		public IXMLDOMAttribute createAttribute(string name)
		{
			return new DomNode(document.CreateAttribute(Prefix(name), LocalName(name), NamespaceOf(name, string.Empty)));
		}

		public IXMLDOMProcessingInstruction createProcessingInstruction(string target, string data)
		{
			return new DomNode(document.CreateProcessingInstruction(target, data));
		}

		/// <summary>
		/// MSXML keeps a prefixed name that has no namespace as written; System.Xml would drop the
		/// prefix, so the prefix is looked up on the document element.
		/// </summary>
		private string NamespaceOf(string name, string namespaceURI)
		{
			string prefix = Prefix(name);
			if (prefix == "xmlns" || name == "xmlns")
			{
				return "http://www.w3.org/2000/xmlns/";
			}
			if (string.IsNullOrEmpty(namespaceURI) && prefix.Length > 0 && document.DocumentElement != null)
			{
				return document.DocumentElement.GetNamespaceOfPrefix(prefix);
			}
			return namespaceURI ?? string.Empty;
		}

		private static string Prefix(string name)
		{
			int colon = name.IndexOf(':');
			return colon < 0 ? string.Empty : name.Substring(0, colon);
		}

		private static string LocalName(string name)
		{
			return name.Substring(name.IndexOf(':') + 1);
		}

		private void SetDocument(XmlDocument newDocument)
		{
			document = newDocument;
			root = new DomNode(document);
		}

		public IXMLDOMNode appendChild(IXMLDOMNode newChild)
		{
			return root.appendChild(newChild);
		}

		public string xml
		{
			get { return document.OuterXml; }
		}

		public string text
		{
			get { return root.text; }
			set { root.text = value; }
		}

		public string nodeName
		{
			get { return root.nodeName; }
		}

		public DOMNodeType nodeType
		{
			get { return root.nodeType; }
		}

		public string nodeTypeString
		{
			get { return root.nodeTypeString; }
		}

		public IXMLDOMNamedNodeMap attributes
		{
			get { return root.attributes; }
		}

		public IXMLDOMNodeList childNodes
		{
			get { return root.childNodes; }
		}

		public IXMLDOMNode firstChild
		{
			get { return root.firstChild; }
		}
	}

	public class DOMDocument30Class : DOMDocument30
	{
	}
}
