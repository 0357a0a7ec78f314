using System.Drawing;

namespace Draviria.MotorProgrammingUI.FindReplace
{
    /// <summary>
    /// 検索位置のセル情報
    /// </summary>
    public class FindedPositionCellInfo
    {
        #region メンバ
        /// <summary>
        /// 文章
        /// </summary>
        public string Text;
        /// <summary>
        /// セル位置
        /// </summary>
        public Point CellPoint; 
        #endregion

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public FindedPositionCellInfo()
        {
            // The default instance has empty text and a cell at (0, 0), so it is never
            // null-valued.
            Text = "";
            CellPoint = new Point();
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="text">文章</param>
        /// <param name="cell">セル位置</param>
        public FindedPositionCellInfo(string text, Point cell)
        {
            Text = text;
            CellPoint = cell;
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="info">コピーするインスタンス</param>
        public FindedPositionCellInfo(FindedPositionCellInfo info)
        {
            Text = info.Text;
            // Point is a struct, so this copy already holds its own X and Y; changing the copy's
            // CellPoint never alters the source. A null info throws NullReferenceException.
            CellPoint = new Point(info.CellPoint.X, info.CellPoint.Y);
        }
    }
}
