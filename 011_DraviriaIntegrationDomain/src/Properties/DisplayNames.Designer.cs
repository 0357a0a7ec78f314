namespace Draviria.IntegrationDomain.Properties {
    /// <summary>
    ///   プロパティの表示名のリソース クラスです(LocalizedDisplayNameAttribute が名前で引きます)。
    /// </summary>
    internal class DisplayNames {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("Draviria.IntegrationDomain.Properties.DisplayNames", typeof(DisplayNames).Assembly);
                }
                return resourceMan;
            }
        }
        
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
    }
}
