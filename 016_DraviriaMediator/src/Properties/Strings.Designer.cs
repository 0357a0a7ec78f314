namespace Draviria.Mediator.Properties {
    /// <summary>
    ///   Texts of the file dialogs and of the catalog update.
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
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Draviria.Mediator.Properties.Strings", typeof(Strings).Assembly);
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
        
        internal static string Error {
            get {
                return ResourceManager.GetString("Error", resourceCulture);
            }
        }
        
        internal static string FilterAllFile {
            get {
                return ResourceManager.GetString("FilterAllFile", resourceCulture);
            }
        }
        
        internal static string FilterProjectFile {
            get {
                return ResourceManager.GetString("FilterProjectFile", resourceCulture);
            }
        }
        
        internal static string UpdateCatalog {
            get {
                return ResourceManager.GetString("UpdateCatalog", resourceCulture);
            }
        }
        
        internal static string UpdateCatalogFinished {
            get {
                return ResourceManager.GetString("UpdateCatalogFinished", resourceCulture);
            }
        }
        
        internal static string UpdateCatalogStarting {
            get {
                return ResourceManager.GetString("UpdateCatalogStarting", resourceCulture);
            }
        }
    }
}
