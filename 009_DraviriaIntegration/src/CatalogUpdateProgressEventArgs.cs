using System;

namespace Draviria.Integration
{
    /// <summary>
    /// Immutable snapshot of a catalog update's progress, so handlers see the values as they were
    /// when the event was raised.
    /// </summary>
    public class CatalogUpdateProgressEventArgs : EventArgs
    {
        /// <summary>
        /// タイトル
        /// </summary>
        private string mTitle;

        /// <summary>
        /// パーセント
        /// </summary>
        private short mCurrentPercent;

        /// <summary>
        /// 表示の有無
        /// </summary>
        private bool mVisible;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public CatalogUpdateProgressEventArgs(string title, short currentPercent, bool visible)
        {
            mTitle = title;
            // CurrentPercent is a short and is stored without range checking, so values outside 0
            // to 100 pass through unchanged.
            mCurrentPercent = currentPercent;
            // Visible lets the same event hide the progress display as well as update it.
            mVisible = visible;
        }

        /// <summary>
        /// タイトル
        /// </summary>
        public string Title
        {
            get { return mTitle; }
        }

        /// <summary>
        /// パーセント
        /// </summary>
        public short CurrentPercent
        {
            get { return mCurrentPercent; }
        }

        /// <summary>
        /// 表示の有無
        /// </summary>
        public bool Visible
        {
            get { return mVisible; }
        }
    }
}
