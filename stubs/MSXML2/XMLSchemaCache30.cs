// Stands in for the MSXML 3.0 COM interop class XMLSchemaCache30 / XMLSchemaCache30Class (MSXML2),
// over System.Xml's XmlSchemaCollection (which reads XDR and XSD schemas).
// Own code written from its callers; it holds only the members they call.
using System.Xml.Schema;

namespace MSXML2
{
	public class XMLSchemaCache30
	{
		internal readonly XmlSchemaCollection Collection = new XmlSchemaCollection();

		/// <summary>Loads the schema at once, as MSXML does; a missing or bad file throws.</summary>
		public void add(string namespaceURI, object var)
		{
			Collection.Add(namespaceURI, (string)var);
		}
	}

	public class XMLSchemaCache30Class : XMLSchemaCache30
	{
	}
}
