namespace Draviria.Integration.Properties {
    /// <summary>
    ///   ローカライズされた文字列などを検索するための、厳密に型指定されたリソース クラスです。
    /// </summary>
    // このクラスは StronglyTypedResourceBuilder クラスが ResGen
    // または Visual Studio のようなツールを使用して自動生成されました。
    // メンバーを追加または削除するには、.ResX ファイルを編集して、/str オプションと共に
    // ResGen を実行し直すか、または VS プロジェクトをビルドし直します。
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
        ///   このクラスが使用するキャッシュされた ResourceManager インスタンスを返します。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Draviria.Integration.Properties.Messages", typeof(Messages).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   厳密に型指定されたこのリソース クラスを使用して、すべての検索リソースに対し、
        ///   現在のスレッドの CurrentUICulture プロパティをオーバーライドします。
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
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string AddingDeviceFailed {
            get {
                return ResourceManager.GetString("AddingDeviceFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string AddingSpecifiedDeviceFailed {
            get {
                return ResourceManager.GetString("AddingSpecifiedDeviceFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string CannotSetDisplayParameter {
            get {
                return ResourceManager.GetString("CannotSetDisplayParameter", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string CommunicationIsNotContained {
            get {
                return ResourceManager.GetString("CommunicationIsNotContained", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string CompareFailed {
            get {
                return ResourceManager.GetString("CompareFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string CompareInProgress {
            get {
                return ResourceManager.GetString("CompareInProgress", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string CompareNoData {
            get {
                return ResourceManager.GetString("CompareNoData", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string ConfigurationIsNotAvailable {
            get {
                return ResourceManager.GetString("ConfigurationIsNotAvailable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string ConnectingDeviceFailed {
            get {
                return ResourceManager.GetString("ConnectingDeviceFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string CreatingDeviceDataFailed {
            get {
                return ResourceManager.GetString("CreatingDeviceDataFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string CreatingMonitorDataFailed {
            get {
                return ResourceManager.GetString("CreatingMonitorDataFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string CreatingMonitorItemDataFailed {
            get {
                return ResourceManager.GetString("CreatingMonitorItemDataFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string CreatingParameterDataFailed {
            get {
                return ResourceManager.GetString("CreatingParameterDataFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string DeviceContainerCatalogIsNotAvailable {
            get {
                return ResourceManager.GetString("DeviceContainerCatalogIsNotAvailable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string DeviceContainerConfigurationIsNotAvailable {
            get {
                return ResourceManager.GetString("DeviceContainerConfigurationIsNotAvailable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string DeviceDisplayNameDuplicateError {
            get {
                return ResourceManager.GetString("DeviceDisplayNameDuplicateError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string DeviceIsNotContainedInChannel {
            get {
                return ResourceManager.GetString("DeviceIsNotContainedInChannel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string DeviceManagerIsNotAvailable {
            get {
                return ResourceManager.GetString("DeviceManagerIsNotAvailable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string DisconnectingDeviceFailed {
            get {
                return ResourceManager.GetString("DisconnectingDeviceFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string DomainObjectManagerIsNotAvailable {
            get {
                return ResourceManager.GetString("DomainObjectManagerIsNotAvailable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string DownloadError {
            get {
                return ResourceManager.GetString("DownloadError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string DownloadInProgress {
            get {
                return ResourceManager.GetString("DownloadInProgress", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string DownloadRequestFailed {
            get {
                return ResourceManager.GetString("DownloadRequestFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string FunctionInitError {
            get {
                return ResourceManager.GetString("FunctionInitError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string InvalidBinaryData {
            get {
                return ResourceManager.GetString("InvalidBinaryData", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string InvalidDateTime {
            get {
                return ResourceManager.GetString("InvalidDateTime", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string InvalidNumber {
            get {
                return ResourceManager.GetString("InvalidNumber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string InvalidParameter {
            get {
                return ResourceManager.GetString("InvalidParameter", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string MonitorDataUpdateTooLate {
            get {
                return ResourceManager.GetString("MonitorDataUpdateTooLate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string MonitorDisplayNameDuplicateError {
            get {
                return ResourceManager.GetString("MonitorDisplayNameDuplicateError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string MonitorManagerIsNotAvailable {
            get {
                return ResourceManager.GetString("MonitorManagerIsNotAvailable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string NoConfigurationData {
            get {
                return ResourceManager.GetString("NoConfigurationData", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string NoDeviceCatalog {
            get {
                return ResourceManager.GetString("NoDeviceCatalog", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string NoEnumerationString {
            get {
                return ResourceManager.GetString("NoEnumerationString", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string NoInputValueError {
            get {
                return ResourceManager.GetString("NoInputValueError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string NoMonitorCollectionData {
            get {
                return ResourceManager.GetString("NoMonitorCollectionData", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string NotEnumerationValue {
            get {
                return ResourceManager.GetString("NotEnumerationValue", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string NotExistDtmInstance {
            get {
                return ResourceManager.GetString("NotExistDtmInstance", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string NotSupportedSettingParameter {
            get {
                return ResourceManager.GetString("NotSupportedSettingParameter", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string NumberOverflow {
            get {
                return ResourceManager.GetString("NumberOverflow", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string ObjectStoreIsNotAvailable {
            get {
                return ResourceManager.GetString("ObjectStoreIsNotAvailable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string SafetyStartDisConnect {
            get {
                return ResourceManager.GetString("SafetyStartDisConnect", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string SafetyStartInterrupted {
            get {
                return ResourceManager.GetString("SafetyStartInterrupted", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string SettingParameterValueFailed {
            get {
                return ResourceManager.GetString("SettingParameterValueFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string SettingParameterValueInvalid {
            get {
                return ResourceManager.GetString("SettingParameterValueInvalid", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string UIFrameworkIsNotAvailable {
            get {
                return ResourceManager.GetString("UIFrameworkIsNotAvailable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string UploadError {
            get {
                return ResourceManager.GetString("UploadError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string UploadInProgress {
            get {
                return ResourceManager.GetString("UploadInProgress", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ResXFileCodeGenerator によって検索されたローカライズされた文字列に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string UploadRequestFailed {
            get {
                return ResourceManager.GetString("UploadRequestFailed", resourceCulture);
            }
        }
    }
}
