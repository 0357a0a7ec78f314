using System.Collections.Generic;

namespace Draviria.Integration
{
    /// <summary>
    /// ネットワークレイヤインターフェース
    /// </summary>
    public interface IChannel
    {
        #region プロパティ
        /// <summary>
        /// ネットワークレイヤタグ
        /// </summary>
        string ChannelTag { get; set; }

        /// <summary>
        /// 表示名称
        /// </summary>
        string DisplayName { get; set; }

        /// <summary>
        /// サポート可能プロトコル
        /// </summary>
        IList<string> SupportedProtocolNames { get; }

        /// <summary>
        /// ネットワークレイヤ情報
        /// </summary>
        object ChannelData { get; }

        /// <summary>
        /// 親機器
        /// </summary>
        IDevice Parent { get; }

        /// <summary>
        /// スキャン中
        /// </summary>
        bool IsScanning { get; }

        /// <summary>
        /// プログレスバーのタイトル
        /// </summary>
        string ProgressTitle { get; }

        /// <summary>
        /// プログレスバーのパーセント
        /// </summary>
        short ProgressCurrentPercent { get; }

        /// <summary>
        /// プログレスバーの表示状態
        /// </summary>
        bool ProgressVisible { get; }

        /// <summary>
        /// 機器リスト
        /// </summary>
        IList<IDevice> Devices { get; }
        #endregion

        #region メソッド
        /// <summary>
        /// 機器追加
        /// </summary>
        /// <param name="device">機器</param>
        void AddDevice(IDevice device);

        /// <summary>
        /// 機器挿入
        /// </summary>
        /// <param name="index">挿入位置</param>
        /// <param name="device">機器</param>
        void InsertDevice(int index, IDevice device);

        /// <summary>
        /// 機器順序の変更
        /// </summary>
        /// <param name="device">機器</param>
        /// <param name="index">機器順序</param>
        void ChangeDeviceOrder(IDevice device, int index);

        /// <summary>
        /// 機器削除
        /// </summary>
        /// <param name="device">機器</param>
        void DeleteDevice(IDevice device);

        /// <summary>
        /// スキャン時コールバック
        /// </summary>
        void NotifyScanStart();

        /// <summary>
        /// スキャン終了時コールバック
        /// </summary>
        void NotifyScanFinish();

        /// <summary>
        /// プログレスバー表示消去
        /// </summary>
        void ClearProgress();

        /// <summary>
        /// プログレスバー表示
        /// </summary>
        /// <param name="title">タイトル</param>
        /// <param name="currentPercent">パーセント</param>
        /// <param name="visible">表示の有無</param>
        void NotifyProgress(string title, short currentPercent, bool visible);

        /// <summary>
        /// スキャンのキャンセル
        /// </summary>
        void NotifyScanCancel();
        #endregion
    }
}
