using System;

using Draviria.DeviceSchema;
using Draviria.DeviceContainer;

namespace Draviria.Integration
{
	/// <summary>
	/// デバイスコンテナを操作するためのインターフェース
	/// </summary>
	public interface IDeviceContainerConfiguration
	{
		/// <summary>
		/// Each event carries the argument type for that notification, so subscribers must match
		/// the exact EventArgs type shown here.
		/// </summary>
		event EventHandler<DtmNotificationEventArgs> ParameterChanged;
		event EventHandler<DtmNotificationEventArgs> FunctionChanged;
		event EventHandler<DtmNotificationEventArgs> CommStateChanged;
		event EventHandler<DtmNotificationEventArgs> OnlineStatusChanged;
		event EventHandler<DeviceStatusUpdatedEventArgs> DeviceStatusUpdated;
		event EventHandler<DtmActiveXControlEventArgs> ActiveXControlClosed;
		event EventHandler<ScanFinishedEventArgs> ScanFinished;
		event EventHandler<UploadDownloadFinishedEventArgs> DownloadFinished;
		event EventHandler<UploadDownloadFinishedEventArgs> UploadFinished;
		event EventHandler<ErrorEventArgs> Error;
		event EventHandler<DeviceProgressEventArgs> DeviceProgress;

		/// <summary>
		/// FDTコンテナ(iFdt)を公開します。
		/// </summary>
		/// <value>FDTコンテナ</value>
		IDeviceManager DeviceManager
		{
			// Read-only, so callers cannot swap the container behind this configuration.
			get;
		}

		/// <summary>
		/// FDTコンテナのユーザーダイアログの有効フラグを取得、設定します。（一部機能でサポートされていません）
		/// </summary>
		/// <value>ユーザーダイアログ有効フラグ(初期値:true)</value>
		bool UserDialogEnabled
		{
			get;
			set;
		}

		/// <summary>
		/// アドインとしてモジュール自体の名称をFDTコンテナに保持、登録します。
		/// </summary>
		/// <value>モジュールの名称</value>
		IDevice UserDeviceName
		{
			// Write-only: the module registers itself with this setter and cannot read it back.
			set;
		}

		#region デバイス追加削除
		/// <summary>
		/// 「デバイスを追加」の実行を事前に判断します。
		/// </summary>
		/// <param name="deviceInformation">デバイス情報</param>
		/// <param name="parentDevice">親デバイス情報</param>
		/// <param name="parentChannel">親チャネル情報</param>
		/// <returns>追加可能な場合はtrue、追加不可の場合はfalse</returns>
		bool IsAllowToAddDevice(IDeviceInformation deviceInformation, IDevice parentDevice, IChannel parentChannel);

		/// <summary>
		/// 指定した親のチャンネルもしくはデバイスの配下にあるデバイスをFDTコンテナ内に格納し、<see cref="Draviria.DeviceContainer.DtmProxy"/>のインスタンスを返します。
		/// </summary>
		/// <param name="deviceInformation">デバイスの情報</param>
		/// <param name="parentDeivce">親デバイス情報</param>
		/// <param name="parentChannel">親チャネル情報</param>
		/// <param name="dtmPrivateData">デバイスのプライベートデータ</param>
		/// <returns><see cref="Draviria.DeviceContainer.DtmProxy"/>のインスタンス</returns>
		/// <remarks>
		/// デバイスのプライベートデータは以下の通りです。
		/// ・IDeviceProvider::FdtXmlAppData
		/// ・DeviceName,ProductName,ManufacturerName
		/// ・SystemTag
		/// ・SetFdtContainer
		/// ・SetFdtConfiguration
		/// ・Add
		/// </remarks>
		IDeviceTool AddDevice(IDeviceInformation deviceInformation, IDevice parentDeivce, IChannel parentChannel, object dtmPrivateData);

		/// <summary>
		/// 「デバイスを削除」の実行を事前に判断します。
		/// </summary>
		/// <param name="device">デバイス情報</param>
		/// <returns>削除可能な場合はtrue、削除不可の場合はfalse</returns>
		bool IsAllowToDeleteDevice(IDevice device);

		/// <summary>
		/// 指定したデバイス（配下を含む）をFDTコンテナから削除します。
		/// </summary>
		/// <param name="device">デバイス</param>
		void DeleteDevice(IDevice device);
		#endregion

