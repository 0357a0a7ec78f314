using System;
using System.Collections.Generic;

namespace Draviria.Integration
{
    /// <summary>
    /// 監視情報の取得状態を通知する
    /// </summary>
    public interface IProcessObserver
    {
        /// <summary>
        /// プロセスデータ更新
        /// </summary>
        event EventHandler<EventArgs> DataChanged;

        /// <summary>
        /// プロセス情報取得完了
        /// </summary>
        event EventHandler<EventArgs> TimeUpped;

        /// <summary>
        /// 最新の計測値
        /// </summary>
        IDictionary<string, IDictionary<string, object>> LastValues { get; }

        /// <summary>
        /// 記録してきたプロセス情報
        /// リスト：時系列のプロセス情報
        /// キー：機器システムタグ
        /// バリュー：特定機器の特定時刻のプロセス情報
        /// </summary>
        IDictionary<string, IList<IMeasurementRecord>> Records { get; }

        /// <summary>
        /// 常時監視の状態
        /// "Not started","Started","Observing","Stopping","Stopped","Ended"
        /// </summary>
        string ObservingStatus { get; }

        /// <summary>
        /// プロセスオブザーバを開放する
        /// </summary>
        void Release();

        /// <summary>
        /// 指定機器の取得可能パラメータ項目を取得する
        /// 取得可能、とは機器が取得に対応していること
        /// 取得可否は通信状態や機器側の設定に依存しない
        /// </summary>
        /// <param name="systemTag">機器のシステムタグ</param>
        /// <returns>キー：パラメータ識別子、バリュー：パラメータ</returns>
        IDictionary<string, IParameterItemInfo> GetItemList(string systemTag);


        /// <summary>
        /// 指定機器の取得可能パラメータグループに属するパラメータを取得する
        /// </summary>
        /// <param name="systemTag">機器のシステムタグ</param>
        /// <param name="groupname">パラメータグループ名称</param>
        /// <returns>キー：パラメータ識別子、バリュー：パラメータ</returns>
        IDictionary<string, IParameterItemInfo> GetItemListInGroup(string systemTag, string groupname);

        /// <summary>
        /// 指定機器が属するパラメータグループを取得する
        /// </summary>
        /// <param name="systemTag">機器のシステムタグ</param>
        /// <returns>パラメータグループ</returns>
        IList<string> GetGroupList(string systemTag);

        /// <summary>
        /// 常時監視を開始する
        /// </summary>
        /// <param name="req">キー：機器のシステムタグ、バリュー：常時監視したいパラメータ識別子</param>
        /// <param name="periodms">システムが取得する周期（ミリ秒）</param>
        bool StartObserving(IDictionary<string, ICollection<string>> req, int periodms);

        /// <summary>
        /// 常時監視を終了する
        /// </summary>
        void StopObseving();
    }
}
