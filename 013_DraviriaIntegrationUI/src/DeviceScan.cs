/*
 * Scans one channel of a device for connected devices, lists the results in a grid, and adds the
 * rows the user selects to the configuration. The constructor creates one result list per channel
 * and subscribes to the configuration's ScanFinished event. ScanBtn_Click connects if needed,
 * starts the scan and shows a progress dialog; mConfiguration_ScanFinished then fills the selected
 * channel's list and redraws it through scanDeviceDisp. scanFlag is shared by these handlers and
 * by FormClosing, and marks a scan started from this form that has not yet ended. AddBtn_Click
 * checks and adds each selected row with command objects run in one lazily created transaction
 * domain, which FormClosed closes along with unsubscribing from the event.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using Syritia.ObjectStore;
using Draviria.Integration.Commands;

using Draviria.IntegrationUI.Properties;

namespace Draviria.IntegrationUI
{
	public partial class DeviceScan : FormAccessingCommonResources
	{
		/// <summary>
		/// Kept so the ObjectStore property can resolve the store on first use; it is set once in
		/// the constructor.
		/// </summary>
		private System.IServiceProvider mServiceProvider = null;
		private IObjectStore mObjectStore = null;
		private Draviria.Integration.IConfiguration mConfiguration = null;
		private ITransactionDomain mTransactionDomain = null;

		/// <summary>
		/// Devices found by the scan are added under this device, so the constructor needs it
		/// non-null even though Load checks it again.
		/// </summary>
		private Draviria.Integration.IDevice device = null;                                // 選択されているデバイス
		/// <summary>
		/// One list per channel, indexed like device.Channels and the combo box items, so switching
		/// channels shows that channel's last scan results.
		/// </summary>
		private List<Draviria.Integration.ScanedDevice>[] scanDevice = null;               // スキャンされたデバイス
		/// <summary>
		/// Set when the scan button is pressed, and cleared on each path that re-enables the
		/// buttons after a scan ends, fails or is refused.
		/// </summary>
		bool scanFlag = false;                                                            // スキャン中かどうか判断するフラグ

		/// <summary>
		/// Resolves the store from the service provider on first access and caches it; while it is
		/// still null, every later access tries again.
		/// </summary>
		protected IObjectStore ObjectStore
		{
			get
			{
				if (null == mObjectStore && null != mServiceProvider)
				{
					// objectStore生成
					mObjectStore = (IObjectStore)mServiceProvider.GetService(typeof(IObjectStore));
				}
				return mObjectStore;
			}
		}

		/// <summary>
		/// Creates the transaction domain once from the store and reuses it for every add command;
		/// it stays null while no store is available.
		/// </summary>
		protected ITransactionDomain TransactionDomain
		{
			get
			{
				if (null == mTransactionDomain)
				{
					IObjectStore store = ObjectStore;
					if (null != store)
					{
						// トランザクションドメイン
						mTransactionDomain = store.CreateTransactionDomain();
					}
				}
				return mTransactionDomain;
			}
		}


		/// <summary>
		/// Runs before Load, so device.Channels must already be set here; for example, a device
		/// with 2 channels gets empty lists at scanDevice[0] and scanDevice[1].
		/// </summary>
		public DeviceScan(System.IServiceProvider serviceProvider, Draviria.Integration.IDevice dev, Draviria.Integration.IConfiguration conf)
			: base(serviceProvider)
		{
			//初期化
			InitializeComponent();
			mServiceProvider = serviceProvider;
			device = dev;
			scanFlag = false;
			mObjectStore = null;

			// フィールドのIConfigurationを参照する
			mConfiguration = conf;

			scanDevice = new List<Draviria.Integration.ScanedDevice>[device.Channels.Count];
			for (int index = 0; index < device.Channels.Count; index++)
			{
				scanDevice[index] = new List<Draviria.Integration.ScanedDevice>();
			}

			// スキャン終了を受け取るイベントハンドラ登録
			mConfiguration.ScanFinished += mConfiguration_ScanFinished;
		}

		#region イベント処理

		/// <summary>
		/// 登録スキャンロードイベント
		/// </summary>
		private void DeviceScan_Load(object sender, EventArgs e)
		{
			// チャンネルが存在しない
			if (null == device || null == device.Channels || 0 >= device.Channels.Count)
			{
				// Load closes the form here because the combo box and the grid would otherwise
				// have no channel to index.
				string thisAppName = this.CommonResources.ApplicationName;
				MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.NoChannelInDevice, thisAppName);
				Close();
				return;
			}

			//コンボボックス初期化
			if (device != null)
			{
				//ネットワークの名前取得
				NetworkNameLbl.Text = device.Information.DisplayName;

				//コンボボックやの選択肢の参照設定
				if (device.Channels != null && 0 < device.Channels.Count)
				{
					// Items are added in channel order so that SelectedIndex can also index
					// device.Channels and scanDevice.
					channelComboBox.Items.Clear();
					for (int index = 0; index < device.Channels.Count; index++)
					{
						channelComboBox.Items.Add(device.Channels[index].ToString());
					}
					// Moving from -1 to 0 raises SelectedIndexChanged, which draws channel 0's
					// still empty list and disables AddBtn.
					channelComboBox.SelectedIndex = 0;
				}
			}

			// スキャン無しのリストを作る
			DeviceListGrd.RowCount = 0;

			//編集禁止
			DeviceListGrd.Columns[0].ReadOnly = true;
			DeviceListGrd.Columns[1].ReadOnly = true;
			DeviceListGrd.Columns[2].ReadOnly = true;
			DeviceListGrd.Columns[3].ReadOnly = true;
			DeviceListGrd.Columns[4].ReadOnly = true;

			//行単位で選択
			DeviceListGrd.SelectionMode = DataGridViewSelectionMode.FullRowSelect;

			// 初期ボタン制御
			DeviceListGrd.Enabled = true;
			ScanBtn.Enabled = true;
			// Nothing has been scanned yet, so there is nothing to add.
			AddBtn.Enabled = false;
			CancelBtn.Enabled = true;
			channelComboBox.Enabled = true;
		}

		/// <summary>
		/// キャンセルボタン処理
		/// </summary>
		private void CancelBtn_Click(object sender, EventArgs e)
		{
			Close();
		}

		/// <summary>
		/// 登録ボタン処理
		/// </summary>
		private void AddBtn_Click(object sender, System.EventArgs e)
		{
			int count = 0;

			// 選択されたデバイスを追加する、追加出来ないもの/エラーのは、過程から落とす
			List<int> record = new List<int>();
			// scanDeviceDisp fills grid rows in list order, so row count and
			// scanDevice[channel][count] describe the same device.
			for (count = 0; count < DeviceListGrd.RowCount; count++)
			{
				// The && chain short-circuits: unselected rows are never checked, and a row that
				// fails the check or the add stays in the list.
				if ((true == DeviceListGrd.Rows[count].Selected)        // 選択状態確認
					&& (true == CheckAddDtm(scanDevice[channelComboBox.SelectedIndex][count].DeviceInformation, device, device.Channels[channelComboBox.SelectedIndex]))        // 指定デバイスが追加可能かチェック
					&& (true == AddSpecifiedDevice(scanDevice[channelComboBox.SelectedIndex][count].DeviceInformation, device, device.Channels[channelComboBox.SelectedIndex])))  // 指定デバイスの追加
				{
					// 追加に成功したデバイスの情報をConfigurationに登録する。(これを使って他の処理を行う)
					mConfiguration.LastDevice.BusInformationXml = scanDevice[channelComboBox.SelectedIndex][count].BusInformation;

					// 削除対象の記録
					record.Insert(0, count);
				}
			}
			// スキャンしたデバイスのリストから削除
			for (count = 0; count < record.Count; count++)
			{
				// Indices were inserted at the front, so they run in descending order and each
				// removal leaves the lower indices valid; for example, added rows 1 and 3 give [3,
				// 1].
				scanDevice[channelComboBox.SelectedIndex].RemoveAt(record[count]);
			}

			// scanDeviceのリストを表示
			if (scanDeviceDisp(scanDevice[channelComboBox.SelectedIndex]))
			{
				// The remaining rows are redrawn and renumbered from 1, and AddBtn stays enabled
				// while any row remains.
				AddBtn.Enabled = true;
			}
			else
			{
				AddBtn.Enabled = false;
			}
		}

		/// <summary>
		/// 指定デバイス追加処理
		/// </summary>
		/// <param name="deviceInfo"></param>
		/// <param name="dev"></param>
		/// <returns></returns>
		private bool AddSpecifiedDevice(Draviria.Integration.IDeviceInformation deviceInfo, Draviria.Integration.IDevice dev, Draviria.Integration.IChannel channel)
		{
			// カーソルの状態
			this.Cursor = System.Windows.Forms.Cursors.WaitCursor;

			// 追加処理開始
			try
			{
				// Devices of type CommunicationHAB are added as a communication with no parent;
				// every other type is added under dev and the chosen channel.
				if (deviceInfo.DeviceType == Draviria.Integration.DeviceTypes.CommunicationHAB)
				{
					// システムの追加
					AddCommunicationCommand add = new AddCommunicationCommand(ObjectStore, mConfiguration); 
					add.DeviceInformation = deviceInfo;
					// The shared domain is reused for each add, and its transactions are cleared
					// after each execute.
					ITransactionDomain containCreate = TransactionDomain;
					add.Execute(containCreate);
					containCreate.ClearTransactions();
				}
				else
				{
					if (null != dev)
					{
						// デバイスの追加
						AddDeviceCommand add = new AddDeviceCommand(ObjectStore, mConfiguration);

						add.DeviceInformation = deviceInfo;
						add.ParentDevice = dev;
						add.ParentChannel = channel;

						ITransactionDomain containCreate = TransactionDomain;
						add.Execute(containCreate);
						containCreate.ClearTransactions();
					}
				}
			}
			catch (Exception e)
			{
				// An exception from a command resets the cursor, is shown to the user, and returns
				// false, so the caller keeps the row in the list.
				this.Cursor = System.Windows.Forms.Cursors.Default;
				CommonFunc.errorDispMessage(this, e);
				return false;
			}

			// カーソルの状態
			this.Cursor = System.Windows.Forms.Cursors.Default;

			return true;
		}

		/// <summary>
		/// DTM追加可能性チェック処理
		/// </summary>
		/// <param name="deviceInfo"></param>
		/// <param name="dev"></param>
		/// <returns></returns>
		private bool CheckAddDtm(Draviria.Integration.IDeviceInformation deviceInfo, Draviria.Integration.IDevice dev, Draviria.Integration.IChannel channel)
		{
			// DTM追加可能性チェック
			try
			{
				// Splits on the same device type as AddSpecifiedDevice; the check returns false
				// when dev is null or an exception is shown.
				if (deviceInfo.DeviceType == Draviria.Integration.DeviceTypes.CommunicationHAB)
				{
					return mConfiguration.IsAllowToAddCommunication(deviceInfo);
				}
				else
				{
					if (null != dev)
					{
						return mConfiguration.IsAllowToAddDevice(deviceInfo, dev, channel);
					}
				}
				return false;

			}
			catch (Exception e)
			{
				CommonFunc.errorDispMessage(this, e);
				return false;
			}
		}

		/// <summary>
		/// スキャンボタン処理
		/// </summary>
		private void ScanBtn_Click(object sender, System.EventArgs e)
		{
			// ボタン制御
			ScanBtn.Enabled = false;
			// Every control stays disabled while the scan runs; each exit below restores them and
			// enables AddBtn only if the current channel's list has entries.
			AddBtn.Enabled = false;
			CancelBtn.Enabled = false;
			channelComboBox.Enabled = false;
			DeviceListGrd.Enabled = false;

			// スキャン中フラグ
			scanFlag = true;

			// 有線通信ネットワークが未接続
			String title;
			// An unconnected device is connected only after the user confirms; declining, or a
			// failed Connect, restores the controls without scanning.
			if (false == device.IsConnected)
			{
				title = this.CommonResources.ApplicationName;
				// 接続確認メッセージ
				if (DialogResult.OK != MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.CommConnectConfirmation, title, MessageBoxButtons.OKCancel, MessageBoxIcon.None))
				{
					// キャンセルの場合、抜ける
					// ボタン制御
					ScanBtn.Enabled = true;
					CancelBtn.Enabled = true;
					channelComboBox.Enabled = true;
					DeviceListGrd.Enabled = true;
					if (scanDevice[channelComboBox.SelectedIndex] != null && 0 < scanDevice[channelComboBox.SelectedIndex].Count)
					{
						AddBtn.Enabled = true;
					}

					// スキャン中フラグ
					scanFlag = false;
					return;
				}
				else
				{
					// 接続をする
					try
					{
						// デバイス接続
						mConfiguration.Connect(device);
					}
					catch (Exception ex)
					{
						CommonFunc.errorDispMessage(this, ex);

						// ボタン制御
						ScanBtn.Enabled = true;
						CancelBtn.Enabled = true;
						channelComboBox.Enabled = true;
						DeviceListGrd.Enabled = true;
						if (scanDevice[channelComboBox.SelectedIndex] != null && 0 < scanDevice[channelComboBox.SelectedIndex].Count)
						{
							AddBtn.Enabled = true;
						}

						// スキャン中フラグ
						scanFlag = false;
						return;
					}
				}
			}

			// スキャン開始処理
			bool bResult = false;
			// A non-null ScanningChannel means the configuration is already scanning, so only a
			// message is shown; otherwise PrepareToScan must run before Scan.
			try
			{
				// スキャン未実行
				if (null == mConfiguration.ScanningChannel)
				{
					// スキャンを開始する準備をします。
					mConfiguration.PrepareToScan();

					// スキャン
					bResult = mConfiguration.Scan(device.Channels[channelComboBox.SelectedIndex]);
					// A false result means no scan started, so no finish event will arrive to
					// restore the controls.
					if (false == bResult)
					{
						title = this.CommonResources.ApplicationName;

						MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.ErrorScan, title);

						// ボタン制御
						ScanBtn.Enabled = true;
						CancelBtn.Enabled = true;
						channelComboBox.Enabled = true;
						DeviceListGrd.Enabled = true;
						if (scanDevice[channelComboBox.SelectedIndex] != null && 0 < scanDevice[channelComboBox.SelectedIndex].Count)
						{
							AddBtn.Enabled = true;
						}

						// スキャン中フラグ
						scanFlag = false;
						return;
					}

					// ダイアログ表示
					ProgressDialog dialog = new ProgressDialog(device.Channels[channelComboBox.SelectedIndex], Draviria.IntegrationUI.Properties.Messages.ScanMessage, this.CommonResources.ApplicationName);
					// Blocks until the dialog closes; the scan results arrive separately through
					// mConfiguration_ScanFinished, which redraws the grid and restores the
					// controls.
					DialogResult res = dialog.ShowDialog();
					// Cancel asks the configuration to stop the scan; the controls are restored
					// here only when CancelScan reports success.
					if (DialogResult.Cancel == res)
					{
						// スキャン中断
						bResult = mConfiguration.CancelScan(device.Channels[channelComboBox.SelectedIndex]);
						if (true == bResult)
						{
							// ボタン制御
							ScanBtn.Enabled = true;
							CancelBtn.Enabled = true;
							channelComboBox.Enabled = true;
							DeviceListGrd.Enabled = true;
							if (scanDevice[channelComboBox.SelectedIndex] != null && 0 < scanDevice[channelComboBox.SelectedIndex].Count)
							{
								AddBtn.Enabled = true;
							}

							// スキャン中フラグ
							scanFlag = false;
						}
					}
				}
				// スキャン実行中
				else
				{
					title = this.CommonResources.ApplicationName;
					// スキャン中の場合のメッセージ
					MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.ScanBusyMessage, title);

					// ボタン制御
					ScanBtn.Enabled = true;
					CancelBtn.Enabled = true;
					channelComboBox.Enabled = true;
					DeviceListGrd.Enabled = true;
					if (scanDevice[channelComboBox.SelectedIndex] != null && 0 < scanDevice[channelComboBox.SelectedIndex].Count)
					{
						AddBtn.Enabled = true;
					}

					// スキャン中フラグ
					scanFlag = false;
				}
			}
			catch (Exception ex)
			{
				// Exceptions from PrepareToScan, Scan, the dialog or CancelScan are shown to the
				// user, and the form returns to its idle state.
				CommonFunc.errorDispMessage(this, ex);

				// ボタン制御
				ScanBtn.Enabled = true;
				CancelBtn.Enabled = true;
				channelComboBox.Enabled = true;
				DeviceListGrd.Enabled = true;
				if (scanDevice[channelComboBox.SelectedIndex] != null && 0 < scanDevice[channelComboBox.SelectedIndex].Count)
				{
					AddBtn.Enabled = true;
				}

				// スキャン中フラグ
				scanFlag = false;
			}
		}

		/// <summary>
		/// スキャン終了を受け取るイベントハンドラ
		/// </summary>
		private void mConfiguration_ScanFinished(object sender, Draviria.Integration.ScanFinishedEventArgs e)
		{
			// Ignores finish events that arrive when this form has no scan of its own in progress.
			if (!scanFlag)
			{
				return;
			}

			// スキャンされたデバイスのリストを作る
			scanDevice[channelComboBox.SelectedIndex].Clear();
			// The combo box is disabled during a scan, so SelectedIndex still names the scanned
			// channel; its old results are replaced.
			for (int i = 0; i < e.ScanedDevice.Count; i++)
			{
				scanDevice[channelComboBox.SelectedIndex].Add(e.ScanedDevice[i]);
			}

			if (scanDeviceDisp(scanDevice[channelComboBox.SelectedIndex]))
			{
				// 未登録のデバイスがあったら、登録ボタン有効にする
				for (int i = 0; i < DeviceListGrd.RowCount; i++)
				{
					// AddBtn is enabled if at least one listed device is not yet registered;
					// otherwise it keeps the disabled state set when the scan began.
					if (scanDevice[channelComboBox.SelectedIndex][i].Registered == false)
					{
						AddBtn.Enabled = true;
					}
				}
			}
			else
			{
				// An empty result is reported to the user, and the grid has already been emptied
				// by scanDeviceDisp.
				String title = this.CommonResources.ApplicationName;
				MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.NoDeviceByScan, title);
				AddBtn.Enabled = false;
			}

			// ボタン制御
			ScanBtn.Enabled = true;
			CancelBtn.Enabled = true;
			channelComboBox.Enabled = true;
			DeviceListGrd.Enabled = true;

			// スキャン中フラグ
			scanFlag = false;
		}

		/// <summary>
		/// スキャンされたデバイスのdataGridView表示
		/// </summary>
		/// <param name="scandev"></param>
		/// <returns></returns>
		private bool scanDeviceDisp(List<Draviria.Integration.ScanedDevice> scandev)
		{
			// Returns true after writing one row per device, with a 1-based number in the first
			// column; on null or empty input it empties the grid and returns false.
			if (scandev != null && 0 < scandev.Count)
			{
				DeviceListGrd.RowCount = scandev.Count;
				for (int i = 0; i < scandev.Count; i++)
				{
					DeviceListGrd[0, i].Value = i + 1;
					DeviceListGrd[1, i].Value = scandev[i].DeviceInformation.DisplayName;
					DeviceListGrd[2, i].Value = scandev[i].DeviceInformation.SubDeviceType;
					DeviceListGrd[3, i].Value = scandev[i].DeviceInformation.VenderName;
					DeviceListGrd[4, i].Value = scandev[i].Address;
					// The first cell's error text is cleared, then set for registered devices; the
					// not-allowed message is written last, so it replaces the other one when both
					// apply.
					DeviceListGrd[0, i].ErrorText = string.Empty;

					if (scandev[i].Registered == true)
					{
						// 登録済みのデバイスがあったら、エラーアイコンを表示
						DeviceListGrd[0, i].ErrorText = string.Format(Draviria.IntegrationUI.Properties.Messages.DeviceAlreadyAdded, DeviceListGrd[1, i].Value);
					}
					if (scandev[i].CanRegister == false)
					{
						// 登録可能かチェック。チェック可能がFalseの場合、警告アイコンを表示
						DeviceListGrd[0, i].ErrorText = Draviria.IntegrationUI.Properties.Messages.AddingDeviceNotAllowed;
					}
				}
				return true;
			}

			// 無しの場合
			DeviceListGrd.RowCount = 0;
			return false;
		}

		/// <summary>
		/// フォームクローズ確認
		/// </summary>
		private void DeviceScan_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			String thisAppName;
			// The user is asked to confirm only while this form's scan is running.
			if (scanFlag)
			{
				thisAppName = this.CommonResources.ApplicationName;
				// クローズ確認ダイアログ
				if (DialogResult.No == MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.ScanCloseCheck, thisAppName, MessageBoxButtons.YesNo))
				{
					// Answering No keeps the form open while the scan continues.
					e.Cancel = true;
				}
			}
		}

		/// <summary>
		/// フォームクローズ完了イベントハンドラ
		/// </summary>
		private void DeviceScan_FormClosed(object sender, System.Windows.Forms.FormClosedEventArgs e)
		{
			// Unsubscribing stops the configuration from calling into the closed form. The domain
			// is closed, and if the store still holds it as current, that reference is cleared as
			// well.
			try
			{
				// スキャン終了イベント解放
				mConfiguration.ScanFinished -= mConfiguration_ScanFinished;

				// トランザクションドメイン廃棄
				if (null != mTransactionDomain)
				{
					mTransactionDomain.Close();
					IObjectStore store = ObjectStore;
					if (null != store && store.CurrentTransactionDomain == mTransactionDomain)
					{
						store.CurrentTransactionDomain = null;
					}
					mTransactionDomain = null;
				}
			}
			catch (Exception ex)
			{
				// The form is already closed, so the error is only traced and not shown.
				Tracing.TraceEventError(0, ex.Message);
			}
		}

		/// <summary>
		/// インデックス変更イベント
		/// </summary>
		private void channelComboBox_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// scanDeviceのリストを表示
			if (scanDeviceDisp(scanDevice[channelComboBox.SelectedIndex]))
			{
				// Switching channels redraws that channel's stored results, and AddBtn is enabled
				// when any row exists.
				AddBtn.Enabled = true;
			}
			else
			{
				AddBtn.Enabled = false;
			}
		}
		#endregion

	}
}