		/// <summary>
		/// デバイスコンテナとFDTモジュール（アドイン）の保持している全オブジェクトの参照を解放します。
		/// </summary>
		void ReleaseDeviceManager();

		/// <summary>
		/// Returns the tag of the channel between a device and its parent device, both given as
		/// system tags.
		/// </summary>
		string GetParentChannelTag(string systemTag, string parentSystemTag);

		#region デバイスコンテナとデータ送受信

		#region データ設定系
		/// <summary>
		/// DTMのインスタンスが格納されたDtmProxyオブジェクトを取得する
		/// </summary>
		/// <param name="systemTag">システムタグ</param>
		/// <returns>DTMのインスタンスが格納されたDtmProxyオブジェクト</returns>
		IDeviceTool GetDevice(string systemTag);

		/// <summary>
		/// 指定したDtmのコネクトを試みます。
		/// </summary>
		/// <param name="systemTag">システムタグ</param>
		void Connect(string systemTag);

		/// <summary>
		/// 指定したDtmのディスコネクトを試みます。
		/// </summary>
		/// <param name="systemTag">システムタグ</param>
		void Disconnect(string systemTag);

		/// <summary>
		/// システム内のデバイスに対してスキャン実行を要求します。
		/// </summary>
		/// <param name="channelPath">起点となる配下のシステムタグ一覧をコロンで結合したSystemTag文字列</param>
		/// <returns>true（実行要求受け入れ）、false（実行要求受け入れ不可）</returns>
		bool Scan(string channelPath);

		/// <summary>
		/// システム内のデバイスに対して実行中のスキャンをキャンセルします。
		/// </summary>
		/// <param name="channelPath">起点となる配下のシステムタグ一覧をコロンで結合したSystemTag文字列</param>
		/// <returns>true（実行要求受け入れ）、false（実行要求受け入れ不可）</returns>
		bool CancelScan(string channelPath);
		#endregion

		#region データ転送系

		/// <summary>
		/// 接続デバイスにDTMコントローラ経由でパラメータを送信します。
		/// </summary>
		/// <param name="systemTag">デバイスのシステムタグ</param>
		/// <param name="paramId">送信するパラメータのID</param>
		/// <returns>処理成功ならば照合IDの文字列、失敗ならばstring.Empty、非対応デバイスならばnull</returns>
		string DownloadParams(string systemTag, string paramId);

		/// <summary>
		/// 接続デバイスからDTMコントローラ経由でパラメータを受信します。
		/// </summary>
		/// <param name="systemTag">デバイスのシステムタグ</param>
		/// <param name="paramId">受信するパラメータのID</param>
		/// <returns> 処理成功ならば照合IDの文字列、失敗ならばstring.Empty、非対応デバイスならばnull</returns>
		string UploadParams(string systemTag, string paramId);

		/// <summary>
		/// 受信要求をキャンセルします。
		/// </summary>
		/// <param name="systemTag">システムタグ</param>
		/// <param name="invokeId">パラメータ受信照合用ID</param>
		/// <returns>処理成功ならばtrue、失敗ならばfalse</returns>
		bool CancelLoadParams(string systemTag, string invokeId);

		/// <summary>
		/// ダウンロード可能かどうかを判定します。
		/// </summary>
		/// <param name="systemTag">デバイスのシステムタグ</param>
		/// <returns>ダウンロード可能ならばtrue、不可ならばfalse</returns>
		bool IsDownloadable(string systemTag);

		/// <summary>
		/// オフラインデータセットとオンラインデータセットを比較します。
		/// </summary>
		/// <param name="systemTag">システムタグ</param>
		/// <returns>比較を行わないIDの配列</returns>
		Fdt_EnumeratorEntry[] CompareOnlineDataSet(string systemTag);

		#endregion

		#region ファンクション操作

		/// <summary>
		/// DTMのファンクションを実行します。
		/// </summary>
		/// <param name="systemTag">システムタグ</param>
		/// <param name="function">ファンクションインスタンス</param>
		/// <param name="caption">ファンクションウィンドウのキャプション</param>
		void ExecuteFunction(string systemTag, IFunction function, string caption);

		/// <summary>
		/// 指定した照合IDのファンクションを閉じさせます。
		/// </summary>
		/// <param name="invokeID">照合ID</param>
		bool CloseFunction(string invokeID);
		#endregion
		#endregion
	}
}
