using System;

namespace Draviria.Integration
{
    /// <summary>
    /// パラメータ変更イベント引数
    /// </summary>
    public class ParameterChangedEventArgs : EventArgs
    {
        /// <summary>
        /// 変更種類
        /// </summary>
        private ParameterChangeType mChangeType;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ParameterChangedEventArgs(ParameterChangeType changeType)
        {
            // The change type is stored privately with no public getter, so handlers cannot read
            // which kind of change occurred.
            mChangeType = changeType;
        }
    }
}
