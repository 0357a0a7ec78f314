using System;
using System.Xml.Serialization;
using System.ComponentModel;
using System.CodeDom.Compiler;
using System.Xml;


namespace Draviria.DeviceSchema
{
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.ComponentModel.DesignerCategoryAttribute("code")]
[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
public class Fdt_BusCategory {
    
    private Fdt_CommunicationTypeEntry[] fdt_CommunicationTypeEntryField;
    
    private Fdt_PhysicalLayer[] fdt_PhysicalLayerField;
    
    private string fdt_nodeIdField;
    
    private string fdt_busCategoryField;
    
    private string fdt_busCategoryNameField;

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("CommunicationTypeEntry", Namespace="x-schema:FDTDataTypesSchema.xml")]
    public Fdt_CommunicationTypeEntry[] CommunicationTypeEntry {
        get {
            return this.fdt_CommunicationTypeEntryField;
        }
        set {
            this.fdt_CommunicationTypeEntryField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("PhysicalLayer", Namespace="x-schema:FDTDataTypesSchema.xml")]
    public Fdt_PhysicalLayer[] PhysicalLayer {
        get {
            return this.fdt_PhysicalLayerField;
        }
        set {
            this.fdt_PhysicalLayerField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string nodeId {
        get {
            return this.fdt_nodeIdField;
        }
        set {
            this.fdt_nodeIdField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string busCategory {
        get {
            return this.fdt_busCategoryField;
        }
        set {
            this.fdt_busCategoryField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string busCategoryName {
        get {
            return this.fdt_busCategoryNameField;
        }
        set {
            this.fdt_busCategoryNameField = value;
        }
    }

    public Fdt_BusCategory() {
        this.fdt_CommunicationTypeEntryField = new Fdt_CommunicationTypeEntry[0];
        this.fdt_PhysicalLayerField = new Fdt_PhysicalLayer[0];
    }

    internal void Deserialize(ref XmlNodeReader reader) {
        #pragma warning disable 219 // variable assigned but not used
        bool emptyElement = reader.IsEmptyElement;
        #pragma warning restore 219 // variable assigned but not used
        #pragma warning disable 219 // variable assigned but not used
        int startDepth = reader.Depth;
        #pragma warning restore 219 // variable assigned but not used
        while (reader.MoveToNextAttribute()) {
            if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                switch (reader.LocalName) {
                    case "nodeId":
                        this.fdt_nodeIdField = reader.Value;
                        break;
                    case "busCategory":
                        this.fdt_busCategoryField = reader.Value.ToLowerInvariant();
                        break;
                    case "busCategoryName":
                        this.fdt_busCategoryNameField = reader.Value;
                        break;
                }
            }
        }
        while ((emptyElement == false) && reader.Read()) {
            if (reader.NodeType == System.Xml.XmlNodeType.Element) {
                switch (reader.LocalName) {
                    case "CommunicationTypeEntry":
                        Fdt_CommunicationTypeEntry fdt_CommunicationTypeEntry = new Fdt_CommunicationTypeEntry();
                        fdt_CommunicationTypeEntry.Deserialize(ref reader);
                        Array.Resize(ref this.fdt_CommunicationTypeEntryField, this.fdt_CommunicationTypeEntryField.Length + 1);
                        this.fdt_CommunicationTypeEntryField[this.fdt_CommunicationTypeEntryField.Length - 1] = fdt_CommunicationTypeEntry;
                        break;
                    case "PhysicalLayer":
                        Fdt_PhysicalLayer fdt_PhysicalLayer = new Fdt_PhysicalLayer();
                        fdt_PhysicalLayer.Deserialize(ref reader);
                        Array.Resize(ref this.fdt_PhysicalLayerField, this.fdt_PhysicalLayerField.Length + 1);
                        this.fdt_PhysicalLayerField[this.fdt_PhysicalLayerField.Length - 1] = fdt_PhysicalLayer;
                        break;
                }
            }
            if (reader.LocalName == "BusCategory" && reader.NodeType == System.Xml.XmlNodeType.EndElement) {
                if(startDepth == reader.Depth) { return; }
            }
        }
    }
    
    public void CopyTo(Fdt_BusCategory destination) {
        destination.fdt_nodeIdField = this.fdt_nodeIdField;
        destination.fdt_busCategoryField = this.fdt_busCategoryField;
        destination.fdt_busCategoryNameField = this.fdt_busCategoryNameField;
        foreach (Fdt_CommunicationTypeEntry instance in this.fdt_CommunicationTypeEntryField) {
            Fdt_CommunicationTypeEntry tempCommunicationTypeEntry = new Fdt_CommunicationTypeEntry();
            instance.CopyTo(tempCommunicationTypeEntry);
            int length = destination.fdt_CommunicationTypeEntryField.Length;
            Array.Resize(ref destination.fdt_CommunicationTypeEntryField, length + 1);
            destination.fdt_CommunicationTypeEntryField[length] = tempCommunicationTypeEntry;
        }
        foreach (Fdt_PhysicalLayer instance in this.fdt_PhysicalLayerField) {
            Fdt_PhysicalLayer tempPhysicalLayer = new Fdt_PhysicalLayer();
            instance.CopyTo(tempPhysicalLayer);
            int length = destination.fdt_PhysicalLayerField.Length;
            Array.Resize(ref destination.fdt_PhysicalLayerField, length + 1);
            destination.fdt_PhysicalLayerField[length] = tempPhysicalLayer;
        }
    }
}

/// <remarks/>
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.ComponentModel.DesignerCategoryAttribute("code")]
[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
public class Fdt_CommunicationTypeEntry {
    
    private string fdt_nodeIdField;
    
    private string fdt_communicationTypeField;

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string nodeId {
        get {
            return this.fdt_nodeIdField;
        }
        set {
            this.fdt_nodeIdField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string communicationType {
        get {
            return this.fdt_communicationTypeField;
        }
        set {
            this.fdt_communicationTypeField = value;
        }
    }

    internal void Deserialize(ref XmlNodeReader reader) {
        #pragma warning disable 219 // variable assigned but not used
        bool emptyElement = reader.IsEmptyElement;
        #pragma warning restore 219 // variable assigned but not used
        #pragma warning disable 219 // variable assigned but not used
        int startDepth = reader.Depth;
        #pragma warning restore 219 // variable assigned but not used
        while (reader.MoveToNextAttribute()) {
            if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                switch (reader.LocalName) {
                    case "nodeId":
                        this.fdt_nodeIdField = reader.Value;
                        break;
                    case "communicationType":
                        this.fdt_communicationTypeField = reader.Value;
                        break;
                }
            }
        }
    }
    
    public void CopyTo(Fdt_CommunicationTypeEntry destination) {
        destination.fdt_nodeIdField = this.fdt_nodeIdField;
        destination.fdt_communicationTypeField = this.fdt_communicationTypeField;
    }
}

/// <remarks/>
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.ComponentModel.DesignerCategoryAttribute("code")]
[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
public class Fdt_PhysicalLayer {
    
    private string fdt_physicalLayerField;
    
    private string fdt_physicalLayerNameField;

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string physicalLayer {
        get {
            return this.fdt_physicalLayerField;
        }
        set {
            this.fdt_physicalLayerField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string physicalLayerName {
        get {
            return this.fdt_physicalLayerNameField;
        }
        set {
            this.fdt_physicalLayerNameField = value;
        }
    }

    internal void Deserialize(ref XmlNodeReader reader) {
        #pragma warning disable 219 // variable assigned but not used
        bool emptyElement = reader.IsEmptyElement;
        #pragma warning restore 219 // variable assigned but not used
        #pragma warning disable 219 // variable assigned but not used
        int startDepth = reader.Depth;
        #pragma warning restore 219 // variable assigned but not used
        while (reader.MoveToNextAttribute()) {
            if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                switch (reader.LocalName) {
                    case "physicalLayer":
                        this.fdt_physicalLayerField = reader.Value.ToLowerInvariant();
                        break;
                    case "physicalLayerName":
                        this.fdt_physicalLayerNameField = reader.Value;
                        break;
                }
            }
        }
    }
    
    public void CopyTo(Fdt_PhysicalLayer destination) {
        destination.fdt_physicalLayerField = this.fdt_physicalLayerField;
        destination.fdt_physicalLayerNameField = this.fdt_physicalLayerNameField;
    }
}

/// <remarks/>
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.ComponentModel.DesignerCategoryAttribute("code")]
[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
public class Fdt_DeviceIcon {
    
    private string fdt_nodeIdField;
    
    private string fdt_deviceGraphicStateField;
    
    private string fdt_pathField;

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string nodeId {
        get {
            return this.fdt_nodeIdField;
        }
        set {
            this.fdt_nodeIdField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string deviceGraphicState {
        get {
            return this.fdt_deviceGraphicStateField;
        }
        set {
            this.fdt_deviceGraphicStateField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string path {
        get {
            return this.fdt_pathField;
        }
        set {
            this.fdt_pathField = value;
        }
    }

    internal void Deserialize(ref XmlNodeReader reader) {
        #pragma warning disable 219 // variable assigned but not used
        bool emptyElement = reader.IsEmptyElement;
        #pragma warning restore 219 // variable assigned but not used
        #pragma warning disable 219 // variable assigned but not used
        int startDepth = reader.Depth;
        #pragma warning restore 219 // variable assigned but not used
        while (reader.MoveToNextAttribute()) {
            if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                switch (reader.LocalName) {
                    case "nodeId":
                        this.fdt_nodeIdField = reader.Value;
                        break;
                    case "deviceGraphicState":
                        this.fdt_deviceGraphicStateField = reader.Value;
                        break;
                    case "path":
                        this.fdt_pathField = reader.Value;
                        break;
                }
            }
        }
    }
    
    public void CopyTo(Fdt_DeviceIcon destination) {
        destination.fdt_nodeIdField = this.fdt_nodeIdField;
        destination.fdt_deviceGraphicStateField = this.fdt_deviceGraphicStateField;
        destination.fdt_pathField = this.fdt_pathField;
    }
}

/// <remarks/>
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.ComponentModel.DesignerCategoryAttribute("code")]
[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
public class Fdt_DtmDocuments {
    
    private Fdt_DtmDocument[] fdt_GroupInDtmDocuments;
    
    private string fdt_nodeIdField;
    
    public Fdt_DtmDocuments() {
        this.fdt_GroupInDtmDocuments = new Fdt_DtmDocument[0];
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("DtmDocument", Namespace="x-schema:FDTDataTypesSchema.xml")]
    public Fdt_DtmDocument[] GroupInDtmDocuments {
        get {
            return this.fdt_GroupInDtmDocuments;
        }
        set {
            this.fdt_GroupInDtmDocuments = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string nodeId {
        get {
            return this.fdt_nodeIdField;
        }
        set {
            this.fdt_nodeIdField = value;
        }
    }

    internal void Deserialize(ref XmlNodeReader reader) {
        #pragma warning disable 219 // variable assigned but not used
        bool emptyElement = reader.IsEmptyElement;
        #pragma warning restore 219 // variable assigned but not used
        #pragma warning disable 219 // variable assigned but not used
        int startDepth = reader.Depth;
        #pragma warning restore 219 // variable assigned but not used
        while (reader.MoveToNextAttribute()) {
            if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "nodeId": this.fdt_nodeIdField = reader.Value; break;
                    }
            }
        }
        while ((emptyElement == false) && reader.Read()) {
            if (reader.NodeType == System.Xml.XmlNodeType.Element) {
                switch (reader.LocalName) {
                        case "DtmDocument":
                            Fdt_DtmDocument fdt_CommunicationTypeEntry = new Fdt_DtmDocument();
                            fdt_CommunicationTypeEntry.Deserialize(ref reader);
                            Array.Resize(ref this.fdt_GroupInDtmDocuments, this.fdt_GroupInDtmDocuments.Length + 1);
                            this.fdt_GroupInDtmDocuments[this.fdt_GroupInDtmDocuments.Length - 1] = fdt_CommunicationTypeEntry;
                            break;
                }
            }
            if (reader.LocalName == "DtmDocuments" && reader.NodeType == System.Xml.XmlNodeType.EndElement) {
                if(startDepth == reader.Depth) { return; }
            }
        }
    }
    
    public void CopyTo(Fdt_DtmDocuments destination) {
        destination.fdt_nodeIdField = this.fdt_nodeIdField;
        foreach (Fdt_DtmDocument instance in this.fdt_GroupInDtmDocuments) {
            Fdt_DtmDocument tempCommunicationTypeEntry = new Fdt_DtmDocument();
            instance.CopyTo(tempCommunicationTypeEntry);
            int length = destination.fdt_GroupInDtmDocuments.Length;
            Array.Resize(ref destination.fdt_GroupInDtmDocuments, length + 1);
            destination.fdt_GroupInDtmDocuments[length] = tempCommunicationTypeEntry;
        }
    }
}

/// <remarks/>
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.ComponentModel.DesignerCategoryAttribute("code")]
[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
public class Fdt_DeviceBitmap {
    
    private string fdt_nodeIdField;
    
    private string fdt_deviceGraphicStateField;
    
    private string fdt_pathField;

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string nodeId {
        get {
            return this.fdt_nodeIdField;
        }
        set {
            this.fdt_nodeIdField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string deviceGraphicState {
        get {
            return this.fdt_deviceGraphicStateField;
        }
        set {
            this.fdt_deviceGraphicStateField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string path {
        get {
            return this.fdt_pathField;
        }
        set {
            this.fdt_pathField = value;
        }
    }

    internal void Deserialize(ref XmlNodeReader reader) {
        #pragma warning disable 219 // variable assigned but not used
        bool emptyElement = reader.IsEmptyElement;
        #pragma warning restore 219 // variable assigned but not used
        #pragma warning disable 219 // variable assigned but not used
        int startDepth = reader.Depth;
        #pragma warning restore 219 // variable assigned but not used
        while (reader.MoveToNextAttribute()) {
            if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                switch (reader.LocalName) {
                    case "nodeId":
                        this.fdt_nodeIdField = reader.Value;
                        break;
                    case "deviceGraphicState":
                        this.fdt_deviceGraphicStateField = reader.Value;
                        break;
                    case "path":
                        this.fdt_pathField = reader.Value;
                        break;
                }
            }
        }
    }
    
    public void CopyTo(Fdt_DeviceBitmap destination) {
        destination.fdt_nodeIdField = this.fdt_nodeIdField;
        destination.fdt_deviceGraphicStateField = this.fdt_deviceGraphicStateField;
        destination.fdt_pathField = this.fdt_pathField;
    }
}

/// <remarks/>
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.ComponentModel.DesignerCategoryAttribute("code")]
[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
public class Fdt_ClassificationIds {
    
    private Fdt_ClassificationId[] fdt_ClassificationIdField;
    
    private string fdt_nodeIdField;
    
    private string fdt_classificationDomainIdField;
    
    public Fdt_ClassificationIds() {
        this.fdt_ClassificationIdField = new Fdt_ClassificationId[0];
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("ClassificationId", Namespace="x-schema:FDTDataTypesSchema.xml")]
    public Fdt_ClassificationId[] ClassificationId {
        get {
            return this.fdt_ClassificationIdField;
        }
        set {
            this.fdt_ClassificationIdField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string nodeId {
        get {
            return this.fdt_nodeIdField;
        }
        set {
            this.fdt_nodeIdField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string classificationDomainId {
        get {
            return this.fdt_classificationDomainIdField;
        }
        set {
            this.fdt_classificationDomainIdField = value;
        }
    }

    internal void Deserialize(ref XmlNodeReader reader) {
        #pragma warning disable 219 // variable assigned but not used
        bool emptyElement = reader.IsEmptyElement;
        #pragma warning restore 219 // variable assigned but not used
        #pragma warning disable 219 // variable assigned but not used
        int startDepth = reader.Depth;
        #pragma warning restore 219 // variable assigned but not used
        while (reader.MoveToNextAttribute()) {
            if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "nodeId": this.fdt_nodeIdField = reader.Value; break;
                        case "classificationDomainId": this.fdt_classificationDomainIdField = reader.Value; break;
                    }
            }
        }
        while ((emptyElement == false) && reader.Read()) {
            if (reader.NodeType == System.Xml.XmlNodeType.Element) {
                switch (reader.LocalName) {
                        case "ClassificationId":
                            Fdt_ClassificationId fdt_ParameterDataTypesEntry = new Fdt_ClassificationId();
                            fdt_ParameterDataTypesEntry.Deserialize(ref reader);
                            Array.Resize(ref this.fdt_ClassificationIdField, this.fdt_ClassificationIdField.Length + 1);
                            this.fdt_ClassificationIdField[this.fdt_ClassificationIdField.Length - 1] = fdt_ParameterDataTypesEntry;
                            break;
                }
            }
            if (reader.LocalName == "ClassificationIds" && reader.NodeType == System.Xml.XmlNodeType.EndElement) {
                if(startDepth == reader.Depth) { return; }
            }
        }
    }
    
    public void CopyTo(Fdt_ClassificationIds destination) {
        destination.fdt_nodeIdField = this.fdt_nodeIdField;
        destination.fdt_classificationDomainIdField = this.fdt_classificationDomainIdField;
        foreach (Fdt_ClassificationId instance in this.fdt_ClassificationIdField) {
            Fdt_ClassificationId tempFdt_ParameterDataTypesEntry = new Fdt_ClassificationId();
            instance.CopyTo(tempFdt_ParameterDataTypesEntry);
            int length = destination.fdt_ClassificationIdField.Length;
            Array.Resize(ref destination.fdt_ClassificationIdField, length + 1);
            destination.fdt_ClassificationIdField[length] = tempFdt_ParameterDataTypesEntry;
        }
    }
}

/// <remarks/>
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.ComponentModel.DesignerCategoryAttribute("code")]
[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
public class Fdt_ClassificationId {
    
    private string fdt_nodeIdField;
    
    private string fdt_classificationIdField;

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string nodeId {
        get {
            return this.fdt_nodeIdField;
        }
        set {
            this.fdt_nodeIdField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string classificationId {
        get {
            return this.fdt_classificationIdField;
        }
        set {
            this.fdt_classificationIdField = value;
        }
    }

    internal void Deserialize(ref XmlNodeReader reader) {
        #pragma warning disable 219 // variable assigned but not used
        bool emptyElement = reader.IsEmptyElement;
        #pragma warning restore 219 // variable assigned but not used
        #pragma warning disable 219 // variable assigned but not used
        int startDepth = reader.Depth;
        #pragma warning restore 219 // variable assigned but not used
        while (reader.MoveToNextAttribute()) {
            if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "nodeId": this.fdt_nodeIdField = reader.Value; break;
                        case "classificationId": this.fdt_classificationIdField = reader.Value; break;
                    }
            }
        }
    }
    
    public void CopyTo(Fdt_ClassificationId destination) {
        destination.fdt_nodeIdField = this.fdt_nodeIdField;
        destination.fdt_classificationIdField = this.fdt_classificationIdField;
    }
}


/// <remarks/>
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.ComponentModel.DesignerCategoryAttribute("code")]
[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
public class Fdt_DataSetFormats {
    
    private Fdt_Current[] fdt_CurrentField;
    
    private Fdt_Supported[] fdt_SupportedField;
    
    private string fdt_nodeIdField;

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("Current", Namespace="x-schema:FDTDataTypesSchema.xml")]
    public Fdt_Current[] Current {
        get {
            return this.fdt_CurrentField;
        }
        set {
            this.fdt_CurrentField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("Supported", Namespace="x-schema:FDTDataTypesSchema.xml")]
    public Fdt_Supported[] Supported {
        get {
            return this.fdt_SupportedField;
        }
        set {
            this.fdt_SupportedField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string nodeId {
        get {
            return this.fdt_nodeIdField;
        }
        set {
            this.fdt_nodeIdField = value;
        }
    }
    
    public Fdt_DataSetFormats() {
        this.fdt_CurrentField = new Fdt_Current[0];
        this.fdt_SupportedField = new Fdt_Supported[0];
    }

    internal void Deserialize(ref XmlNodeReader reader) {
        #pragma warning disable 219 // variable assigned but not used
        bool emptyElement = reader.IsEmptyElement;
        #pragma warning restore 219 // variable assigned but not used
        #pragma warning disable 219 // variable assigned but not used
        int startDepth = reader.Depth;
        #pragma warning restore 219 // variable assigned but not used
        while (reader.MoveToNextAttribute()) {
            if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "nodeId": this.fdt_nodeIdField = reader.Value; break;
                    }
            }
        }
        while ((emptyElement == false) && reader.Read()) {
            if (reader.NodeType == System.Xml.XmlNodeType.Element) {
                switch (reader.LocalName) {
                        case "Current":
                            Fdt_Current fdt_ParameterDataTypesEntry = new Fdt_Current();
                            fdt_ParameterDataTypesEntry.Deserialize(ref reader);
                            Array.Resize(ref this.fdt_CurrentField, this.fdt_CurrentField.Length + 1);
                            this.fdt_CurrentField[this.fdt_CurrentField.Length - 1] = fdt_ParameterDataTypesEntry;
                            break;
                        case "Supported":
                            Fdt_Supported fdt_ParameterDataTypesEntry2 = new Fdt_Supported();
                            fdt_ParameterDataTypesEntry2.Deserialize(ref reader);
                            Array.Resize(ref this.fdt_SupportedField, this.fdt_SupportedField.Length + 1);
                            this.fdt_SupportedField[this.fdt_SupportedField.Length - 1] = fdt_ParameterDataTypesEntry2;
                            break;
                }
            }
            if (reader.LocalName == "DataSetFormats" && reader.NodeType == System.Xml.XmlNodeType.EndElement) {
                if(startDepth == reader.Depth) { return ; }
            }
        }
    }
    
    public void CopyTo(Fdt_DataSetFormats destination) {
        destination.fdt_nodeIdField = this.fdt_nodeIdField;
        foreach (Fdt_Current instance in this.fdt_CurrentField) {
            Fdt_Current tempFdt_ParameterDataTypesEntry = new Fdt_Current();
            instance.CopyTo(tempFdt_ParameterDataTypesEntry);
            int length = destination.fdt_CurrentField.Length;
            Array.Resize(ref destination.fdt_CurrentField, length + 1);
            destination.fdt_CurrentField[length] = tempFdt_ParameterDataTypesEntry;
        }
        foreach (Fdt_Supported instance in this.fdt_SupportedField) {
            Fdt_Supported tempFdt_ParameterDataTypesEntry = new Fdt_Supported();
            instance.CopyTo(tempFdt_ParameterDataTypesEntry);
            int length = destination.fdt_SupportedField.Length;
            Array.Resize(ref destination.fdt_SupportedField, length + 1);
            destination.fdt_SupportedField[length] = tempFdt_ParameterDataTypesEntry;
        }
    }
}

/// <remarks/>
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.ComponentModel.DesignerCategoryAttribute("code")]
[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
public class Fdt_Current {
    
    private string fdt_nodeIdField;
    
    private string fdt_dataSetIDField;
    
    private string fdt_descriptionField;

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string nodeId {
        get {
            return this.fdt_nodeIdField;
        }
        set {
            this.fdt_nodeIdField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string dataSetID {
        get {
            return this.fdt_dataSetIDField;
        }
        set {
            this.fdt_dataSetIDField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string description {
        get {
            return this.fdt_descriptionField;
        }
        set {
            this.fdt_descriptionField = value;
        }
    }

    internal void Deserialize(ref XmlNodeReader reader) {
        #pragma warning disable 219 // variable assigned but not used
        bool emptyElement = reader.IsEmptyElement;
        #pragma warning restore 219 // variable assigned but not used
        #pragma warning disable 219 // variable assigned but not used
        int startDepth = reader.Depth;
        #pragma warning restore 219 // variable assigned but not used
        while (reader.MoveToNextAttribute()) {
            if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "nodeId": this.fdt_nodeIdField = reader.Value; break;
                        case "dataSetID": this.fdt_dataSetIDField = reader.Value.ToLowerInvariant(); break;
                        case "description": this.fdt_descriptionField = reader.Value; break;
                    }
            }
        }
    }
    
    public void CopyTo(Fdt_Current destination) {
        destination.fdt_nodeIdField = this.fdt_nodeIdField;
        destination.fdt_dataSetIDField = this.fdt_dataSetIDField;
        destination.fdt_descriptionField = this.fdt_descriptionField;
    }
}

/// <remarks/>
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.ComponentModel.DesignerCategoryAttribute("code")]
[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
public class Fdt_Supported {
    
    private string fdt_nodeIdField;
    
    private string fdt_dataSetIDField;
    
    private string fdt_levelOfSupportField;
    
    private string fdt_descriptionField;
    
    public Fdt_Supported() {
        this.fdt_levelOfSupportField = "partial";
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string nodeId {
        get {
            return this.fdt_nodeIdField;
        }
        set {
            this.fdt_nodeIdField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string dataSetID {
        get {
            return this.fdt_dataSetIDField;
        }
        set {
            this.fdt_dataSetIDField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string levelOfSupport {
        get {
            return this.fdt_levelOfSupportField;
        }
        set {
            this.fdt_levelOfSupportField = value;
        }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
    public string description {
        get {
            return this.fdt_descriptionField;
        }
        set {
            this.fdt_descriptionField = value;
        }
    }

    internal void Deserialize(ref XmlNodeReader reader) {
        #pragma warning disable 219 // variable assigned but not used
        bool emptyElement = reader.IsEmptyElement;
        #pragma warning restore 219 // variable assigned but not used
        #pragma warning disable 219 // variable assigned but not used
        int startDepth = reader.Depth;
        #pragma warning restore 219 // variable assigned but not used
        while (reader.MoveToNextAttribute()) {
            if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "nodeId": this.fdt_nodeIdField = reader.Value; break;
                        case "dataSetID": this.fdt_dataSetIDField = reader.Value.ToLowerInvariant(); break;
                        case "levelOfSupport": this.fdt_levelOfSupportField = reader.Value; break;
                        case "description": this.fdt_descriptionField = reader.Value; break;
                    }
            }
        }
    }
    
    public void CopyTo(Fdt_Supported destination) {
        destination.fdt_nodeIdField = this.fdt_nodeIdField;
        destination.fdt_dataSetIDField = this.fdt_dataSetIDField;
        destination.fdt_levelOfSupportField = this.fdt_levelOfSupportField;
        destination.fdt_descriptionField = this.fdt_descriptionField;
    }
}


}
