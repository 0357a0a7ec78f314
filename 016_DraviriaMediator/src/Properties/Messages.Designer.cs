namespace Draviria.Mediator.Properties {
    /// <summary>
    ///   指定された型が厳密に型指定された、メッセージ表示などを検索するためのリソース クラスです。
    /// </summary>
    // このクラスは StronglyTypedResourceBuilder クラスが ResGen
    // または Visual Studio のようなツールを使用して自動生成されました。
    // メンバーを追加または削除するには、.ResX ファイルを編集して、/str オプションを指定して ResGen
    // を実行し直すか、または VS プロジェクトをビルドし直します。
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Messages {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Messages() {
        }
        
        /// <summary>
        ///   このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Draviria.Mediator.Properties.Messages", typeof(Messages).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   厳密に型指定されたこのリソース クラスを使用して、すべての resource lookup のスレッドの
        ///   CurrentUICulture プロパティをオーバーライドします。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   (Name: AllDeviceDisconnecting) のローカライズされた文字列を検索します。
        /// </summary>
        internal static string AllDeviceDisconnecting {
            get {
                return ResourceManager.GetString("AllDeviceDisconnecting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name: AllMonitoringWindowClosing) のローカライズされた文字列を検索します。
        /// </summary>
        internal static string AllMonitoringWindowClosing {
            get {
                return ResourceManager.GetString("AllMonitoringWindowClosing", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name: CatalogUpdated) のローカライズされた文字列を検索します。
        /// </summary>
        internal static string CatalogUpdated {
            get {
                return ResourceManager.GetString("CatalogUpdated", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name: ComparingDeviceExists) のローカライズされた文字列を検索します。
        /// </summary>
        internal static string ComparingDeviceExists {
            get {
                return ResourceManager.GetString("ComparingDeviceExists", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name: ConfigurationIsNotAvailable) のローカライズされた文字列を検索します。
        /// </summary>
        internal static string ConfigurationIsNotAvailable {
            get {
                return ResourceManager.GetString("ConfigurationIsNotAvailable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name: ConfirmNetworkSharedFile) のローカライズされた文字列を検索します。
        /// </summary>
        internal static string ConfirmNetworkSharedFile {
            get {
                return ResourceManager.GetString("ConfirmNetworkSharedFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name: DeviceContainerCatalogIsNotAvailable) のローカライズされた文字列を検索します。
        /// </summary>
        internal static string DeviceContainerCatalogIsNotAvailable {
            get {
                return ResourceManager.GetString("DeviceContainerCatalogIsNotAvailable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name: DownloadingDeviceExists) のローカライズされた文字列を検索します。
        /// </summary>
        internal static string DownloadingDeviceExists {
            get {
                return ResourceManager.GetString("DownloadingDeviceExists", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name: MonitoringWindowClosing) のローカライズされた文字列を検索します。
        /// </summary>
        internal static string MonitoringWindowClosing {
            get {
                return ResourceManager.GetString("MonitoringWindowClosing", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name: NewProjectOpening) のローカライズされた文字列を検索します。
        /// </summary>
        internal static string NewProjectOpening {
            get {
                return ResourceManager.GetString("NewProjectOpening", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name: SavingDevicePrivateDataFailed) のローカライズされた文字列を検索します。
        /// </summary>
        internal static string SavingDevicePrivateDataFailed {
            get {
                return ResourceManager.GetString("SavingDevicePrivateDataFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name: SavingSolutionMessage) のローカライズされた文字列を検索します。
        /// </summary>
        internal static string SavingSolutionMessage {
            get {
                return ResourceManager.GetString("SavingSolutionMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name: SavingSolutionTitle) のローカライズされた文字列を検索します。
        /// </summary>
        internal static string SavingSolutionTitle {
            get {
                return ResourceManager.GetString("SavingSolutionTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name: UIFrameworkIsNotAvailable) のローカライズされた文字列を検索します。
        /// </summary>
        internal static string UIFrameworkIsNotAvailable {
            get {
                return ResourceManager.GetString("UIFrameworkIsNotAvailable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name: UploadingDeviceExists) のローカライズされた文字列を検索します。
        /// </summary>
        internal static string UploadingDeviceExists {
            get {
                return ResourceManager.GetString("UploadingDeviceExists", resourceCulture);
            }
        }
    }
}
