namespace Draviria.Integration.Properties {
    
    
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class DisplayNames {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal DisplayNames() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Draviria.Integration.Properties.DisplayNames", typeof(DisplayNames).Assembly);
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
        
        internal static string Canceled {
            get {
                return ResourceManager.GetString("Canceled", resourceCulture);
            }
        }
        
        internal static string Compare {
            get {
                return ResourceManager.GetString("Compare", resourceCulture);
            }
        }
        
        internal static string CompareStarting {
            get {
                return ResourceManager.GetString("CompareStarting", resourceCulture);
            }
        }
        
        internal static string DefaultProgramName {
            get {
                return ResourceManager.GetString("DefaultProgramName", resourceCulture);
            }
        }
        
        internal static string DeviceDescription {
            get {
                return ResourceManager.GetString("DeviceDescription", resourceCulture);
            }
        }
        
        internal static string DeviceName {
            get {
                return ResourceManager.GetString("DeviceName", resourceCulture);
            }
        }
        
        internal static string DeviceProtocolNames {
            get {
                return ResourceManager.GetString("DeviceProtocolNames", resourceCulture);
            }
        }
        
        internal static string DeviceTypeName {
            get {
                return ResourceManager.GetString("DeviceTypeName", resourceCulture);
            }
        }
        
        internal static string DeviceVenderName {
            get {
                return ResourceManager.GetString("DeviceVenderName", resourceCulture);
            }
        }
        
        internal static string DeviceVersion {
            get {
                return ResourceManager.GetString("DeviceVersion", resourceCulture);
            }
        }
        
        internal static string Download {
            get {
                return ResourceManager.GetString("Download", resourceCulture);
            }
        }
        
        internal static string DownloadStarting {
            get {
                return ResourceManager.GetString("DownloadStarting", resourceCulture);
            }
        }
        
        internal static string Error {
            get {
                return ResourceManager.GetString("Error", resourceCulture);
            }
        }
        
        internal static string fdtAdjustSetValue {
            get {
                return ResourceManager.GetString("fdtAdjustSetValue", resourceCulture);
            }
        }
        
        internal static string fdtConfiguration {
            get {
                return ResourceManager.GetString("fdtConfiguration", resourceCulture);
            }
        }
        
        internal static string fdtMainOperation {
            get {
                return ResourceManager.GetString("fdtMainOperation", resourceCulture);
            }
        }
        
        internal static string fdtOfflineParameterize {
            get {
                return ResourceManager.GetString("fdtOfflineParameterize", resourceCulture);
            }
        }
        
        internal static string Finished {
            get {
                return ResourceManager.GetString("Finished", resourceCulture);
            }
        }
        
        internal static string MonitorDescription {
            get {
                return ResourceManager.GetString("MonitorDescription", resourceCulture);
            }
        }
        
        internal static string MonitorInterval {
            get {
                return ResourceManager.GetString("MonitorInterval", resourceCulture);
            }
        }
        
        internal static string MonitorName {
            get {
                return ResourceManager.GetString("MonitorName", resourceCulture);
            }
        }
        
        internal static string MonitorType {
            get {
                return ResourceManager.GetString("MonitorType", resourceCulture);
            }
        }
        
        internal static string Scan {
            get {
                return ResourceManager.GetString("Scan", resourceCulture);
            }
        }
        
        internal static string ScanStarting {
            get {
                return ResourceManager.GetString("ScanStarting", resourceCulture);
            }
        }
        
        internal static string Upload {
            get {
                return ResourceManager.GetString("Upload", resourceCulture);
            }
        }
        
        internal static string UploadStarting {
            get {
                return ResourceManager.GetString("UploadStarting", resourceCulture);
            }
        }
        
        internal static string UserTemplateName {
            get {
                return ResourceManager.GetString("UserTemplateName", resourceCulture);
            }
        }
    }
}
