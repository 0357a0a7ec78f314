using System;
using System.Collections.Generic;

namespace Draviria.Integration
{
    /// <summary>
    /// 計測情報（１回分）のインターフェース
    /// </summary>
    public interface IMeasurementRecord
    {
        /// <summary>
        /// タイムスタンプ
        /// </summary>
        DateTime TimeStamp { get;}

        /// <summary>
        /// 変数リスト（キー：変数名、バリュー：値）
        /// </summary>
        IDictionary<string, object> ProcessValue { get; }
    }
}
