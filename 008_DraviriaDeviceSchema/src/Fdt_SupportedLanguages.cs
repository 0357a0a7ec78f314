using System;
using System.Xml.Serialization;

namespace Draviria.DeviceSchema
{
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  public class Fdt_SupportedLanguages
  {

    private Fdt_LanguageId[] fdt_LanguageIdField;

    private string fdt_nodeIdField;

    [System.Xml.Serialization.XmlElementAttribute("LanguageId", Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public Fdt_LanguageId[] LanguageId
    {
      get
      {
        return fdt_LanguageIdField;
      }
      set
      {
        fdt_LanguageIdField = value;
      }
    }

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

    public Fdt_SupportedLanguages()
    {
      this.fdt_LanguageIdField = new Fdt_LanguageId[0];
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
          }
        }
      }

      while (!isEmpty && reader.Read())
      {
        if (reader.NodeType == System.Xml.XmlNodeType.Element)
        {
          switch (reader.LocalName)
          {
            case "LanguageId":
              Fdt_LanguageId fdt_LanguageId;
              fdt_LanguageId = new Fdt_LanguageId();
              fdt_LanguageId.Deserialize(ref reader);
              System.Array.Resize(ref this.fdt_LanguageIdField, this.fdt_LanguageIdField.Length + 1);
              this.fdt_LanguageIdField[this.fdt_LanguageIdField.Length - 1] = fdt_LanguageId;
              break;
          }
        }

        if (reader.LocalName == "SupportedLanguages"
          && reader.NodeType == System.Xml.XmlNodeType.EndElement
          && depth == reader.Depth)
          break;
      }
    }public void CopyTo(Fdt_SupportedLanguages destination)
    {
      destination.fdt_nodeIdField = this.fdt_nodeIdField;

      foreach (var o in this.fdt_LanguageIdField)
      {
        var copy = new Fdt_LanguageId();
        o.CopyTo(copy);
        var len = destination.fdt_LanguageIdField.Length;
        System.Array.Resize(ref destination.fdt_LanguageIdField, len + 1);
        destination.fdt_LanguageIdField[len] = copy;
      }
    }
  }
}
