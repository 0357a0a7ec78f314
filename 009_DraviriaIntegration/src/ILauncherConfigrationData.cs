namespace Draviria.Integration
{
    /// <summary>
    /// アプリ定義中間ファイルのインターフェース
    /// </summary>
    public interface ILauncherConfigrationData
    {
        /// <summary>
        /// SEQ番号
        /// </summary>
        int No { get; set; }

        /// <summary>
        /// 表示名称
        /// </summary>
        string DisplayName { get; set; }

        /// <summary>
        /// 起動時のexeのファイルパス
        /// </summary>
        string ExecFilePath { get; set; }

        /// <summary>
        /// 起動時にexeに渡す引数
        /// </summary>
        string Argument { get; set; }

        /// <summary>
        /// exeに渡す実行ディレクトリー
        /// </summary>
        string DefaultDirectory { get; set; }
    }
}
