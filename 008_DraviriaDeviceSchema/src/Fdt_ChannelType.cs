using System;
using System.ComponentModel;
using System.Xml;
using System.Xml.Serialization;

namespace Draviria.DeviceSchema
{
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [Serializable]
    [DesignerCategoryAttribute("code")]
    public class Fdt_ChannelReference {
        private Fdt_ChannelInformation[] fdt_ChannelInformationField;
        private string fdt_nodeIdField;
        private string fdt_idrefField;
        
        public Fdt_ChannelReference() {
            this.fdt_ChannelInformationField = new Fdt_ChannelInformation[0];
        }
        
        [System.Xml.Serialization.XmlElementAttribute("ChannelInformation", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_ChannelInformation[] ChannelInformation {
            get {
                return this.fdt_ChannelInformationField;
            }
            set {
                this.fdt_ChannelInformationField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string idref {
            get {
                return this.fdt_idrefField;
            }
            set {
                this.fdt_idrefField = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            bool isEmpty = reader.IsEmptyElement;
            int baseDepth = reader.Depth;

            while (reader.MoveToNextAttribute()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                        case "idref":
                            this.fdt_idrefField = reader.Value;
                            break;
                    }
                }
            }

            if (isEmpty) return;

            // Read next node.
            while (reader.Read()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Element) {
                    switch (reader.LocalName) {
                        case "ChannelInformation":
                            Fdt_ChannelInformation channelInformation = new Fdt_ChannelInformation();
                            channelInformation.Deserialize(ref reader);
                            Array.Resize<Fdt_ChannelInformation>(ref this.fdt_ChannelInformationField, this.fdt_ChannelInformationField.Length + 1);
                            this.fdt_ChannelInformationField[this.fdt_ChannelInformationField.Length - 1] = channelInformation;
                            break;
                    }
                }

                if (reader.LocalName == "ChannelReference" && reader.NodeType == XmlNodeType.EndElement && baseDepth == reader.Depth)
                    break;
            }
        }

        public void CopyTo(Fdt_ChannelReference destination) {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_idrefField = this.fdt_idrefField;

            foreach (Fdt_ChannelInformation item in this.fdt_ChannelInformationField) {
                Fdt_ChannelInformation copy = new Fdt_ChannelInformation();
                item.CopyTo(copy);
                int destinations = destination.fdt_ChannelInformationField.Length;
                Array.Resize<Fdt_ChannelInformation>(ref destination.fdt_ChannelInformationField, destinations + 1);
                destination.fdt_ChannelInformationField[destinations] = copy;
            }
        }
        
      }
    
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [Serializable]
    [DesignerCategoryAttribute("code")]
    public class Fdt_ChannelInformation {
        private Fdt_BusCategories[] fdt_BusCategoriesField;
        private Fdt_ChannelModes[] fdt_ChannelModesField;
        private string fdt_nodeIdField;
        
        public Fdt_ChannelInformation() {
            this.fdt_BusCategoriesField = new Fdt_BusCategories[0];
            this.fdt_ChannelModesField = new Fdt_ChannelModes[0];
        }
        
        [System.Xml.Serialization.XmlElementAttribute("BusCategories", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_BusCategories[] BusCategories {
            get {
                return this.fdt_BusCategoriesField;
            }
            set {
                this.fdt_BusCategoriesField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("ChannelModes", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_ChannelModes[] ChannelModes {
            get {
                return this.fdt_ChannelModesField;
            }
            set {
                this.fdt_ChannelModesField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            bool isEmpty = reader.IsEmptyElement;
            int baseDepth = reader.Depth;

            while (reader.MoveToNextAttribute()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                    }
                }
            }

            if (isEmpty) return;

            // Read next node.
            while (reader.Read()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Element) {
                    switch (reader.LocalName) {
                        case "BusCategories":
                            Fdt_BusCategories busCategories = new Fdt_BusCategories();
                            busCategories.Deserialize(ref reader);
                            Array.Resize<Fdt_BusCategories>(ref this.fdt_BusCategoriesField, this.fdt_BusCategoriesField.Length + 1);
                            this.fdt_BusCategoriesField[this.fdt_BusCategoriesField.Length - 1] = busCategories;
                            break;
                        case "ChannelModes":
                            Fdt_ChannelModes channelModes = new Fdt_ChannelModes();
                            channelModes.Deserialize(ref reader);
                            Array.Resize<Fdt_ChannelModes>(ref this.fdt_ChannelModesField, this.fdt_ChannelModesField.Length + 1);
                            this.fdt_ChannelModesField[this.fdt_ChannelModesField.Length - 1] = channelModes;
                            break;
                    }
                }

                if (reader.LocalName == "ChannelInformation" && reader.NodeType == XmlNodeType.EndElement && baseDepth == reader.Depth)
                    break;
            }
        }

        public void CopyTo(Fdt_ChannelInformation destination) {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;

            foreach (Fdt_BusCategories item in this.fdt_BusCategoriesField) {
                Fdt_BusCategories copy = new Fdt_BusCategories();
                item.CopyTo(copy);
                int destinations = destination.fdt_BusCategoriesField.Length;
                Array.Resize<Fdt_BusCategories>(ref destination.fdt_BusCategoriesField, destinations + 1);
                destination.fdt_BusCategoriesField[destinations] = copy;
            }

            foreach (Fdt_ChannelModes item in this.fdt_ChannelModesField) {
                Fdt_ChannelModes copy = new Fdt_ChannelModes();
                item.CopyTo(copy);
                int destinations = destination.fdt_ChannelModesField.Length;
                Array.Resize<Fdt_ChannelModes>(ref destination.fdt_ChannelModesField, destinations + 1);
                destination.fdt_ChannelModesField[destinations] = copy;
            }
        }
        
      }
    
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [Serializable]
    [DesignerCategoryAttribute("code")]
    public class Fdt_ChannelModes {
        private Fdt_ChannelMode[] fdt_ChannelModeField;
        private string fdt_nodeIdField;
        
        public Fdt_ChannelModes() {
            this.fdt_ChannelModeField = new Fdt_ChannelMode[0];
        }
        
        [System.Xml.Serialization.XmlElementAttribute("ChannelMode", Namespace="x-schema:FDTDataTypesSchema.xml")]
        public Fdt_ChannelMode[] ChannelMode {
            get {
                return this.fdt_ChannelModeField;
            }
            set {
                this.fdt_ChannelModeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            bool isEmpty = reader.IsEmptyElement;
            int baseDepth = reader.Depth;

            while (reader.MoveToNextAttribute()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                    }
                }
            }

            if (isEmpty) return;

            // Read next node.
            while (reader.Read()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Element) {
                    switch (reader.LocalName) {
                        case "ChannelMode":
                            Fdt_ChannelMode channelMode = new Fdt_ChannelMode();
                            channelMode.Deserialize(ref reader);
                            Array.Resize<Fdt_ChannelMode>(ref this.fdt_ChannelModeField, this.fdt_ChannelModeField.Length + 1);
                            this.fdt_ChannelModeField[this.fdt_ChannelModeField.Length - 1] = channelMode;
                            break;
                    }
                }

                if (reader.LocalName == "ChannelModes" && reader.NodeType == XmlNodeType.EndElement && baseDepth == reader.Depth)
                    break;
            }
        }

        public void CopyTo(Fdt_ChannelModes destination) {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            
            foreach (Fdt_ChannelMode item in this.fdt_ChannelModeField) {
                Fdt_ChannelMode copy = new Fdt_ChannelMode();
                item.CopyTo(copy);
                int destinations = destination.fdt_ChannelModeField.Length;
                Array.Resize<Fdt_ChannelMode>(ref destination.fdt_ChannelModeField, destinations + 1);
                destination.fdt_ChannelModeField[destinations] = copy;
            }
        }
        
      }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [Serializable]
    [DesignerCategoryAttribute("code")]
    public class Fdt_ChannelMode {
        private string fdt_nodeIdField;
        private string fdt_channelModeField;

        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string nodeId {
            get {
                return this.fdt_nodeIdField;
            }
            set {
                this.fdt_nodeIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(Namespace="x-schema:FDTDataTypesSchema.xml")]
        public string channelMode {
            get {
                return this.fdt_channelModeField;
            }
            set {
                this.fdt_channelModeField = value;
            }
        }

        internal void Deserialize(ref System.Xml.XmlNodeReader reader) {
            bool isEmpty = reader.IsEmptyElement;
            int baseDepth = reader.Depth;

            while (reader.MoveToNextAttribute()) {
                if (reader.NodeType == System.Xml.XmlNodeType.Attribute) {
                    switch (reader.LocalName) {
                        case "nodeId":
                            this.fdt_nodeIdField = reader.Value;
                            break;
                        case "channelMode":
                            this.fdt_channelModeField = reader.Value;
                            break;
                    }
                }
            }
        }

        public void CopyTo(Fdt_ChannelMode destination) {
            destination.fdt_nodeIdField = this.fdt_nodeIdField;
            destination.fdt_channelModeField = this.fdt_channelModeField;
        }
 
      }

}
