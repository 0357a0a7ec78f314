using System.Collections.Generic;
using Draviria.DtmCustomInterface;

namespace Draviria.Integration
{
    /// <summary>
    /// パラメータリストインターフェース
    /// </summary>
    public interface IParameterList
    {
        #region プロパティ
        /// <summary>
        /// パラメータグループ名
        /// </summary>
        string Name { get; }

        /// <summary>
        /// パラメータグループ説明
        /// </summary>
        string Descriptor { get; }

        /// <summary>
        /// パラメータリスト
        /// </summary>
        IList<IParameter> Parameters { get; }

        /// <summary>
        /// 子パラメータグループ
        /// </summary>
        IList<IParameterList> Children { get; }

        /// <summary>
        /// DTM 独自パラメータリスト
        /// </summary>
        object DtmVariables { get; }
        #endregion

        #region メソッド

        /// <summary>
        /// パラメータ取得
        /// </summary>
        /// <param name="parameterName">パラメータ名</param>
        /// <returns>パラメータ</returns>
		IParameter GetParameter(string parameterName);

        /// <summary>
        /// 現在値のディクショナリ
        /// </summary>
        /// <returns>パラメータID→現在値</returns>
        IDictionary<string, string> GetCurrentValues();
        #endregion
    }
}
