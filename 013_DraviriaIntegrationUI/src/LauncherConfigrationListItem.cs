using System;
using System.Xml.Serialization;
using Syritia.Components;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// An entry of configuration section "Draviria.IntegrationUI.Launcher": an outside program that Extras starts.
    /// </summary>
    [Serializable]
    [XmlRoot("LauncherItem")]
    public class LauncherConfigrationListItem : SyritiaComponentConfigurationListItem
    {
        [XmlAttribute] public string DisplayName { get; set; }
        [XmlAttribute] public string FilePath { get; set; }
        [XmlAttribute] public string Argument { get; set; }
        [XmlAttribute] public string InitialDirectory { get; set; }
    }
}
