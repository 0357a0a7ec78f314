using System;
using System.Xml.Serialization;

namespace Draviria.DeviceSchema
{
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  public class Fdt_DtmDeviceType
  {

    private Fdt_VersionInformation[] fdt_VersionInformationField;

    private Fdt_SupportedLanguages[] fdt_SupportedLanguagesField;

    private Fdt_BusCategories[] fdt_BusCategoriesField;

    private Fdt_DeviceIcon[] fdt_DeviceIconField;

    private Fdt_DtmDocuments[] fdt_DtmDocumentsField;

    private Fdt_DeviceBitmap[] fdt_DeviceBitmapField;

    private Fdt_ClassificationIds[] fdt_ClassificationIdsField;

    private Fdt_DataSetFormats[] fdt_DataSetFormatsField;

    private object[] fdt_GroupInDtmDeviceType;

    private string fdt_nodeIdField;

    private int fdt_readAccessField;

    private bool fdt_readAccessFieldSpecified;

    private int fdt_writeAccessField;

    private bool fdt_writeAccessFieldSpecified;

    private uint fdt_manufacturerIdField;

    private bool fdt_manufacturerIdFieldSpecified;

    private uint fdt_deviceTypeIdField;

    private bool fdt_deviceTypeIdFieldSpecified;

    private string fdt_subDeviceTypeField;

    private string fdt_deviceTypeInformationField;

    private string fdt_deviceTypeInformationPathField;

    private string fdt_classificationIdField;

    private string fdt_dtmDevTypeIDField;

    private uint fdt_dtmDevTypeIDVersionField;

    private bool fdt_dtmDevTypeIDVersionFieldSpecified;

    [System.Xml.Serialization.XmlElementAttribute("VersionInformation", Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public Fdt_VersionInformation[] VersionInformation
    {
      get
      {
        return fdt_VersionInformationField;
      }
      set
      {
        fdt_VersionInformationField = value;
      }
    }

    [System.Xml.Serialization.XmlElementAttribute("SupportedLanguages", Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public Fdt_SupportedLanguages[] SupportedLanguages
    {
      get
      {
        return fdt_SupportedLanguagesField;
      }
      set
      {
        fdt_SupportedLanguagesField = value;
      }
    }

    [System.Xml.Serialization.XmlElementAttribute("BusCategories", Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public Fdt_BusCategories[] BusCategories
    {
      get
      {
        return fdt_BusCategoriesField;
      }
      set
      {
        fdt_BusCategoriesField = value;
      }
    }

    [System.Xml.Serialization.XmlElementAttribute("DeviceIcon", Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public Fdt_DeviceIcon[] DeviceIcon
    {
      get
      {
        return fdt_DeviceIconField;
      }
      set
      {
        fdt_DeviceIconField = value;
      }
    }

    [System.Xml.Serialization.XmlElementAttribute("DtmDocuments", Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public Fdt_DtmDocuments[] DtmDocuments
    {
      get
      {
        return fdt_DtmDocumentsField;
      }
      set
      {
        fdt_DtmDocumentsField = value;
      }
    }

    [System.Xml.Serialization.XmlElementAttribute("DeviceBitmap", Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public Fdt_DeviceBitmap[] DeviceBitmap
    {
      get
      {
        return fdt_DeviceBitmapField;
      }
      set
      {
        fdt_DeviceBitmapField = value;
      }
    }

    [System.Xml.Serialization.XmlElementAttribute("ClassificationIds", Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public Fdt_ClassificationIds[] ClassificationIds
    {
      get
      {
        return fdt_ClassificationIdsField;
      }
      set
      {
        fdt_ClassificationIdsField = value;
      }
    }

    [System.Xml.Serialization.XmlElementAttribute("DataSetFormats", Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public Fdt_DataSetFormats[] DataSetFormats
    {
      get
      {
        return fdt_DataSetFormatsField;
      }
      set
      {
        fdt_DataSetFormatsField = value;
      }
    }

    [System.Xml.Serialization.XmlElementAttribute("DeviceTypeVariants", typeof(Fdt_DeviceTypeVariants), Namespace = "x-schema:FDTDataTypesSchema.xml")]
    [System.Xml.Serialization.XmlElementAttribute("DeviceTypeVariant", typeof(Fdt_DeviceTypeVariant), Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public object[] GroupInDtmDeviceType
    {
      get
      {
        return fdt_GroupInDtmDeviceType;
      }
      set
      {
        fdt_GroupInDtmDeviceType = value;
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

    [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public int readAccess
    {
      get
      {
        return fdt_readAccessField;
      }
      set
      {
        fdt_readAccessField = value;
      }
    }

    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool readAccessSpecified
    {
      get
      {
        return fdt_readAccessFieldSpecified;
      }
      set
      {
        fdt_readAccessFieldSpecified = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public int writeAccess
    {
      get
      {
        return fdt_writeAccessField;
      }
      set
      {
        fdt_writeAccessField = value;
      }
    }

    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool writeAccessSpecified
    {
      get
      {
        return fdt_writeAccessFieldSpecified;
      }
      set
      {
        fdt_writeAccessFieldSpecified = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public uint manufacturerId
    {
      get
      {
        return fdt_manufacturerIdField;
      }
      set
      {
        fdt_manufacturerIdField = value;
      }
    }

    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool manufacturerIdSpecified
    {
      get
      {
        return fdt_manufacturerIdFieldSpecified;
      }
      set
      {
        fdt_manufacturerIdFieldSpecified = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public uint deviceTypeId
    {
      get
      {
        return fdt_deviceTypeIdField;
      }
      set
      {
        fdt_deviceTypeIdField = value;
      }
    }

    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool deviceTypeIdSpecified
    {
      get
      {
        return fdt_deviceTypeIdFieldSpecified;
      }
      set
      {
        fdt_deviceTypeIdFieldSpecified = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public string subDeviceType
    {
      get
      {
        return fdt_subDeviceTypeField;
      }
      set
      {
        fdt_subDeviceTypeField = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public string deviceTypeInformation
    {
      get
      {
        return fdt_deviceTypeInformationField;
      }
      set
      {
        fdt_deviceTypeInformationField = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public string deviceTypeInformationPath
    {
      get
      {
        return fdt_deviceTypeInformationPathField;
      }
      set
      {
        fdt_deviceTypeInformationPathField = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public string classificationId
    {
      get
      {
        return fdt_classificationIdField;
      }
      set
      {
        fdt_classificationIdField = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public string dtmDevTypeID
    {
      get
      {
        return fdt_dtmDevTypeIDField;
      }
      set
      {
        fdt_dtmDevTypeIDField = value;
      }
    }

    [System.Xml.Serialization.XmlAttributeAttribute(Namespace = "x-schema:FDTDataTypesSchema.xml")]
    public uint dtmDevTypeIDVersion
    {
      get
      {
        return fdt_dtmDevTypeIDVersionField;
      }
      set
      {
        fdt_dtmDevTypeIDVersionField = value;
      }
    }

    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool dtmDevTypeIDVersionSpecified
    {
      get
      {
        return fdt_dtmDevTypeIDVersionFieldSpecified;
      }
      set
      {
        fdt_dtmDevTypeIDVersionFieldSpecified = value;
      }
    }

    public Fdt_DtmDeviceType()
    {
      this.fdt_VersionInformationField = new Fdt_VersionInformation[0];
      this.fdt_SupportedLanguagesField = new Fdt_SupportedLanguages[0];
      this.fdt_BusCategoriesField = new Fdt_BusCategories[0];
      this.fdt_DeviceIconField = new Fdt_DeviceIcon[0];
      this.fdt_DtmDocumentsField = new Fdt_DtmDocuments[0];
      this.fdt_DeviceBitmapField = new Fdt_DeviceBitmap[0];
      this.fdt_ClassificationIdsField = new Fdt_ClassificationIds[0];
      this.fdt_DataSetFormatsField = new Fdt_DataSetFormats[0];
      this.fdt_GroupInDtmDeviceType = new object[0];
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
            case "readAccess":
              if (reader.Value != string.Empty)
              {
                this.fdt_readAccessField = reader.ReadContentAsInt();
                this.fdt_readAccessFieldSpecified = true;
              }
              break;
            case "writeAccess":
              if (reader.Value != string.Empty)
              {
                this.fdt_writeAccessField = reader.ReadContentAsInt();
                this.fdt_writeAccessFieldSpecified = true;
              }
              break;
            case "manufacturerId":
              if (reader.Value != string.Empty)
              {
                this.fdt_manufacturerIdField = (uint)reader.ReadContentAsLong();
                this.fdt_manufacturerIdFieldSpecified = true;
              }
              break;
            case "deviceTypeId":
              if (reader.Value != string.Empty)
              {
                this.fdt_deviceTypeIdField = (uint)reader.ReadContentAsLong();
                this.fdt_deviceTypeIdFieldSpecified = true;
              }
              break;
            case "subDeviceType":
              this.fdt_subDeviceTypeField = reader.Value;
              break;
            case "deviceTypeInformation":
              this.fdt_deviceTypeInformationField = reader.Value;
              break;
            case "deviceTypeInformationPath":
              this.fdt_deviceTypeInformationPathField = reader.Value;
              break;
            case "classificationId":
              this.fdt_classificationIdField = reader.Value;
              break;
            case "dtmDevTypeID":
              this.fdt_dtmDevTypeIDField = reader.Value;
              break;
            case "dtmDevTypeIDVersion":
              if (reader.Value != string.Empty)
              {
                this.fdt_dtmDevTypeIDVersionField = (uint)reader.ReadContentAsLong();
                this.fdt_dtmDevTypeIDVersionFieldSpecified = true;
              }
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
            case "VersionInformation":
              Fdt_VersionInformation fdt_VersionInformation;
              fdt_VersionInformation = new Fdt_VersionInformation();
              fdt_VersionInformation.Deserialize(ref reader);
              System.Array.Resize(ref this.fdt_VersionInformationField, this.fdt_VersionInformationField.Length + 1);
              this.fdt_VersionInformationField[this.fdt_VersionInformationField.Length - 1] = fdt_VersionInformation;
              break;
            case "SupportedLanguages":
              Fdt_SupportedLanguages fdt_SupportedLanguages;
              fdt_SupportedLanguages = new Fdt_SupportedLanguages();
              fdt_SupportedLanguages.Deserialize(ref reader);
              System.Array.Resize(ref this.fdt_SupportedLanguagesField, this.fdt_SupportedLanguagesField.Length + 1);
              this.fdt_SupportedLanguagesField[this.fdt_SupportedLanguagesField.Length - 1] = fdt_SupportedLanguages;
              break;
            case "BusCategories":
              Fdt_BusCategories fdt_BusCategories;
              fdt_BusCategories = new Fdt_BusCategories();
              fdt_BusCategories.Deserialize(ref reader);
              System.Array.Resize(ref this.fdt_BusCategoriesField, this.fdt_BusCategoriesField.Length + 1);
              this.fdt_BusCategoriesField[this.fdt_BusCategoriesField.Length - 1] = fdt_BusCategories;
              break;
            case "DeviceIcon":
              Fdt_DeviceIcon fdt_DeviceIcon;
              fdt_DeviceIcon = new Fdt_DeviceIcon();
              fdt_DeviceIcon.Deserialize(ref reader);
              System.Array.Resize(ref this.fdt_DeviceIconField, this.fdt_DeviceIconField.Length + 1);
              this.fdt_DeviceIconField[this.fdt_DeviceIconField.Length - 1] = fdt_DeviceIcon;
              break;
            case "DtmDocuments":
              Fdt_DtmDocuments fdt_DtmDocuments;
              fdt_DtmDocuments = new Fdt_DtmDocuments();
              fdt_DtmDocuments.Deserialize(ref reader);
              System.Array.Resize(ref this.fdt_DtmDocumentsField, this.fdt_DtmDocumentsField.Length + 1);
              this.fdt_DtmDocumentsField[this.fdt_DtmDocumentsField.Length - 1] = fdt_DtmDocuments;
              break;
            case "DeviceBitmap":
              Fdt_DeviceBitmap fdt_DeviceBitmap;
              fdt_DeviceBitmap = new Fdt_DeviceBitmap();
              fdt_DeviceBitmap.Deserialize(ref reader);
              System.Array.Resize(ref this.fdt_DeviceBitmapField, this.fdt_DeviceBitmapField.Length + 1);
              this.fdt_DeviceBitmapField[this.fdt_DeviceBitmapField.Length - 1] = fdt_DeviceBitmap;
              break;
            case "ClassificationIds":
              Fdt_ClassificationIds fdt_ClassificationIds;
              fdt_ClassificationIds = new Fdt_ClassificationIds();
              fdt_ClassificationIds.Deserialize(ref reader);
              System.Array.Resize(ref this.fdt_ClassificationIdsField, this.fdt_ClassificationIdsField.Length + 1);
              this.fdt_ClassificationIdsField[this.fdt_ClassificationIdsField.Length - 1] = fdt_ClassificationIds;
              break;
            case "DataSetFormats":
              Fdt_DataSetFormats fdt_DataSetFormats;
              fdt_DataSetFormats = new Fdt_DataSetFormats();
              fdt_DataSetFormats.Deserialize(ref reader);
              System.Array.Resize(ref this.fdt_DataSetFormatsField, this.fdt_DataSetFormatsField.Length + 1);
              this.fdt_DataSetFormatsField[this.fdt_DataSetFormatsField.Length - 1] = fdt_DataSetFormats;
              break;
            case "DeviceTypeVariants":
              Fdt_DeviceTypeVariants fdt_DeviceTypeVariants;
              fdt_DeviceTypeVariants = new Fdt_DeviceTypeVariants();
              fdt_DeviceTypeVariants.Deserialize(ref reader);
              System.Array.Resize(ref this.fdt_GroupInDtmDeviceType, this.fdt_GroupInDtmDeviceType.Length + 1);
              this.fdt_GroupInDtmDeviceType[this.fdt_GroupInDtmDeviceType.Length - 1] = fdt_DeviceTypeVariants;
              break;
            case "DeviceTypeVariant":
              Fdt_DeviceTypeVariant fdt_DeviceTypeVariant;
              fdt_DeviceTypeVariant = new Fdt_DeviceTypeVariant();
              fdt_DeviceTypeVariant.Deserialize(ref reader);
              System.Array.Resize(ref this.fdt_GroupInDtmDeviceType, this.fdt_GroupInDtmDeviceType.Length + 1);
              this.fdt_GroupInDtmDeviceType[this.fdt_GroupInDtmDeviceType.Length - 1] = fdt_DeviceTypeVariant;
              break;
          }
        }

        if (reader.LocalName == "DtmDeviceType"
          && reader.NodeType == System.Xml.XmlNodeType.EndElement
          && depth == reader.Depth)
          break;
      }
    }public void CopyTo(Fdt_DtmDeviceType destination)
    {
      destination.fdt_nodeIdField = this.fdt_nodeIdField;
      destination.fdt_readAccessField = this.fdt_readAccessField;
      destination.fdt_readAccessFieldSpecified = this.fdt_readAccessFieldSpecified;
      destination.fdt_writeAccessField = this.fdt_writeAccessField;
      destination.fdt_writeAccessFieldSpecified = this.fdt_writeAccessFieldSpecified;
      destination.fdt_manufacturerIdField = this.fdt_manufacturerIdField;
      destination.fdt_manufacturerIdFieldSpecified = this.fdt_manufacturerIdFieldSpecified;
      destination.fdt_deviceTypeIdField = this.fdt_deviceTypeIdField;
      destination.fdt_deviceTypeIdFieldSpecified = this.fdt_deviceTypeIdFieldSpecified;
      destination.fdt_subDeviceTypeField = this.fdt_subDeviceTypeField;
      destination.fdt_deviceTypeInformationField = this.fdt_deviceTypeInformationField;
      destination.fdt_deviceTypeInformationPathField = this.fdt_deviceTypeInformationPathField;
      destination.fdt_classificationIdField = this.fdt_classificationIdField;
      destination.fdt_dtmDevTypeIDField = this.fdt_dtmDevTypeIDField;
      destination.fdt_dtmDevTypeIDVersionField = this.fdt_dtmDevTypeIDVersionField;
      destination.fdt_dtmDevTypeIDVersionFieldSpecified = this.fdt_dtmDevTypeIDVersionFieldSpecified;

      foreach (var o in this.fdt_VersionInformationField)
      {
        var copy = new Fdt_VersionInformation();
        o.CopyTo(copy);
        var len = destination.fdt_VersionInformationField.Length;
        System.Array.Resize(ref destination.fdt_VersionInformationField, len + 1);
        destination.fdt_VersionInformationField[len] = copy;
      }
      foreach (var o in this.fdt_SupportedLanguagesField)
      {
        var copy = new Fdt_SupportedLanguages();
        o.CopyTo(copy);
        var len = destination.fdt_SupportedLanguagesField.Length;
        System.Array.Resize(ref destination.fdt_SupportedLanguagesField, len + 1);
        destination.fdt_SupportedLanguagesField[len] = copy;
      }
      foreach (var o in this.fdt_BusCategoriesField)
      {
        var copy = new Fdt_BusCategories();
        o.CopyTo(copy);
        var len = destination.fdt_BusCategoriesField.Length;
        System.Array.Resize(ref destination.fdt_BusCategoriesField, len + 1);
        destination.fdt_BusCategoriesField[len] = copy;
      }
      foreach (var o in this.fdt_DeviceIconField)
      {
        var copy = new Fdt_DeviceIcon();
        o.CopyTo(copy);
        var len = destination.fdt_DeviceIconField.Length;
        System.Array.Resize(ref destination.fdt_DeviceIconField, len + 1);
        destination.fdt_DeviceIconField[len] = copy;
      }
      foreach (var o in this.fdt_DtmDocumentsField)
      {
        var copy = new Fdt_DtmDocuments();
        o.CopyTo(copy);
        var len = destination.fdt_DtmDocumentsField.Length;
        System.Array.Resize(ref destination.fdt_DtmDocumentsField, len + 1);
        destination.fdt_DtmDocumentsField[len] = copy;
      }
      foreach (var o in this.fdt_DeviceBitmapField)
      {
        var copy = new Fdt_DeviceBitmap();
        o.CopyTo(copy);
        var len = destination.fdt_DeviceBitmapField.Length;
        System.Array.Resize(ref destination.fdt_DeviceBitmapField, len + 1);
        destination.fdt_DeviceBitmapField[len] = copy;
      }
      foreach (var o in this.fdt_ClassificationIdsField)
      {
        var copy = new Fdt_ClassificationIds();
        o.CopyTo(copy);
        var len = destination.fdt_ClassificationIdsField.Length;
        System.Array.Resize(ref destination.fdt_ClassificationIdsField, len + 1);
        destination.fdt_ClassificationIdsField[len] = copy;
      }
      foreach (var o in this.fdt_DataSetFormatsField)
      {
        var copy = new Fdt_DataSetFormats();
        o.CopyTo(copy);
        var len = destination.fdt_DataSetFormatsField.Length;
        System.Array.Resize(ref destination.fdt_DataSetFormatsField, len + 1);
        destination.fdt_DataSetFormatsField[len] = copy;
      }
      foreach (object o in this.fdt_GroupInDtmDeviceType)
      {
        object copy = null;
        if (o is Fdt_DeviceTypeVariants)
        {
          copy = new Fdt_DeviceTypeVariants();
          ((Fdt_DeviceTypeVariants)o).CopyTo((Fdt_DeviceTypeVariants)copy);
        }
        if (o is Fdt_DeviceTypeVariant)
        {
          copy = new Fdt_DeviceTypeVariant();
          ((Fdt_DeviceTypeVariant)o).CopyTo((Fdt_DeviceTypeVariant)copy);
        }
        var len = destination.fdt_GroupInDtmDeviceType.Length;
        System.Array.Resize(ref destination.fdt_GroupInDtmDeviceType, len + 1);
        destination.fdt_GroupInDtmDeviceType[len] = copy;
      }
    }
  }
}
