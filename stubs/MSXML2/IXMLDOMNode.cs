// Stands in for the MSXML 3.0 COM interop interfaces and enumerations (MSXML2).
// Own code written from its callers; it holds only the members they call.
using System.Collections;

namespace MSXML2
{
	public enum DOMNodeType
	{
		NODE_ELEMENT = 1,
		NODE_ATTRIBUTE = 2
	}

	public enum tagDOMNodeType
	{
		NODE_ELEMENT = 1,
		NODE_ATTRIBUTE = 2
	}

	public interface IXMLDOMNode
	{
		string text { get; set; }
		string nodeName { get; }
		DOMNodeType nodeType { get; }
		string nodeTypeString { get; }
		IXMLDOMNamedNodeMap attributes { get; }
		IXMLDOMNodeList childNodes { get; }
		IXMLDOMNode firstChild { get; }
		string xml { get; }
		IXMLDOMNode appendChild(IXMLDOMNode newChild);
	}

	public interface IXMLDOMElement : IXMLDOMNode
	{
		void setAttribute(string name, object value);
	}

	public interface IXMLDOMAttribute : IXMLDOMNode
	{
	}

	public interface IXMLDOMProcessingInstruction : IXMLDOMNode
	{
	}

	public interface IXMLDOMDocument2 : IXMLDOMNode
	{
	}

	public interface IXMLDOMNodeList : IEnumerable
	{
		int length { get; }
		IXMLDOMNode get_item(int index);
	}

	public interface IXMLDOMNamedNodeMap : IEnumerable
	{
		IXMLDOMNode setNamedItem(IXMLDOMNode newItem);
	}

	public interface IXMLDOMParseError
	{
		int errorCode { get; }
		string reason { get; }
		int line { get; }
		int linepos { get; }
		int filepos { get; }
		string srcText { get; }
		string url { get; }
	}
}
