/*
 * Wraps an MSXML 3.0 DOM document that checks XML against schemas held in a schema cache, loads
 * XML text, and answers XPath queries as text values, attribute maps or per-node dictionaries. The
 * static SchemaPath is read in the constructor and in FormDocumentForFdt, so set it before either
 * is called. SetXmlNodeValue and AddXmlAttribute change the loaded document and return it
 * serialized. SelectXmlElement gathers element nodes into a pool, and FormDocumentForFdt later
 * appends that pool under a new FDT root in a separate document.
 */
using System;
using System.Collections.Generic;
using MSXML2;

namespace Draviria.DeviceContainer
{
    public class MsXmlDocument
    {
        /// <summary>
        /// Shared by every instance and joined to file names by plain concatenation, so "schemas" +
        /// "dev.xsd" gives "schemasdev.xsd"; any separator must be part of this value.
        /// </summary>
        private static string schemaPath = string.Empty;
        /// <summary>
        /// Grows with each SelectXmlElement call and is not cleared here, so repeated selections
        /// can add the same node more than once.
        /// </summary>
        private IList<IXMLDOMNode> nodePool = new List<IXMLDOMNode>();
        private DOMDocument30 domDocument;

        public DOMDocument30 XmlObject
        {
            get { return domDocument; }
        }

        public static string SchemaPath
        {
            get { return schemaPath; }
            set { schemaPath = value; }
        }

        /// <summary>
        /// Only column 1 of each row is read, as the schema file name; column 0 is ignored. Each
        /// file is registered under the namespace "x-schema:" followed by that name.
        /// </summary>
        public MsXmlDocument(string[,] schemas)
        {
            XMLSchemaCache30 xsc = new XMLSchemaCache30Class();

            for (int i = 0, n = schemas.GetLength(0); i < n; i++)
            {
                xsc.add("x-schema:" + schemas[i, 1], schemaPath + schemas[i, 1]);
            }

            domDocument = new DOMDocument30Class();
            domDocument.schemas = xsc;
            // Synchronous loading makes loadXML finish before it returns, so parseError and the
            // query methods see the completed load.
            domDocument.async = false;
        }

        public bool LoadXmlDoc(string xmlText)
        {
            // False when the text fails to parse or to validate against the cached schemas. The
            // error code and reason are traced with event id 6, joined with no separator.
            bool isValid = domDocument.loadXML(xmlText);

            if (!isValid)
            {
                int errCode = domDocument.parseError.errorCode;
                string errReason = domDocument.parseError.reason;
                NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Error, 6,
                    errCode.ToString() + errReason);
            }

            return isValid;
        }

        /// <summary>
        /// Maps the keyAttribute value to the valueAttribute value for each node found. Nodes without keyAttribute are
        /// skipped, a missing valueAttribute gives an empty string, and for a repeated keyAttribute value the first
        /// node wins.
        /// </summary>
        public IDictionary<string, string> GetElementsAttrValue(string xPath, string keyAttribute, string valueAttribute)
        {
            IDictionary<string, string> elementsValue = new Dictionary<string, string>();
            IXMLDOMNodeList nodeList = domDocument.selectNodes(xPath);

            foreach (IXMLDOMNode node in nodeList)
            {
                string key = string.Empty;
                string value = string.Empty;

                foreach (IXMLDOMNode attribute in node.attributes)
                {
                    if (attribute.nodeName == keyAttribute)
                    {
                        key = attribute.text;
                    }

                    if (attribute.nodeName == valueAttribute)
                    {
                        value = attribute.text;
                    }
                }

                // A node whose key attribute is absent, or present with empty text, both leave key
                // empty and are skipped.
                if (key != string.Empty)
                {
                    if (!elementsValue.ContainsKey(key))
                    {
                        elementsValue.Add(key, value);
                    }
                }
            }

            return elementsValue;
        }

        public string GetXmlNodeValue(string xPath)
        {
            string nodeValue = string.Empty;
            // When nothing matches, the empty string is returned, the same result as a matching
            // node with empty text.
            IXMLDOMNode node = domDocument.selectSingleNode(xPath); ;

            if (node != null)
            {
                nodeValue = node.text;
            }

            return nodeValue;
        }

