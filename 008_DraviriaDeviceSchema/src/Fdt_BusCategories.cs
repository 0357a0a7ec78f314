using System;
using System.Xml.Serialization;

namespace Draviria.DeviceSchema
{
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  public class Fdt_BusCategories
  {

    private Fdt_BusCategory[] fdt_BusCategoryField;

    private string fdt_nodeIdField;

    [System.Xml.Serialization.XmlElementAttribute("BusCategory", Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public Fdt_BusCategory[] BusCategory
    {
      get
      {
        return fdt_BusCategoryField;
      }
      set
      {
        fdt_BusCategoryField = value;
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

    public Fdt_BusCategories()
    {
      this.fdt_BusCategoryField = new Fdt_BusCategory[0];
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
            case "BusCategory":
              Fdt_BusCategory fdt_BusCategory;
              fdt_BusCategory = new Fdt_BusCategory();
              fdt_BusCategory.Deserialize(ref reader);
              System.Array.Resize(ref this.fdt_BusCategoryField, this.fdt_BusCategoryField.Length + 1);
              this.fdt_BusCategoryField[this.fdt_BusCategoryField.Length - 1] = fdt_BusCategory;
              break;
          }
        }

        if (reader.LocalName == "BusCategories"
          && reader.NodeType == System.Xml.XmlNodeType.EndElement
          && depth == reader.Depth)
          break;
      }
    }public void CopyTo(Fdt_BusCategories destination)
    {
      destination.fdt_nodeIdField = this.fdt_nodeIdField;

      foreach (var o in this.fdt_BusCategoryField)
      {
        var copy = new Fdt_BusCategory();
        o.CopyTo(copy);
        var len = destination.fdt_BusCategoryField.Length;
        System.Array.Resize(ref destination.fdt_BusCategoryField, len + 1);
        destination.fdt_BusCategoryField[len] = copy;
      }
    }
  }
}
