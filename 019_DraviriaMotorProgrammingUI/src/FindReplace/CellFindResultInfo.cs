using System.Drawing;

namespace Draviria.MotorProgrammingUI.FindReplace
{
    /// <summary>
    /// Cell検索結果格納クラス
    /// </summary>
    public class CellFindResultInfo
    {
        /// <summary>カーソルが停止したか true:カーソルが停止した</summary>
        public bool IsStayed;
        /// <summary>停止したセルの位置情報</summary>
        public Point Cell;

        /// <summary>
        /// デフォルトコンストラクタ
        /// </summary>
        public CellFindResultInfo()
        {
            // Default means the cursor did not stop, with the cell at the origin point (0, 0).
            IsStayed = false;
            Cell = new Point();
        }
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="isStayed">カーソルが停止したか</param>
        /// <param name="cell">停止したセルの位置情報</param>
        public CellFindResultInfo(bool isStayed, Point cell)
        {
            IsStayed = isStayed;
            Cell = cell;
        }
    }
}
