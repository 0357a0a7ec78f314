using System;
using Syritia.Components;
using System.Xml.Serialization;
using System.ComponentModel;
using Syritia.ObjectStoreUI.StructureProvider;

namespace Syritia.ObjectStoreUI.Views
{
    /// <summary>
    /// Configuration object of solution explorer view components.
    /// </summary>
    [XmlRoot("SolutionView")]
    public class SolutionViewConfiguration : SyritiaComponentConfigurationListItem
    {
        /// <summary>
        /// The field starts at the same type name as the DefaultValue attribute. XmlSerializer
        /// leaves out an attribute whose value equals DefaultValue, and on reading, the missing
        /// attribute falls back to this field's value. The two strings must therefore stay
        /// identical.
        /// </summary>
        private string provider = "Syritia.ObjectStoreUI.StructureProvider.DomainObjectsProvider, Syritia.ObjectStoreUI";
        private string displayName;
        private string solutionViewName;
        private string iconName;
        /// <summary>
        /// Starts as true, to match DefaultValue(true). A view saved with drop enabled then reads
        /// back with drop enabled.
        /// </summary>
        private bool allowDrop = true;
        private string structureViewControl = "Syritia.ObjectStoreUI.Views.StructureTreeView, Syritia.ObjectStoreUI";
        private string contextMenuName;
        /// <summary>
        /// Must match DefaultValue(Single) for the same reason as the provider type name.
        /// </summary>
        private StructureViewSelectionMode selectionMode = StructureViewSelectionMode.Single;

        /// <summary>
        /// Specifies the selection type.
        /// </summary>
        [XmlAttribute()]
        [RefreshProperties(RefreshProperties.All)]
        [Description("Indicating whether the control allows multi selection.")]
        [DefaultValue(StructureViewSelectionMode.Single)]
        public StructureViewSelectionMode SelectionMode
        {
            get { return selectionMode; }
            set { selectionMode = value; }
        }

        /// <summary>
        /// The Type specifies the full qualified type name of the StructureProvider.
        /// </summary>
        [XmlAttribute()]
        [RefreshProperties(RefreshProperties.All)]
        [Description("The Type specifies the full qualified type name of the StructureProvider.")]
        [DefaultValue("Syritia.ObjectStoreUI.StructureProvider.DomainObjectsProvider, Syritia.ObjectStoreUI")]
        public string Provider
        {
            get { return provider; }
            set 
            {
                // Null and empty are rejected, so a stored empty Provider attribute makes
                // deserialization throw instead of yielding an unusable type name.
                if(value == null)
                    throw new ArgumentNullException("value");
                if(value.Length == 0)
                    throw new ArgumentException("Invalid empty string.", "value");
                provider = value; 
            }
        }

        /// <summary>
        /// Name of the solution view control this configuration references.
        /// </summary>
        [XmlAttribute()]
        [RefreshProperties(RefreshProperties.All)]
        [Description("The system name of the project view control this configuration is assigned to.")]
        [DefaultValue(null)]
        public string SolutionViewName
        {
            get { return solutionViewName; }
            set { solutionViewName = value; }
        }

        /// <summary>
        /// Text shown in the tab.
        /// </summary>
        [XmlAttribute()]
        [RefreshProperties(RefreshProperties.All)]
        [Description("The display name of this view.")]
        [DefaultValue(null)]
        public string DisplayName
        {
            get { return displayName; }
            set 
            {
                // DisplayName starts as null, but once set it can never be set back to null or
                // empty. Readers must still expect null when the value was never set.
                if(value == null)
                    throw new ArgumentNullException("value");
                if(value.Length == 0)
                    throw new ArgumentException("Invalid empty string.", "value");
                displayName = value; 
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the control can accept data that the user drags onto it.
        /// </summary>
        [XmlAttribute()]
        [RefreshProperties(RefreshProperties.All)]
        [Description("Indicating whether the control can accept data that the user drags onto it.")]
        [DefaultValue(true)]
        public bool AllowDrop
        {
            get { return allowDrop; }
            set { allowDrop = value; }
        }

        /// <summary>
        /// Icon of the solution view.
        /// </summary>
        [XmlAttribute()]
        [RefreshProperties(RefreshProperties.All)]
        [Description("The name of the icon shown in the tab.")]
        [DefaultValue(null)]
        public string IconName
        {
            get { return iconName; }
            set { iconName = value; }
        }

        /// <summary>
        /// Full qualified type name of the structure view control.
        /// </summary>
        [XmlAttribute()]
        [RefreshProperties(RefreshProperties.All)]
        [Description("The full qualified type name of the structure view control.")]
        [DefaultValue("Syritia.ObjectStoreUI.Views.StructureTreeView, Syritia.ObjectStoreUI")]
        public string StructureViewControl
        {
            get { return structureViewControl; }
            set { structureViewControl = value; }
        }

        /// <summary>
        /// The name of the related context menu. Leave empty if there shouldn't be one.
        /// </summary>
        [XmlAttribute()]
        [RefreshProperties(RefreshProperties.All)]
        [Description("The system name of the context menu.")]
        [DefaultValue(null)]
        public string ContextMenuName
        {
            get{ return contextMenuName; }
            set{ contextMenuName = value; }
        }
    }
}
