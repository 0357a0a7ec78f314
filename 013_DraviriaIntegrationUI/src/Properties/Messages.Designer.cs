namespace Draviria.IntegrationUI.Properties {
    /// <summary>
    ///   ローカライズされた文字列などを検索する、厳密に型指定されたリソース クラスです。
    /// </summary>
    // このクラスは StronglyTypedResourceBuilder クラスで ResGen または Visual Studio のようなツールを使用して
    // 自動生成されました。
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
        ///   このクラスで使用しているキャッシュされた ResourceManager インスタンスを返します。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Draviria.IntegrationUI.Properties.Messages", typeof(Messages).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   厳密に型指定されたこのリソース クラスを使用して、すべての検索リソースの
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
        
        internal static string AddingCommunicationFailed {
            get {
                return ResourceManager.GetString("AddingCommunicationFailed", resourceCulture);
            }
        }
        
        internal static string AddingCommunicationNotAllowed {
            get {
                return ResourceManager.GetString("AddingCommunicationNotAllowed", resourceCulture);
            }
        }
        
        internal static string AddingDeviceFailed {
            get {
                return ResourceManager.GetString("AddingDeviceFailed", resourceCulture);
            }
        }
        
        internal static string AddingDeviceNotAllowed {
            get {
                return ResourceManager.GetString("AddingDeviceNotAllowed", resourceCulture);
            }
        }
        
        internal static string CommConnectConfirmation {
            get {
                return ResourceManager.GetString("CommConnectConfirmation", resourceCulture);
            }
        }
        
        internal static string CompareMessage {
            get {
                return ResourceManager.GetString("CompareMessage", resourceCulture);
            }
        }
        
        internal static string ComparisonCheck {
            get {
                return ResourceManager.GetString("ComparisonCheck", resourceCulture);
            }
        }
        
        internal static string ConfigurationIsNotAvailable {
            get {
                return ResourceManager.GetString("ConfigurationIsNotAvailable", resourceCulture);
            }
        }
        
        internal static string ConfirmationTemplateApply {
            get {
                return ResourceManager.GetString("ConfirmationTemplateApply", resourceCulture);
            }
        }
        
        internal static string ConfirmationTemplateSave {
            get {
                return ResourceManager.GetString("ConfirmationTemplateSave", resourceCulture);
            }
        }
        
        internal static string DeviceAlreadyAdded {
            get {
                return ResourceManager.GetString("DeviceAlreadyAdded", resourceCulture);
            }
        }
        
        internal static string DeviceCannotDelete {
            get {
                return ResourceManager.GetString("DeviceCannotDelete", resourceCulture);
            }
        }
        
        internal static string DeviceConnectConfirmation {
            get {
                return ResourceManager.GetString("DeviceConnectConfirmation", resourceCulture);
            }
        }
        
        internal static string DeviceContainerConfigurationIsNotAvailable {
            get {
                return ResourceManager.GetString("DeviceContainerConfigurationIsNotAvailable", resourceCulture);
            }
        }
        
        internal static string DeviceIsNotSpecified {
            get {
                return ResourceManager.GetString("DeviceIsNotSpecified", resourceCulture);
            }
        }
        
        internal static string DeviceNameNothing {
            get {
                return ResourceManager.GetString("DeviceNameNothing", resourceCulture);
            }
        }
        
        internal static string DisplayNameIsNotInput {
            get {
                return ResourceManager.GetString("DisplayNameIsNotInput", resourceCulture);
            }
        }
        
        internal static string DownloadCancelMessage {
            get {
                return ResourceManager.GetString("DownloadCancelMessage", resourceCulture);
            }
        }
        
        internal static string DownLoadMessage {
            get {
                return ResourceManager.GetString("DownLoadMessage", resourceCulture);
            }
        }
        
        internal static string EMsg_Check_NG {
            get {
                return ResourceManager.GetString("EMsg_Check_NG", resourceCulture);
            }
        }
        
        internal static string EMsg_ID_NG {
            get {
                return ResourceManager.GetString("EMsg_ID_NG", resourceCulture);
            }
        }
        
        internal static string EMsg_ItemCount_NG {
            get {
                return ResourceManager.GetString("EMsg_ItemCount_NG", resourceCulture);
            }
        }
        
        internal static string EMsg_ItemMove_NG {
            get {
                return ResourceManager.GetString("EMsg_ItemMove_NG", resourceCulture);
            }
        }
        
        internal static string EMsg_Tab_NG {
            get {
                return ResourceManager.GetString("EMsg_Tab_NG", resourceCulture);
            }
        }
        
        internal static string EMsg_Tab_NG_Param {
            get {
                return ResourceManager.GetString("EMsg_Tab_NG_Param", resourceCulture);
            }
        }
        
        internal static string EMsg_TabData_NG {
            get {
                return ResourceManager.GetString("EMsg_TabData_NG", resourceCulture);
            }
        }
        
        internal static string EMsg_TabData_NG_Param {
            get {
                return ResourceManager.GetString("EMsg_TabData_NG_Param", resourceCulture);
            }
        }
        
        internal static string ErrorConfigurationItemDisplayUpdate {
            get {
                return ResourceManager.GetString("ErrorConfigurationItemDisplayUpdate", resourceCulture);
            }
        }
        
        internal static string ErrorScan {
            get {
                return ResourceManager.GetString("ErrorScan", resourceCulture);
            }
        }
        
        internal static string FileNothing {
            get {
                return ResourceManager.GetString("FileNothing", resourceCulture);
            }
        }
        
        internal static string FilePathIsNotInput {
            get {
                return ResourceManager.GetString("FilePathIsNotInput", resourceCulture);
            }
        }
        
        internal static string FunctionCannotBeExecuted {
            get {
                return ResourceManager.GetString("FunctionCannotBeExecuted", resourceCulture);
            }
        }
        
        internal static string FunctionIsNotSpecified {
            get {
                return ResourceManager.GetString("FunctionIsNotSpecified", resourceCulture);
            }
        }
        
        internal static string ImportCheck {
            get {
                return ResourceManager.GetString("ImportCheck", resourceCulture);
            }
        }
        
        internal static string ImportCheck_Param {
            get {
                return ResourceManager.GetString("ImportCheck_Param", resourceCulture);
            }
        }
        
        internal static string ImportParameterCsvCaption {
            get {
                return ResourceManager.GetString("ImportParameterCsvCaption", resourceCulture);
            }
        }
        
        internal static string ImportParameterCsvMessage {
            get {
                return ResourceManager.GetString("ImportParameterCsvMessage", resourceCulture);
            }
        }
        
        internal static string InvalidFilepath {
            get {
                return ResourceManager.GetString("InvalidFilepath", resourceCulture);
            }
        }
        
        internal static string InvalidInitialDirectory {
            get {
                return ResourceManager.GetString("InvalidInitialDirectory", resourceCulture);
            }
        }
        
        internal static string MonitorCountError {
            get {
                return ResourceManager.GetString("MonitorCountError", resourceCulture);
            }
        }
        
        internal static string MonitorCycleError {
            get {
                return ResourceManager.GetString("MonitorCycleError", resourceCulture);
            }
        }
        
        internal static string MonitorCycleRangeError {
            get {
                return ResourceManager.GetString("MonitorCycleRangeError", resourceCulture);
            }
        }
        
        internal static string MonitorDataError {
            get {
                return ResourceManager.GetString("MonitorDataError", resourceCulture);
            }
        }
        
        internal static string MonitorGraphCountError {
            get {
                return ResourceManager.GetString("MonitorGraphCountError", resourceCulture);
            }
        }
        
        internal static string MonitorInfoError {
            get {
                return ResourceManager.GetString("MonitorInfoError", resourceCulture);
            }
        }
        
        internal static string MonitorInfoUnmatch {
            get {
                return ResourceManager.GetString("MonitorInfoUnmatch", resourceCulture);
            }
        }
        
        internal static string MonitorInfoUnmatchItem {
            get {
                return ResourceManager.GetString("MonitorInfoUnmatchItem", resourceCulture);
            }
        }
        
        internal static string MonitorRangeError {
            get {
                return ResourceManager.GetString("MonitorRangeError", resourceCulture);
            }
        }
        
        internal static string MonitorSetDeviceCheck {
            get {
                return ResourceManager.GetString("MonitorSetDeviceCheck", resourceCulture);
            }
        }
        
        internal static string NoChannelInDevice {
            get {
                return ResourceManager.GetString("NoChannelInDevice", resourceCulture);
            }
        }
        
        internal static string NoCommunicationDTMs {
            get {
                return ResourceManager.GetString("NoCommunicationDTMs", resourceCulture);
            }
        }
        
        internal static string NoCommunicationsForDevice {
            get {
                return ResourceManager.GetString("NoCommunicationsForDevice", resourceCulture);
            }
        }
        
        internal static string NoDeviceByScan {
            get {
                return ResourceManager.GetString("NoDeviceByScan", resourceCulture);
            }
        }
        
        internal static string NoDeviceDTMs {
            get {
                return ResourceManager.GetString("NoDeviceDTMs", resourceCulture);
            }
        }
        
        internal static string NoDevicesForCommunication {
            get {
                return ResourceManager.GetString("NoDevicesForCommunication", resourceCulture);
            }
        }
        
        internal static string NoPrintItemMessage {
            get {
                return ResourceManager.GetString("NoPrintItemMessage", resourceCulture);
            }
        }
        
        internal static string NotificationTemplateApplied {
            get {
                return ResourceManager.GetString("NotificationTemplateApplied", resourceCulture);
            }
        }
        
        internal static string ParameterReadDeviceError {
            get {
                return ResourceManager.GetString("ParameterReadDeviceError", resourceCulture);
            }
        }
        
        internal static string ProtocolMismatch {
            get {
                return ResourceManager.GetString("ProtocolMismatch", resourceCulture);
            }
        }
        
        internal static string ProtocolSelect {
            get {
                return ResourceManager.GetString("ProtocolSelect", resourceCulture);
            }
        }
        
        internal static string RangeError {
            get {
                return ResourceManager.GetString("RangeError", resourceCulture);
            }
        }
        
        internal static string ScanBusyMessage {
            get {
                return ResourceManager.GetString("ScanBusyMessage", resourceCulture);
            }
        }
        
        internal static string ScanCloseCheck {
            get {
                return ResourceManager.GetString("ScanCloseCheck", resourceCulture);
            }
        }
        
        internal static string ScanMessage {
            get {
                return ResourceManager.GetString("ScanMessage", resourceCulture);
            }
        }
        
        internal static string TemplateConvertRequired {
            get {
                return ResourceManager.GetString("TemplateConvertRequired", resourceCulture);
            }
        }
        
        internal static string TemplateNoConvertible {
            get {
                return ResourceManager.GetString("TemplateNoConvertible", resourceCulture);
            }
        }
        
        internal static string UIFrameworkIsNotAvailable {
            get {
                return ResourceManager.GetString("UIFrameworkIsNotAvailable", resourceCulture);
            }
        }
        
        internal static string UploadCancelMessage {
            get {
                return ResourceManager.GetString("UploadCancelMessage", resourceCulture);
            }
        }
        
        internal static string UpLoadMessage {
            get {
                return ResourceManager.GetString("UpLoadMessage", resourceCulture);
            }
        }
        
        internal static string ValueError {
            get {
                return ResourceManager.GetString("ValueError", resourceCulture);
            }
        }
    }
}
