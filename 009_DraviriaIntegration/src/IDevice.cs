using System;
using System.Collections.Generic;
using System.ComponentModel;
using Jigfdt.Fdt100;
using System.Threading;
using Draviria.DtmCustomInterface;

namespace Draviria.Integration
{
    /// <summary>
    /// 機器インターフェース
    /// </summary>
    public interface IDevice : IDisposable
    {
        #region イベント
        /// <summary>
        /// プロパティーの変更
        /// </summary>
        event EventHandler<PropertyChangedEventArgs> PropertyChanged;

        /// <summary>
        /// パラメータ変更
        /// </summary>
        event EventHandler<ParameterChangedEventArgs> ParameterChanged;

        /// <summary>
        /// 機能変更
        /// </summary>
        event EventHandler<EventArgs> FunctionChanged;
        #endregion

        #region プロパティ
        /// <summary>
        /// システムタグ
        /// </summary>
        string SystemTag { get; }

        /// <summary>
        /// 表示名称
        /// </summary>
        string DisplayName { get; set; }

        /// <summary>
        /// ポップアップ
        /// </summary>
        string Description { get; set; }

        /// <summary>
        /// 機器情報（カタログ情報）
        /// </summary>
        IDeviceInformation Information { get; }

		/// <summary>
		///  COM DTM のインスタンスを返します
		/// </summary>
		IDtm ComIDtm { get; }

        /// <summary>
        /// 機器情報
        /// </summary>
        object DeviceData { get; }

        /// <summary>
        /// 接続中
        /// </summary>
        bool IsConnecting { get; }

        /// <summary>
        /// オンライン状態
        /// </summary>
        bool IsConnected { get; }

        /// <summary>
        /// 機器状態
        /// </summary>
        DeviceStatusTypes Status { get; }

        /// <summary>
        /// 親チャネル
        /// </summary>
        IChannel Parent { get; }

        /// <summary>
        /// スレーブアドレスが指定されているかどうかを取得する
        /// </summary>
        bool SlaveAddressSpecified { get; }

        /// <summary>
        /// スレーブアドレス
        /// </summary>
        string SlaveAddress { get; }

        /// <summary>
        /// バス情報
        /// </summary>
        string BusInformationXml { set; }
        /// <summary>
        /// デバイスタイプ情報
        /// </summary>
        string DeviceTypeInformation { get;}

        /// <summary>
        /// パラメータリスト
        /// </summary>
        IParameterList ParameterList { get; }
        /// <summary>
        /// AllParameters sits beside ParameterList, which holds parameters as a tree of groups with
        /// Children; this property exposes IParameter items as a single list.
        /// </summary>
        IList<IParameter> AllParameters { get; }

        /// <summary>
        /// チャネルリスト
        /// </summary>
        IList<IChannel> Channels { get; }

        /// <summary>
        /// 子機器リスト
        /// </summary>
        IList<IDevice> Children { get; }

        /// <summary>
        /// 作業中
        /// </summary>
        bool IsInProgress { get; }

        /// <summary>
        /// ダウンロードID
        /// </summary>
        string DownloadId { get; }

        /// <summary>
        /// ダウンロード済みパラメータリスト
        /// </summary>
        IList<IParameter> DownloadParameters { get; }

        /// <summary>
        /// ダウンロード中
        /// </summary>
        bool IsDownloadInProgress { get; set; }

        /// <summary>
        /// アップロードID
        /// </summary>
        string UploadId { get;}

        /// <summary>
        /// アップロード済みパラメータリスト
        /// </summary>
        IList<IParameter> UploadParameters { get; }

        /// <summary>
        /// アップロード中
        /// </summary>
        bool IsUploadInProgress { get; set; }

        /// <summary>
        /// プログレス区間
        /// </summary>
        bool ProgressEnd { get; set; }

        /// <summary>
        /// 比較ID
        /// </summary>
        string CompareId { get;}

        /// <summary>
        /// 比較中
        /// </summary>
        bool IsCompareInProgress { get;}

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
        /// プログレスバーの終了状態
        /// </summary>
        ProgressResultTypes ProgressResult { get; }

        /// <summary>
        /// 機能
        /// </summary>
        IFunction Function { get; }

        /// <summary>
        /// 標準機能群
        /// </summary>
        IFunction[] StandardFunctions { get;}

        /// <summary>
        /// プログラム可能
        /// </summary>
        bool Programable { get; }

        /// <summary>
        /// 操作ロック
        /// </summary>
        bool UserOperationLock { get; set; }

        /// <summary>
        /// テンプレート機能が存在するかどうか
        /// </summary>
        bool UserTemplateAvailable { get; }