        public string[] GetXmlNodesValue(string xPath)
        {
            IXMLDOMNodeList nodes = domDocument.selectNodes(xPath);
            // Sized to the match count, so no match gives an empty array rather than null.
            string[] nodesValue = new string[nodes.length];

            for (int i = 0; i < nodes.length; i++)
            {
                nodesValue[i] = nodes.get_item(i).text;
            }

            return nodesValue;
        }

        public string SetXmlNodeValue(string xPath, string eValue)
        {
            // Only the first node that matches is changed.
            IXMLDOMNode node = domDocument.selectSingleNode(xPath);
            node.text = eValue;

            return domDocument.xml;
        }

        public string AddXmlAttribute(string xPath, string attrName, string eValue)
        {
            IXMLDOMNode node = domDocument.selectSingleNode(xPath);
            IXMLDOMNode newAttribute = domDocument.createNode(tagDOMNodeType.NODE_ATTRIBUTE, attrName, string.Empty);
            newAttribute.text = eValue;
            IXMLDOMNamedNodeMap nodeAttributes = node.attributes;
            // setNamedItem replaces an existing attribute with the same name rather than adding a
            // second one.
            nodeAttributes.setNamedItem(newAttribute);

            return domDocument.xml;
        }

        /// <summary>
        /// Returns false if any matched node is not an element, although the elements among the
        /// matches are still pooled. Zero matches returns true.
        /// </summary>
        public bool SelectXmlElement(string xPath)
        {
            bool isSelected = true;
            IXMLDOMNodeList nodeList = domDocument.selectNodes(xPath);

            foreach (IXMLDOMNode n in nodeList)
            {
                if (n.nodeType == DOMNodeType.NODE_ELEMENT)
                {
                    nodePool.Add(n);
                }
                else
                {
                    isSelected = false;
                }
            }

            return isSelected;
        }

        /// <summary>
        /// Builds a schema cache the same way as the constructor, but for a new document. The
        /// loaded document stays unchanged.
        /// </summary>
        public string FormDocumentForFdt(string[,] schemas)
        {
            XMLSchemaCache30 xsc = new XMLSchemaCache30Class();
            for (int i = 0, j = schemas.GetLength(0); i < j; i++)
            {
                xsc.add("x-schema:" + schemas[i, 1], schemaPath + schemas[i, 1]);
            }

            DOMDocument30 newDoc = new DOMDocument30Class();
            newDoc.schemas = xsc;
            newDoc.async = false;

            IXMLDOMElement fdtElement = newDoc.createElement("FDT");
            IXMLDOMNode devNode = newDoc.appendChild(fdtElement);

            foreach (IXMLDOMNode node in nodePool)
            {
                // Pooled nodes are appended under FDT in the order they were selected.
                devNode.appendChild(node);
            }

            return newDoc.xml;
        }

        /// <summary>
        /// Each dictionary holds "Type" and "Name", then one entry per attribute, then one per
        /// child. Dictionary.Add throws on a repeated key, for example two children with the same
        /// name or an attribute called "Name".
        /// </summary>
        public IList<IDictionary<string, string>> GetXmlNodesContent(string xPath)
        {
            IList<IDictionary<string, string>> nodeListContent = new List<IDictionary<string, string>>();
            IXMLDOMNodeList nodeList = domDocument.selectNodes(xPath);

            foreach (IXMLDOMNode node in nodeList)
            {
                IDictionary<string, string> nodeContent = new Dictionary<string, string>();

                nodeContent.Add("Type", node.nodeTypeString);
                nodeContent.Add("Name", node.nodeName);

                foreach (IXMLDOMNode attribute in node.attributes)
                {
                    nodeContent.Add(attribute.nodeName, attribute.text);
                }

                foreach (IXMLDOMNode childNode in node.childNodes)
                {
                    // The child's value is its serialized XML, markup included, not just its text.
                    nodeContent.Add(childNode.nodeName, childNode.xml);
                }

                nodeListContent.Add(nodeContent);
            }

            return nodeListContent;
        }
    }
}
