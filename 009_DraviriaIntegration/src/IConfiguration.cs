using System;
using System.Collections.Generic;

namespace Draviria.Integration
{
    /// <summary>
    /// ネットワーク構成情報インターフェース
    /// </summary>
    public interface IConfiguration
    {
        #region イベント
        /// <summary>
        /// 構成情報変更
        /// </summary>
        event EventHandler ConfigurationChanged;

        /// <summary>
        /// オンライン状態の変化
        /// </summary>
        event EventHandler<OnlineStatusChangedEventArgs> OnlineStatusChanged;

        /// <summary>
        /// 機器状態の更新
        /// </summary>
        event EventHandler<OnlineStatusChangedEventArgs> DeviceStatusChanged;

        /// <summary>
        /// スキャン終了
        /// </summary>
        event EventHandler<ScanFinishedEventArgs> ScanFinished;

        /// <summary>
        /// ダウンロード終了
        /// </summary>
        event EventHandler<DeviceUploadDownloadFinishedEventArgs> DownloadFinished;

        /// <summary>
        /// アップロード終了
        /// </summary>
        event EventHandler<DeviceUploadDownloadFinishedEventArgs> UploadFinished;

        /// <summary>
        /// 比較終了
        /// </summary>
        event EventHandler<DeviceCompareFinishedEventArgs> CompareFinished;
        #endregion

        #region プロパティ
        /// <summary>
        /// 親機器以外の機器をコレクションで取得する
        /// </summary>
        IList<IDevice> AllDevices { get; }

        /// <summary>
        /// 通信機器のリストを取得する
        /// </summary>
        IList<IDevice> Communications { get; }

        /// <summary>
        /// 機器のリストを取得する
        /// </summary>
        IList<IDevice> Devices { get; }

        /// <summary>
        /// 親機器以外の機器で「通信」もしくは「ゲートウェイ」に分類される機器（DTM）をコレクションで取得する
        /// </summary>
        IList<IDevice> CommunicationGatewayDevices { get; }

        /// <summary>
        /// スキャン中のチャネル
        /// </summary>
        IChannel ScanningChannel { get; }

        /// <summary>
        /// 最終追加機器
        /// </summary>
        IDevice LastDevice { get; }
        #endregion

        #region メソッド
        /// <summary>
        /// 後処理
        /// </summary>
        void ConstructDevice();

        /// <summary>
        /// リソースの解
        /// </summary>
        void ReleaseConfigration();

        /// <summary>
        /// 機器名をもとに機器情報を取得する
        /// </summary>
        /// <param name="deviceName">機器名</param>
        /// <returns>機器情報</returns>
        IDevice GetDeviceByName(string deviceName);

        /// <summary>
        /// 機器タグをもとに機器情報を取得する
        /// </summary>
        /// <param name="systemTag">機器タグ</param>
        /// <returns>機器情報</returns>
        IDevice GetDeviceBySystemTag(string systemTag);

        /// <summary>
        /// 構成に通信機器の追加が可能かどうかを取得する
        /// </summary>
        /// <param name="deviceInformation">機器情報（カタログ情報）</param>
        /// <returns>追加可能かどうか</returns>
        bool IsAllowToAddCommunication(IDeviceInformation deviceInformation);

        /// <summary>
        /// 構成に機器を追加が可能かどうかを取得する
        /// </summary>
        /// <param name="deviceInformation">機器情報（カタログ情報）</param>
        /// <param name="parentDevice">親機器</param>
        /// <param name="parentChannel">親チャネル</param>
        /// <returns>追加可能かどうか</returns>
        bool IsAllowToAddDevice(IDeviceInformation deviceInformation, IDevice parentDevice, IChannel parentChannel);

        /// <summary>
        /// 構成に通信機器を追加する
        /// </summary>
        /// <param name="deviceInformation">機器情報（カタログ情報）</param>
        void AddCommunication(IDeviceInformation deviceInformation);

        /// <summary>
        /// 構成に機器を追加する
        /// </summary>
        /// <param name="deviceInformation">機器情報（カタログ情報）</param>
        /// <param name="parentDevice">親機器</param>
        /// <param name="parentChannel">親チャネル</param>
        void AddDevice(IDeviceInformation deviceInformation, IDevice parentDevice, IChannel parentChannel);

        /// <summary>
        /// 構成内の通信機器の順次を変更する
        /// </summary>
        /// <param name="communication">通信機器</param>
        /// <param name="index">順序</param>
        void ChangeCommunicationOrder(IDevice communication, int index);

        /// <summary>
        /// 親機器の順序を変更する
        /// </summary>
        /// <param name="device">親機器</param>
        /// <param name="index">順序</param>
        void ChangeDeviceOrder(IDevice device, int index);

        /// <summary>
        /// 機器の削除が可能かどうかを取得する
        /// </summary>
        /// <param name="device">機器</param>
        bool IsAllowToDeleteDevice(IDevice device);

        /// <summary>
        /// 機器を削除する
        /// </summary>
        /// <param name="device">機器</param>
        void DeleteDevice(IDevice device);

        /// <summary>
        /// オンラインにする（接続する）
        /// </summary>
        /// <param name="device">機器</param>
        void Connect(IDevice device);

        /// <summary>
        /// 機器を切断する
        /// </summary>
        /// <param name="device">機器</param>
        void Disconnect(IDevice device);

        /// <summary>
        /// スキャンを実行するようにする
        /// </summary>
        void PrepareToScan();

        /// <summary>
        /// スキャンを実行する
        /// </summary>
        /// <returns>終了状態</returns>
        bool Scan(IChannel channel);

        /// <summary>
        /// 送受信を実行するようにする
        /// </summary>
        void PrepareToUploadDownload();

        /// <summary>
        /// パラメータをすべて書き込む
        /// </summary>
        /// <param name="device">機器</param>
        void DownloadAllParameters(IDevice device);

        /// <summary>
        /// パラメータを書き込む
        /// </summary>
        /// <param name="device">機器</param>
        /// <param name="parameters">パラメータ</param>
        void DownloadParameters(IDevice device, IList<IParameter> parameters);

        /// <summary>
        /// パラメータをすべて読み込む
        /// </summary>
        /// <param name="device">機器</param>
        void UploadAllParameters(IDevice device);

        /// <summary>
        /// パラメータを読み込む
        /// </summary>
        /// <param name="device">機器</param>
        /// <param name="parameters">パラメータ</param>
        void UploadParameters(IDevice device, IList<IParameter> parameters);

        /// <summary>
        /// 送受信をキャンセルする
        /// </summary>
        bool CancelUploadDownload(IDevice device);

        /// <summary>
        /// スキャンをキャンセルする
        /// </summary>
        bool CancelScan(IChannel channel);

        /// <summary>
        /// すべてのパラメータを比較する
        /// </summary>
        /// <param name="device">機器</param>
        void CompareAllParameters(IDevice device);

        /// <summary>
        /// パラメータダウンロード可能判定
        /// </summary>
        /// <param name="device">機器</param>
        /// <returns>判定結果</returns>
        bool IsParameterDownloadable(IDevice device);
        #endregion
    }
}
