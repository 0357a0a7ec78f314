using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Draviria.Integration
{
    /// <summary>
    /// 機能インターフェース
    /// </summary>
    public interface IFunction
    {
        #region プロパティ
        /// <summary>
        /// 機能コマンドの種類
        /// </summary>
        FunctionTypes Type { get;}

        /// <summary>
        /// 機能コマンドID
        /// </summary>
        string ID { get;}

        /// <summary>
        /// 機能アプリケーションＩＤ
        /// </summary>
        string ApplicationId { get; }

        /// <summary>
        /// 機能コマンド名称
        /// </summary>
        string Name { get;}

        /// <summary>
        /// 表示ラベル
        /// </summary>
        string Label { get;}

        /// <summary>
        /// ヘルプ説明
        /// </summary>
        string Help { get;}

        /// <summary>
        /// アイコン
        /// </summary>
        Icon Icon { get;}

        /// <summary>
        /// セパレータ
        /// </summary>
        bool Separator { get;}

        /// <summary>
        /// 隠し装置
        /// </summary>
        bool Hidden { get;}

        /// <summary>
        /// 有効
        /// </summary>
        bool Enabled { get;}

        /// <summary>
        /// マーク付
        /// </summary>
        bool Checked { get;}

        /// <summary>
        /// GUI 有り
        /// </summary>
        bool HasGui { get;}

        /// <summary>
        /// ドキュメントパス
        /// </summary>
        string DocumentPath { get;}

        /// <summary>
        /// 子機能群
        /// </summary>
        IList<IFunction> SubFunctions { get;}

        /// <summary>
        /// 配下の全機能
        /// </summary>
        IList<IFunction> AllSubFunctions { get; }
        #endregion

        #region メソッド
        /// <summary>
        /// 作成
        /// </summary>
        /// <param name="toolStripMenuItem">ToolStripMenu</param>
        IList<ToolStripMenuItem> SetFunctionMenu(ToolStripMenuItem toolStripMenuItem);

        #endregion
    }
}
