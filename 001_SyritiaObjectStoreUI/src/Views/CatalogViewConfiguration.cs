/*
 * Holds the settings of one catalog view, which XmlSerializer reads and writes as a CatalogView
 * element. Each scalar setting is an XML attribute, while EnsureVisible becomes one repeated
 * EnsureVisible child element per string. The property attributes give a property grid a
 * description and a full refresh on each change, and tell the serializer which values it may leave
 * out. Type names are kept as assembly-qualified strings, and of all setters only Provider checks
 * its value.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Xml.Serialization;
using System.ComponentModel;
using Syritia.Components;
using System.Windows.Forms;
using Syritia.ObjectStoreUI.StructureProvider;

namespace Syritia.ObjectStoreUI.Views
{

	/// <summary>Represents the configuration of a catalog view.</summary>
    [XmlRoot("CatalogView")]
	public class CatalogViewConfiguration : SyritiaComponentConfigurationListItem
	{
		#region Fields
        /// <summary>
        /// The initial values of these fields must stay equal to the DefaultValue attributes of
        /// their properties. XmlSerializer omits a value equal to the default, so a stored file
        /// carries only the deviations and relies on these initializers when it is read back.
        /// </summary>
        private string provider = "Syritia.ObjectStoreUI.StructureProvider.CatalogStructureProvider, Syritia.ObjectStoreUI";
        private string catalogName;
        private bool showCheckBoxes;
        private bool hidden;
        /// <summary>
        /// AllowDrop is the one flag that starts true, matching DefaultValue(true), so a
        /// CatalogView element with no AllowDrop attribute yields true rather than false.
        /// </summary>
        private bool allowDrop = true;
        private string catalogViewName;
        private string structureViewControl = "Syritia.ObjectStoreUI.Views.StructureTreeView, Syritia.ObjectStoreUI";

        //visual settings
        private string iconName;

        //contextmenu support
        private string contextMenuName;

        //selection mode
        private StructureViewSelectionMode selectionMode = StructureViewSelectionMode.Single;

        private string[] ensureVisible = null;
		#endregion

        #region Constructor
        /// <summary>
        /// XmlSerializer needs this public parameterless constructor, and every default comes from
        /// the field initializers above.
        /// </summary>
        public CatalogViewConfiguration()
        {
        }
        #endregion

        #region Properties
        /// <summary>
        /// RefreshProperties.All makes a property grid query every property again after this one
        /// changes, and the same holds for each property below that carries it.
        /// </summary>
        [Description("Indicating whether the control allows multi selection.")]
        [XmlAttribute]
        [RefreshProperties(RefreshProperties.All)]
        [DefaultValue(StructureViewSelectionMode.Single)]
        public StructureViewSelectionMode SelectionMode
        {
            get { return selectionMode; }
            set { selectionMode = value; }
        }

        [Description("The name of the Catalog.")]
        [XmlAttribute]
        [RefreshProperties(RefreshProperties.All)]
        [DefaultValue(null)]
        public string CatalogName
        {
            get { return catalogName; }
            set { catalogName = value; }
        }

        [Description("The qualified type name of the used structure provider.")]
        [XmlAttribute]
        [RefreshProperties(RefreshProperties.All)]
        [DefaultValue("Syritia.ObjectStoreUI.StructureProvider.CatalogStructureProvider, Syritia.ObjectStoreUI")]
        public string Provider
        {
            get { return provider; }
            // Throws ArgumentNullException on null and ArgumentException on "" and keeps the
            // previous value in either case, so Provider never becomes null or empty. A
            // whitespace-only string still passes.
            set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                if (value.Length == 0)
                {
                    throw new ArgumentException("Invalid empty string.", "value");
                }
                provider = value;
            }
        }

        [Description("Indicates showing check boxes.")]
        [XmlAttribute]
        [RefreshProperties(RefreshProperties.All)]
        [DefaultValue(false)]
        public bool ShowCheckBoxes
        {
            get { return showCheckBoxes; }
            set { showCheckBoxes = value; }
        }

        [Description("Indicating whether the corresponding catalog is hidden.")]
        [XmlAttribute]
        [RefreshProperties(RefreshProperties.All)]
        [DefaultValue(false)]
        public bool Hidden
        {
            get { return hidden; }
            set { hidden = value; }
        }

        [Description("Indicating whether the control can accept data that the user drags onto it.")]
        [XmlAttribute]
        [RefreshProperties(RefreshProperties.All)]
        [DefaultValue(true)]
        public bool AllowDrop
        {
            get { return allowDrop; }
            set { allowDrop = value; }
        }

        [Description("The system name of the catalog view control this configuration is assigned to.")]
        [XmlAttribute]
        [RefreshProperties(RefreshProperties.All)]
        [DefaultValue(null)]
        public string CatalogViewName
        {
            get { return catalogViewName; }
            set { catalogViewName = value;}
        }

        [Description("The name of the icon shown in the tab.")]
        [XmlAttribute]
        [RefreshProperties(RefreshProperties.All)]
        [DefaultValue(null)]
        public string IconName
        {
            get { return iconName; }
            set { iconName = value; }
        }

        [Description("The full qualified type name of the structure view control.")]
        [XmlAttribute]
        [RefreshProperties(RefreshProperties.All)]
        [DefaultValue("Syritia.ObjectStoreUI.Views.StructureTreeView, Syritia.ObjectStoreUI")]
        public string StructureViewControl
        {
            get { return structureViewControl; }
            // Unlike Provider, this setter takes any value, null and the empty string included.
            set { structureViewControl = value; }
        }

        [Description("The system name of the context menu.")]
        [XmlAttribute]
        [RefreshProperties(RefreshProperties.All)]
        [DefaultValue(null)]
        public string ContextMenuName
        {
            get { return contextMenuName; }
            set { contextMenuName = value; }
        }

        /// <summary>
        /// XmlElement on an array property writes each string as its own EnsureVisible element
        /// directly under CatalogView, with no wrapping array element; for example, two entries
        /// give two sibling EnsureVisible elements.
        /// </summary>
        [XmlElement("EnsureVisible", typeof(String))]
        [DefaultValue(null)]
        public string[] EnsureVisible
        {
            get { return ensureVisible; }
            set { this.ensureVisible = value; }
        }
        #endregion
    }

}
