namespace Draviria.DeviceContainer.Properties {
    using System;

    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal Resources() {
        }

        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("Draviria.DeviceContainer.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static string CatalogFileErrorText {
            get { return ResourceManager.GetString("CatalogFileErrorText", resourceCulture); }
        }

        internal static string ConfirmDialogCaption {
            get { return ResourceManager.GetString("ConfirmDialogCaption", resourceCulture); }
        }

        internal static string FailedToReleaseText {
            get { return ResourceManager.GetString("FailedToReleaseText", resourceCulture); }
        }

        internal static string FunctionErrorText {
            get { return ResourceManager.GetString("FunctionErrorText", resourceCulture); }
        }

        internal static string IncorrectArgumentText {
            get { return ResourceManager.GetString("IncorrectArgumentText", resourceCulture); }
        }

        internal static string IncorrectBehaviorText {
            get { return ResourceManager.GetString("IncorrectBehaviorText", resourceCulture); }
        }

        internal static string NoSupportServiceText {
            get { return ResourceManager.GetString("NoSupportServiceText", resourceCulture); }
        }

        internal static string PersistLoadFailed {
            get { return ResourceManager.GetString("PersistLoadFailed", resourceCulture); }
        }

        internal static string ScanNotSupported {
            get { return ResourceManager.GetString("ScanNotSupported", resourceCulture); }
        }

        internal static string ScanResultUnableToTranslate {
            get { return ResourceManager.GetString("ScanResultUnableToTranslate", resourceCulture); }
        }

        internal static string UnableDisconnectText {
            get { return ResourceManager.GetString("UnableDisconnectText", resourceCulture); }
        }

        internal static string UnableReleaseText {
            get { return ResourceManager.GetString("UnableReleaseText", resourceCulture); }
        }

        internal static string UnfinishedFunctionText {
            get { return ResourceManager.GetString("UnfinishedFunctionText", resourceCulture); }
        }

        internal static string UpdateCatalogTitle {
            get { return ResourceManager.GetString("UpdateCatalogTitle", resourceCulture); }
        }

        internal static string UserMessageTitle {
            get { return ResourceManager.GetString("UserMessageTitle", resourceCulture); }
        }

        internal static string XmlSchemasFolderInvalid {
            get { return ResourceManager.GetString("XmlSchemasFolderInvalid", resourceCulture); }
        }
    }
}
