/*
 * Carries the settings for creating a search dialog: find/replace callbacks, the program and data
 * tab name lists, the search target, whether the search tab starts selected, and the initial
 * search string. The constructor fills only the strings and the flag.
 */
using System;
using System.Collections.Generic;
using Draviria.MotorProgrammingUI.FindReplace;
using Syritia.Components.CustomMultiTabControlSpace;

namespace Draviria.MotorProgrammingUI.FindReplace
{
    /// <summary>
    /// 検索ダイアログ生成情報
    /// </summary>
    public class SearchDialogCreateInfo
    {
        /// <summary>
        /// コールバック
        /// </summary>
        public List<ProgrammingEditor.FindReplaceCallback> Callbacks;
        /// <summary>
        /// タブ名前リスト（プログラム）
        /// </summary>
        public List<KeyValuePair<String, String>> ProgramTabNameList;
        /// <summary>
        /// タブ名前リスト（データ）
        /// </summary>
        public List<KeyValuePair<String, String>> DataTabNameList;
        /// <summary>
        /// 検索対象
        /// </summary>
        public string Target;
        /// <summary>
        /// 検索タブ選択フラグ
        /// </summary>
        public bool IsSearchTabSelected;
        /// <summary>
        /// 検索文字
        /// </summary>
        public string SearchStirng;

        /// <summary>
        /// Callbacks, ProgramTabNameList and DataTabNameList are not created here and stay null
        /// until a caller assigns them.
        /// </summary>
        public SearchDialogCreateInfo()
        {
            // Target and SearchStirng start empty rather than null.
            Target = "";
            IsSearchTabSelected = false;
            SearchStirng = "";
        }
    }
}