        /// <summary>
        /// テンプレート情報
        /// </summary>
        TemplateInfo[] UserTemplateInfos { get; }

        /// <summary>
        /// ダウンロード複数選択可能
        /// </summary>
        bool IsDownloadMultiSelectable { get; }

        /// <summary>
        /// デバイスの変更の有無
        /// </summary>
        bool IsDirty { get; }

        #endregion

        #region メソッド
        /// <summary>
        /// 機器状態更新
        /// </summary>
        /// <param name="status">機器状態</param>
        bool UpdateStatus(DeviceStatusTypes status);

        /// <summary>
        /// パラメータ設定
        /// </summary>
        /// <param name="parameterSettingValues">パラメータ設定値リスト</param>
        void SetParameter(IList<ParameterSettingValue> parameterSettingValues, bool savePrivateData);

        /// <summary>
        /// 拡張パラメータ設定
        /// </summary>
        /// <param name="parameterSettingValues"></param>
        /// <param name="savePrivateData"></param>
        /// <param name="version"></param>
        /// <param name="devicetype"></param>
        void SetParameterEx(IList<ParameterSettingValueEx> parameterSettingValues, bool savePrivateData, string version, string devicetype);

        /// <summary>
        /// パラメータコメント設定
        /// </summary>
        /// <param name="parameterComments">パラメータコメントリスト</param>
        void SetComment(IList<ParameterComment> parameterComments, bool savePrivateData);

        /// <summary>
        /// DTM 用バイナリデータファイルへの保存
        /// </summary>
        void SaveDtmPrivateData();

        /// <summary>
        /// パラメータの変更通知
        /// </summary>
        void NotifyParameterChanged();

        /// <summary>
        /// 機能の変更通知
        /// </summary>
        void NotifyFunctionChanged();

        /// <summary>
        /// ダウンロード開始時コールバック
        /// </summary>
        /// <param name="downloadId">ダウンロードID</param>
        void NotifyDownloadStart(string downloadId);

        /// <summary>
        /// ダウンロード開始時コールバック
        /// </summary>
        /// <param name="downloadId">ダウンロードID</param>
        /// <param name="parameters">対象パラメータ</param>
        void NotifyDownloadStart(string downloadId, IList<IParameter> parameters);

        /// <summary>
        /// ダウンロード開始時コールバック
        /// </summary>
        /// <param name="parameters">対象パラメータ</param>
        /// <param name="timerCallback">タイマーコールバック</param>
        void NotifyDownloadStart(IList<IParameter> parameters, TimerCallback timerCallback);

        /// <summary>
        /// ダウンロード終了時コールバック
        /// </summary>
        /// <param name="success">成功したかどうか</param>
        void NotifyDownloadFinished(bool success);

        /// <summary>
        /// アップロード開始時コールバック
        /// </summary>
        /// <param name="uploadId">アップロードID</param>
        void NotifyUploadStart(string uploadId);

        /// <summary>
        /// アップロード開始時コールバック
        /// </summary>
        /// <param name="uploadId">アップロードID</param>
        /// <param name="parameters">対象パラメータ</param>
        void NotifyUploadStart(string uploadId, IList<IParameter> parameters);

        /// <summary>
        /// アップロード開始時コールバック
        /// </summary>
        /// <param name="parameters">対象パラメータ</param>
        /// <param name="timerCallback">タイマーコールバック</param>
        void NotifyUploadStart(IList<IParameter> parameters, TimerCallback timerCallback);

        /// <summary>
        /// アップロード終了時コールバック
        /// </summary>
        /// <param name="success">成功したかどうか</param>
        void NotifyUploadFinished(bool success);

        /// <summary>
        /// ユーザヘのダイアログ表示
        /// </summary>
        void NotifyError(string message);

        /// <summary>
        /// 比較開始時コールバック
        /// </summary>
        /// <param name="compareId">比較ID</param>
        void NotifyCompareStart(string compareId);

        /// <summary>
        /// 比較終了時コールバック
        /// </summary>
        /// <param name="success">成功したかどうか</param>
        void NotifyCompareFinished(bool success);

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
        /// ダウンロード・アップロードのキャンセル
        /// </summary>
        void NotifyUploadDownloadCancel();

        /// <summary>
        /// ユーザ作成バイナリファイル情報設定
        /// </summary>
        void SetUserTemplateInfo(string templateId, string itemName, string value);

        /// <summary>
        /// ユーザ作成バイナリファイル削除
        /// </summary>
        bool DeleteUserTemplate(string templateId);

        /// <summary>
        /// 通信ファンクション選定
        /// </summary>
        bool DecisionCommFunction(IFunction function);

        #endregion
    }
}
