/*
 * Holds the replace tab's search string, replacement string and search target as plain public
 * fields, each defaulting to an empty string.
 */
namespace Draviria.MotorProgrammingUI.FindReplace
{
	/// <summary>
    /// ReplaceDialogに表示されるVO
	/// </summary>
    public class ReplaceDialogVO
	{
		/// <summary>検索文字列</summary>
		public string SearchStirng;
		/// <summary>置換文字列</summary>
		public string ReplaceStirng;
		/// <summary>検索対象</summary>
		public string SearchTarget;

        /// <summary>
        /// デフォルトコンストラクタ
        /// </summary>
        public ReplaceDialogVO()
        {
            SearchStirng = "";
            ReplaceStirng = "";
            SearchTarget = "";
        }
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="searchStirng">検索文字列</param>
        /// <param name="replaceStirng">置換文字列</param>
        /// <param name="searchTarget">検索対象</param>
        public ReplaceDialogVO(string searchStirng, string replaceStirng, 
            string searchTarget)
        {
            // Values are stored unchecked, so a null argument stays null rather than becoming an
            // empty string.
            SearchStirng = searchStirng;
            ReplaceStirng = replaceStirng;
            SearchTarget = searchTarget;
        }
        /// <summary>
        /// インスタンスをコピーするコンストラクタ
        /// </summary>
        /// <param name="inVo">コピー元の値</param>
        public ReplaceDialogVO(ReplaceDialogVO inVo)
        {
            // Copies field by field; strings are immutable, so the copy is independent of inVo
            // afterwards, and a null inVo throws NullReferenceException.
            SearchStirng = inVo.SearchStirng;
            ReplaceStirng = inVo.ReplaceStirng;
            SearchTarget = inVo.SearchTarget;
        }
	}
}
