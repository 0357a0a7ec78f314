namespace Draviria.MotorProgrammingUI.Properties {
    using System;
    
    
    /// <summary>
    ///   指定されたカルチャ、リソースの種類に厳密に型指定されたリソース検索用クラスです。
    /// </summary>
    // このクラスは StronglyTypedResourceBuilder クラスが ResGen
    // または Visual Studio のようなツールを使用して自動生成されました。
    // メンバーを追加または削除するには、.ResX ファイルを編集して、/str オプションと共に
    // ResGen を実行し直すか、または VS プロジェクトをビルドし直します。
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Strings {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Strings() {
        }
        
        /// <summary>
        ///   このクラスによって使用されているキャッシュされた ResourceManager インスタンスを返します。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Draviria.MotorProgrammingUI.Properties.Strings", typeof(Strings).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   厳密に型指定されたこのリソース クラスを使用して、すべての resource lookup の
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
        ///   {0} が見つかりました。 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string AllFindCount {
            get {
                return ResourceManager.GetString("AllFindCount", resourceCulture);
            }
        }
        
        /// <summary>
        ///   2 進数として認識できる半角英数入力は、32 桁までです。 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string BinaryNumberDigitsOverMesssage {
            get {
                return ResourceManager.GetString("BinaryNumberDigitsOverMesssage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   2 進数で入力してください。 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string BinaryNumberInvalid {
            get {
                return ResourceManager.GetString("BinaryNumberInvalid", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Byte に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string Byte {
            get {
                return ResourceManager.GetString("Byte", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Bytes に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string Bytes {
            get {
                return ResourceManager.GetString("Bytes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   キャンセル に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string Cancel {
            get {
                return ResourceManager.GetString("Cancel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   算出不能 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string CannotCalculate {
            get {
                return ResourceManager.GetString("CannotCalculate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   過度の参照は行えません。 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string CannotDubleReference {
            get {
                return ResourceManager.GetString("CannotDubleReference", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Clear に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string Clear {
            get {
                return ResourceManager.GetString("Clear", resourceCulture);
            }
        }
        
        /// <summary>
        ///   「クリア」しますか ? に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string ClearStarting {
            get {
                return ResourceManager.GetString("ClearStarting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   csvファイル (*.csv) に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string CsvFilter {
            get {
                return ResourceManager.GetString("CsvFilter", resourceCulture);
            }
        }
        
        /// <summary>
        ///   dataファイル (mp) に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string DataTitle {
            get {
                return ResourceManager.GetString("DataTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Motor Programming に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string DeviceName {
            get {
                return ResourceManager.GetString("DeviceName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ダウンロード に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string DownLoad {
            get {
                return ResourceManager.GetString("DownLoad", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ダウンロード中 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string DownLoading {
            get {
                return ResourceManager.GetString("DownLoading", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Error に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string Error {
            get {
                return ResourceManager.GetString("Error", resourceCulture);
            }
        }
        
        /// <summary>
        ///   検索 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string FindString {
            get {
                return ResourceManager.GetString("FindString", resourceCulture);
            }
        }
        
        /// <summary>
        ///   処理終了 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string Finished {
            get {
                return ResourceManager.GetString("Finished", resourceCulture);
            }
        }
        
        /// <summary>
        ///   16 進数として認識できる半角英数入力は、8 桁までです。 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string HexNumberDigitsOverMesssage {
            get {
                return ResourceManager.GetString("HexNumberDigitsOverMesssage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   16 進数で入力してください。\n0x で始まる場合は 16 進数として解釈されます。 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string HexNumberInvalid {
            get {
                return ResourceManager.GetString("HexNumberInvalid", resourceCulture);
            }
        }
        
        /// <summary>
        ///   入力された値が範囲外です。 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string IllegalRange {
            get {
                return ResourceManager.GetString("IllegalRange", resourceCulture);
            }
        }
        
        /// <summary>
        ///   2 進数で入力してください。\n入力された値が範囲外です。 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string IllegalRangeInputBinaryData {
            get {
                return ResourceManager.GetString("IllegalRangeInputBinaryData", resourceCulture);
            }
        }
        
        /// <summary>
        ///   16 進数で入力してください。\n0x で始まる場合は 16 進数として解釈されます。\n入力された値が範囲外です。 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string IllegalRangeInputHexData {
            get {
                return ResourceManager.GetString("IllegalRangeInputHexData", resourceCulture);
            }
        }
        
        /// <summary>
        ///   {0} から {1} までの値を入力して下さい。 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string IllegalRangeMessage {
            get {
                return ResourceManager.GetString("IllegalRangeMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   入力されたデータが不正 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string InputDataUnjust {
            get {
                return ResourceManager.GetString("InputDataUnjust", resourceCulture);
            }
        }
        
        /// <summary>
        ///   計算式が不正です に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string InvalidComputationFormula {
            get {
                return ResourceManager.GetString("InvalidComputationFormula", resourceCulture);
            }
        }
        
        /// <summary>
        ///   変数の値が、各桁選択時の表示範囲を超えています。 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string InvalidVariableData {
            get {
                return ResourceManager.GetString("InvalidVariableData", resourceCulture);
            }
        }
        
        /// <summary>
        ///   新しい {0} 以上に修正してください。 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string InvalidVariableName {
            get {
                return ResourceManager.GetString("InvalidVariableName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   最大サイズ に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string MaxSize {
            get {
                return ResourceManager.GetString("MaxSize", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Program Editor に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string ProgramEditorCaption {
            get {
                return ResourceManager.GetString("ProgramEditorCaption", resourceCulture);
            }
        }
        
        /// <summary>
        ///   プログラム情報取得に失敗しました。 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string ProgramInfoFailed {
            get {
                return ResourceManager.GetString("ProgramInfoFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   指定されたプログラムはサポートされていません。 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string ProgramNotSupported {
            get {
                return ResourceManager.GetString("ProgramNotSupported", resourceCulture);
            }
        }
        
        /// <summary>
        ///   置換 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string ReplaceString {
            get {
                return ResourceManager.GetString("ReplaceString", resourceCulture);
            }
        }
        
        /// <summary>
        ///   タスク に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string Task {
            get {
                return ResourceManager.GetString("Task", resourceCulture);
            }
        }
        
        /// <summary>
        ///   全体サイズ に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string TotalSize {
            get {
                return ResourceManager.GetString("TotalSize", resourceCulture);
            }
        }
        
        /// <summary>
        ///   アップロード に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string UpLoad {
            get {
                return ResourceManager.GetString("UpLoad", resourceCulture);
            }
        }
        
        /// <summary>
        ///   アップロード中 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        internal static string UpLoading {
            get {
                return ResourceManager.GetString("UpLoading", resourceCulture);
            }
        }
    }
}
