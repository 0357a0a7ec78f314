namespace Draviria.MotorProgrammingUI.FindReplace
{
    /// <summary>
    /// 検索対象種別
    /// </summary>
    public class FindTargetTypes
    {
        /// <summary>
        /// プログラム全て
        /// </summary>
        public const string AllPrograms = "AllPrograms";
        /// <summary>
        /// データ全て
        /// </summary>
        public const string AllDatas = "AllDatas";
    }
}
