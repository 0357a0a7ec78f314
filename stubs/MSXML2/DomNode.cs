// Stands in for the node, node-list, attribute-map and parse-error objects of MSXML 3.0 (MSXML2):
// thin wrappers over System.Xml nodes. Own code written from the callers of the interfaces.
using System.Collections;
using System.Collections.Generic;
using System.Xml;

namespace MSXML2
{
	internal class DomNode : IXMLDOMElement, IXMLDOMAttribute, IXMLDOMProcessingInstruction
	{
		internal readonly XmlNode Node;

		internal DomNode(XmlNode node)
		{
			Node = node;
		}

		internal static DomNode Wrap(XmlNode node)
		{
			return node == null ? null : new DomNode(node);
		}

		public string text
		{
			get { return Node.InnerText; }
			set { Node.InnerText = value; }
		}

		public string nodeName
		{
			get { return Node.Name; }
		}

		public DOMNodeType nodeType
		{
			get { return (DOMNodeType)(int)Node.NodeType; }
		}

		public string nodeTypeString
		{
			get { return Node.NodeType == XmlNodeType.CDATA ? "cdatasection" : Node.NodeType.ToString().ToLowerInvariant(); }
		}

		public IXMLDOMNamedNodeMap attributes
		{
			get { return Node.Attributes == null ? null : new DomNamedNodeMap(Node.Attributes); }
		}

		public IXMLDOMNodeList childNodes
		{
			get { return new DomNodeList(Node.ChildNodes); }
		}

		public IXMLDOMNode firstChild
		{
			get { return Wrap(Node.FirstChild); }
		}

		public string xml
		{
			get { return Node.OuterXml; }
		}

		/// <summary>A node of another document is copied in, as MSXML lets such a node be appended.</summary>
		public IXMLDOMNode appendChild(IXMLDOMNode newChild)
		{
			XmlNode child = ((DomNode)newChild).Node;
			XmlDocument owner = Node as XmlDocument ?? Node.OwnerDocument;
			if (child.OwnerDocument != owner)
			{
				child = owner.ImportNode(child, true);
			}
			return Wrap(Node.AppendChild(child));
		}

		public void setAttribute(string name, object value)
		{
			((XmlElement)Node).SetAttribute(name, System.Convert.ToString(value));
		}
	}

	internal class DomNodeList : IXMLDOMNodeList
	{
		private readonly List<XmlNode> nodes = new List<XmlNode>();

		internal DomNodeList(IEnumerable nodes)
		{
			foreach (XmlNode node in nodes)
			{
				this.nodes.Add(node);
			}
		}

		public int length
		{
			get { return nodes.Count; }
		}

		public IXMLDOMNode get_item(int index)
		{
			return index >= 0 && index < nodes.Count ? DomNode.Wrap(nodes[index]) : null;
		}

		public IEnumerator GetEnumerator()
		{
			foreach (XmlNode node in nodes)
			{
				yield return DomNode.Wrap(node);
			}
		}
	}

	internal class DomNamedNodeMap : IXMLDOMNamedNodeMap
	{
		private readonly XmlAttributeCollection map;

		internal DomNamedNodeMap(XmlAttributeCollection map)
		{
			this.map = map;
		}

		public IXMLDOMNode setNamedItem(IXMLDOMNode newItem)
		{
			return DomNode.Wrap(map.SetNamedItem(((DomNode)newItem).Node));
		}

		public IEnumerator GetEnumerator()
		{
			return new DomNodeList(map).GetEnumerator();
		}
	}

	internal class ParseError : IXMLDOMParseError
	{
		internal static readonly ParseError None = new ParseError(0, string.Empty, 0, 0);

		internal ParseError(int errorCode, string reason, int line, int linepos)
		{
			this.errorCode = errorCode;
			this.reason = reason;
			this.line = line;
			this.linepos = linepos;
		}

		public int errorCode { get; private set; }
		public string reason { get; private set; }
		public int line { get; private set; }
		public int linepos { get; private set; }
		public int filepos { get { return 0; } }
		public string srcText { get { return string.Empty; } }
		public string url { get { return string.Empty; } }
	}
}
