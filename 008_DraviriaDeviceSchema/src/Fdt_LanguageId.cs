using System;
using System.Xml.Serialization;

namespace Draviria.DeviceSchema
{
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  public class Fdt_LanguageId
  {

    private string fdt_nodeIdField;

    private uint fdt_languageIdField;

    private bool fdt_languageIdFieldSpecified;

    [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public string nodeId
    {
      get
      {
        return fdt_nodeIdField;
      }
      set
      {
        fdt_nodeIdField = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public uint languageId
    {
      get
      {
        return fdt_languageIdField;
      }
      set
      {
        fdt_languageIdField = value;
      }
    }

    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool languageIdSpecified
    {
      get
      {
        return fdt_languageIdFieldSpecified;
      }
      set
      {
        fdt_languageIdFieldSpecified = value;
      }
    }

    internal void Deserialize(ref System.Xml.XmlNodeReader reader)
    {
      bool isEmpty = reader.IsEmptyElement;
      int depth = reader.Depth;

      while (reader.MoveToNextAttribute())
      {
        if (reader.NodeType == System.Xml.XmlNodeType.Attribute)
        {
          switch (reader.LocalName)
          {
            case "nodeId":
              this.fdt_nodeIdField = reader.Value;
              break;
            case "languageId":
              if (reader.Value != string.Empty)
              {
                this.fdt_languageIdField = (uint)reader.ReadContentAsLong();
                this.fdt_languageIdFieldSpecified = true;
              }
              break;
          }
        }
      }
    }public void CopyTo(Fdt_LanguageId destination)
    {
      destination.fdt_nodeIdField = this.fdt_nodeIdField;
      destination.fdt_languageIdField = this.fdt_languageIdField;
      destination.fdt_languageIdFieldSpecified = this.fdt_languageIdFieldSpecified;
    }
  }
}
