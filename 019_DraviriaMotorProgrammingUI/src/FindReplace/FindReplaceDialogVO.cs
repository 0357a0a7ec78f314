/*
 * Holds the combined state of the find/replace dialog: which tab is active, the settings of each
 * tab, and a form name. GetFindTarget and GetFindString read from the find tab's VO when
 * IsSearchTabSelected is true and from the replace tab's VO otherwise, while GetReplaceStirng
 * always reads the replace tab's VO. The copy constructor builds new FindDialogVO and
 * ReplaceDialogVO instances from the source, so changing the copy's nested objects does not affect
 * the original.
 */
namespace Draviria.MotorProgrammingUI.FindReplace
{
    /// <summary>
    /// FindReplaceDialogに表示されるVO
    /// </summary>
    public class FindReplaceDialogVO
    {
        /// <summary>検索タブが選択されているか</summary>
        public bool IsSearchTabSelected;
        /// <summary>FindDialogのVO</summary>
        public FindDialogVO FindDialogVO;
        /// <summary>ReplaceDialogのVO</summary>
        public ReplaceDialogVO ReplaceDialogVO;
        /// <summary>フォーム名称</summary>
        public string FormName;
        
        /// <summary>
        /// デフォルトコンストラクタ
        /// </summary>
        public FindReplaceDialogVO()
        {
            IsSearchTabSelected = false;
            FindDialogVO = new FindDialogVO();
            ReplaceDialogVO = new ReplaceDialogVO();
            FormName = "";
        }
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="isSearchTabSelected">検索タブが選択されているか</param>
        /// <param name="findDialogVO">FindDialogのVO</param>
        /// <param name="replaceDialogVO">ReplaceDialogのVO</param>
        /// <param name="formName">フォーム名称</param>
        public FindReplaceDialogVO(bool isSearchTabSelected, FindDialogVO findDialogVO, 
            ReplaceDialogVO replaceDialogVO, string formName)
        {
            IsSearchTabSelected = isSearchTabSelected;
            // The given VO references are stored as they are and stay shared with the caller; null
            // is accepted here but makes the getters throw NullReferenceException later.
            FindDialogVO = findDialogVO;
            ReplaceDialogVO = replaceDialogVO;
            FormName = formName;
        }
        /// <summary>
        /// インスタンスをコピーするコンストラクタ
        /// </summary>
        /// <param name="inVo">コピー元の値</param>
        public FindReplaceDialogVO(FindReplaceDialogVO inVo)
        {
            IsSearchTabSelected = inVo.IsSearchTabSelected;
            FindDialogVO = new FindDialogVO(inVo.FindDialogVO);
            // ReplaceDialogVO's copy constructor reads inVo's fields directly, so a null
            // ReplaceDialogVO in the source throws here.
            ReplaceDialogVO = new ReplaceDialogVO(inVo.ReplaceDialogVO);
            FormName = inVo.FormName;
        }
        /// <summary>ダイアログで設定されたxxxDialogVO(Find or Replace)から検索対象を取得する
        /// </summary>
        /// <returns>ダイアログで設定された検索対象</returns>
        public string GetFindTarget()
        {
            string val = "";

            // Example: with IsSearchTabSelected false, the replace tab's SearchTarget is returned
            // even if the find tab holds a different target.
            if (IsSearchTabSelected)
            {
                val = FindDialogVO.SearchTarget;
            }
            else
            {
                val = ReplaceDialogVO.SearchTarget;
            }
            return val;
        }
        /// <summary>
        /// ダイアログで設定されたxxxDialogVO(Find or Replace)から検索文字列を取得する
        /// </summary>
        /// <returns>ダイアログで設定された検索文字列</returns>
        public string GetFindString()
        {
            string val = "";

            if (IsSearchTabSelected)
            {
                val = FindDialogVO.SearchStirng;
            }
            else
            {
                val = ReplaceDialogVO.SearchStirng;
            }
            return val;
        }
        /// <summary>
        /// ダイアログで設定されたReplaceDialogVOから置換文字列を取得する
        /// </summary>
        /// <returns>ダイアログで設定された置換文字列</returns>
        public string GetReplaceStirng()
        {
            return ReplaceDialogVO.ReplaceStirng;
        }
    }
}
