namespace Draviria.IntegrationUI.Properties {
    /// <summary>
    ///   Texts of the integration windows.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Strings {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal Strings() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Draviria.IntegrationUI.Properties.Strings", typeof(Strings).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        internal static string AddDevice {
            get {
                return ResourceManager.GetString("AddDevice", resourceCulture);
            }
        }
        
        internal static string CommClose {
            get {
                return ResourceManager.GetString("CommClose", resourceCulture);
            }
        }
        
        internal static string CommOpen {
            get {
                return ResourceManager.GetString("CommOpen", resourceCulture);
            }
        }
        
        internal static string ConfigurationEditorCaption {
            get {
                return ResourceManager.GetString("ConfigurationEditorCaption", resourceCulture);
            }
        }
        
        internal static string Connect {
            get {
                return ResourceManager.GetString("Connect", resourceCulture);
            }
        }
        
        internal static string CsvFilter {
            get {
                return ResourceManager.GetString("CsvFilter", resourceCulture);
            }
        }
        
        internal static string DataTitle {
            get {
                return ResourceManager.GetString("DataTitle", resourceCulture);
            }
        }
        
        internal static string DeviceAttributeName {
            get {
                return ResourceManager.GetString("DeviceAttributeName", resourceCulture);
            }
        }
        
        internal static string DeviceOffline {
            get {
                return ResourceManager.GetString("DeviceOffline", resourceCulture);
            }
        }
        
        internal static string DeviceOnline {
            get {
                return ResourceManager.GetString("DeviceOnline", resourceCulture);
            }
        }
        
        internal static string DeviceOnlineWithWarning {
            get {
                return ResourceManager.GetString("DeviceOnlineWithWarning", resourceCulture);
            }
        }
        
        internal static string DeviceTitle {
            get {
                return ResourceManager.GetString("DeviceTitle", resourceCulture);
            }
        }
        
        internal static string DeviceView {
            get {
                return ResourceManager.GetString("DeviceView", resourceCulture);
            }
        }
        
        internal static string Disconnect {
            get {
                return ResourceManager.GetString("Disconnect", resourceCulture);
            }
        }
        
        internal static string FileValue {
            get {
                return ResourceManager.GetString("FileValue", resourceCulture);
            }
        }
        
        internal static string GatwayTitle {
            get {
                return ResourceManager.GetString("GatwayTitle", resourceCulture);
            }
        }
        
        internal static string HostName {
            get {
                return ResourceManager.GetString("HostName", resourceCulture);
            }
        }
        
        internal static string Monitor {
            get {
                return ResourceManager.GetString("Monitor", resourceCulture);
            }
        }
        
        internal static string MonitorFileFilter {
            get {
                return ResourceManager.GetString("MonitorFileFilter", resourceCulture);
            }
        }
        
        internal static string MonitorItemError {
            get {
                return ResourceManager.GetString("MonitorItemError", resourceCulture);
            }
        }
        
        internal static string MonitorStatusRun {
            get {
                return ResourceManager.GetString("MonitorStatusRun", resourceCulture);
            }
        }
        
        internal static string MonitorStatusStop {
            get {
                return ResourceManager.GetString("MonitorStatusStop", resourceCulture);
            }
        }
        
        internal static string Msg_Add_NO {
            get {
                return ResourceManager.GetString("Msg_Add_NO", resourceCulture);
            }
        }
        
        internal static string Msg_Compare_Ending0 {
            get {
                return ResourceManager.GetString("Msg_Compare_Ending0", resourceCulture);
            }
        }
        
        internal static string Msg_Compare_Ending1 {
            get {
                return ResourceManager.GetString("Msg_Compare_Ending1", resourceCulture);
            }
        }
        
        internal static string Msg_Compare_Error {
            get {
                return ResourceManager.GetString("Msg_Compare_Error", resourceCulture);
            }
        }
        
        internal static string Msg_Compare_Opening {
            get {
                return ResourceManager.GetString("Msg_Compare_Opening", resourceCulture);
            }
        }
        
        internal static string Msg_Del_Check {
            get {
                return ResourceManager.GetString("Msg_Del_Check", resourceCulture);
            }
        }
        
        internal static string ParameterEditorCaption {
            get {
                return ResourceManager.GetString("ParameterEditorCaption", resourceCulture);
            }
        }
        
        internal static string ProgramNotSupported {
            get {
                return ResourceManager.GetString("ProgramNotSupported", resourceCulture);
            }
        }
        
        internal static string ProtocolTitle {
            get {
                return ResourceManager.GetString("ProtocolTitle", resourceCulture);
            }
        }
        
        internal static string Space2 {
            get {
                return ResourceManager.GetString("Space2", resourceCulture);
            }
        }
        
        internal static string UnavailableParameter {
            get {
                return ResourceManager.GetString("UnavailableParameter", resourceCulture);
            }
        }
    }
}
