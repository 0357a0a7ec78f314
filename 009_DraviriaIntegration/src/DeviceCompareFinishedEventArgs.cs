namespace Draviria.Integration
{
    /// <summary>
    /// パラメータ比較終了イベント引数
    /// </summary>
    public class DeviceCompareFinishedEventArgs : DeviceUploadDownloadFinishedEventArgs
    {
        /// <summary>
        /// パラメータ比較結果情報
        /// </summary>
        private CompareResult[] mCompareResults;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public DeviceCompareFinishedEventArgs(IDevice device, CompareResult[] compareResults)
            : base(device)
        {
            // The array is kept by reference, not copied, so changes made through CompareResults
            // are shared by every handler.
            mCompareResults = compareResults;
        }

        /// <summary>
        /// パラメータ比較結果情報
        /// </summary>
        public CompareResult[] CompareResults
        {
            // May be null or empty, since the constructor accepts either; callers should check
            // before iterating.
            get { return mCompareResults; }
        }
    }

    /// <summary>
    /// パラメータ比較結果情報
    /// </summary>
    public struct CompareResult
    {
        /// <summary>
        /// パラメータ名
        /// </summary>
        public string ParameterName;

        /// <summary>
        /// 差異情報
        /// </summary>
        public string Descriptor;
    }
}
