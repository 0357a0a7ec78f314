using System.Collections.Generic;

namespace Draviria.Integration
{
    /// <summary>
    /// パラメータ情報のインターフェース
    /// </summary>
    public interface IParameterItemInfo
    {
        #region プロパティ
        /// <summary>
        /// パラメータ名
        /// </summary>
        string Name { get;set;}

        /// <summary>
        /// ラベル名
        /// </summary>
        string Label { get;}

        /// <summary>
        /// パラメータ識別子
        /// </summary>
        string Id { get;set;}

        /// <summary>
        /// データタイプ
        /// </summary>
        string DataType { get;}

        /// <summary>
        /// タイプ
        /// </summary>
        string ItemType { get; }

        /// <summary>
        /// 説明
        /// </summary>
        string Descriptor { get;}

        /// <summary>
        /// 読み込み権限
        /// </summary>
        int ReadAccess { get;}

        /// <summary>
        /// 書き込み権限
        /// </summary>
        int WriteAccess { get;}

        /// <summary>
        /// 属性情報
        /// </summary>
        IList<string> ItemKind { get; }

        /// <summary>
        /// 単位
        /// </summary>
        string UnitName { get;set;}

        /// <summary>
        /// 下限値域
        /// </summary>
        object LowerRange { get;set;}

        /// <summary>
        /// 下限値域（値域型情報）
        /// </summary>
        object LowerRangeValue { get;}

        /// <summary>
        /// 上限値域
        /// </summary>
        object UpperRange { get;set;}

        /// <summary>
        /// 上限値域（値域型情報）
        /// </summary>
        object UpperRangeValue { get;}
        #endregion

        #region メソッド

        /// <summary>
        /// 列挙型インデックス取得
        /// </summary>
        uint GetEnumerationIndex(string enumerationString);

        #endregion
    }
}
