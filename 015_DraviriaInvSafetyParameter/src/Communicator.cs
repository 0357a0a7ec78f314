/*
 * Runs three device operations (reading parameter blocks, writing them, and changing the
 * password), each on a BackgroundWorker while a modal progress window blocks the calling thread.
 * Each public method stores its inputs in fields, starts a worker, shows the window and, once the
 * worker's completion handler has closed it, returns the shared result object. Every worker
 * connects the channel, opens a session, authenticates and checks the reported model code; the
 * transfers also check the major version. It then runs its commands and, in a finally block, stops
 * the session and disconnects. Command helpers retry while the device answers busy, record each
 * reply in result, and throw CommunicationException after setting a message id.
 */
using System;
using System.Windows.Forms;
using System.Threading;

namespace Draviria.InvSafetyParameter
{
	/// <summary>
	/// 安全ツールとの通信を行ない、パラメータの設定を行ないます。
	/// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public class Communicator
	{
		/// <summary>
		/// Attempt limit for each command loop: a busy reply is retried up to 40 attempts in total,
		/// after which the last reply is evaluated.
		/// </summary>
		private const int MaxRetryCount = 40;		// リトライ回数
		/// <summary>
		/// Pause in milliseconds between busy retries; only StopCommunication and
		/// WriteBlocksToFlash sleep for this value.
		/// </summary>
		private const int RetryDelay = 100;			// リトライ間隔（ミリ秒）
		/// <summary>
		/// Device error code meaning busy; a command loop retries only when the reply carries this
		/// code.
		/// </summary>
		private const byte BusyError = 51;			// ビジーエラー
		/// <summary>
		/// Device error code that StopCommunication leaves without a message id when its
		/// flagSeqErrIsOK argument is true.
		/// </summary>
		private const byte SeqError = 50;			// シーケンスエラー

		/// <summary>
		/// Progress dialog for the operation in flight; each public method creates it, and the
		/// worker thread updates it.
		/// </summary>
		private ProgressWindow progress;
		/// <summary>
		/// Blocks to write in Download, or the collection that Upload fills; Download's read-back
		/// replaces this field with a new empty collection.
		/// </summary>
		private Blocks blocks;
		/// <summary>
		/// Password that Authenticate sends; during ChangePassword it holds the old password.
		/// </summary>
		private string password;
		private ParameterDefinitions parameterDefinitions;
		private SafetyTransferChannel transferChannel;
		/// <summary>
		/// One result object shared by every operation of this instance: helpers overwrite its
		/// status with each reply, add named values and set the message id on failure, and the
		/// public methods return it.
		/// </summary>
		private CommunicationResult result = new CommunicationResult();

		///<summary>使用する通信チャネルを指定してコンストラクタに引き渡します。</summary> 
		public Communicator(SafetyTransferChannel channel)
		{
			// The channel is used by every command helper and is only connected once a worker
			// calls ChannelConnect.
			transferChannel = channel;
		}

		/// <summary>
		/// 安全ツールからパラメータをアップロードします。
		/// </summary>
		public CommunicationResult Upload(Blocks blocks, string password, int totalBlocks, ParameterDefinitions definitions)
		{
			// One step per progress update in UploadAction: five start-up steps, one per block and
			// two closing steps, so 8 blocks give 15.
			int stepTotal = 5 /* 通信開始等 */ + totalBlocks + 2 /* 通信終了等 */ ;

			this.blocks = blocks;
			this.password = password;
			this.parameterDefinitions = definitions;

			progress = new ProgressWindow(stepTotal);
			// The window is disposed once the dialog returns, which happens after the worker has
			// closed it.
			using (ProgressWindow p = progress)
			{
				// 別スレッドで通信実行 → 通信終了後、待機中のメインスレッドで画面終了
				System.ComponentModel.BackgroundWorker backgroundWorker = new System.ComponentModel.BackgroundWorker();
				// DoWork runs on a pool thread, and the worker methods catch their own exceptions,
				// so the completion handler only has to close the window.
				backgroundWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(this.UploadAction);
				backgroundWorker.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.OnCompleted);
				// The block count travels as the worker argument and becomes the highest block id
				// read.
				backgroundWorker.RunWorkerAsync(totalBlocks);

				// 進捗ウインドウを表示（ブロック）
				progress.ShowDialog();
			}

			// This is reached only after the dialog closes, so the worker has finished filling
			// result.
			return result;
		}

		/* @devnote 通信画面終了 */
		private void OnCompleted(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
		{
			// Closing the modal window ends ShowDialog in the public method, which lets it return
			// result.
			progress.CloseAsync();
		}

		/* @devnote 通信処理 */
		private void UploadAction(object sender, System.ComponentModel.DoWorkEventArgs e)
		{
			// Block ids 1 through maxId are read; a value of zero or less means no blocks are
			// read.
			int maxId = (int)e.Argument;

			Logger.Info("Start uploading parameter");

			try
			{
				// The inner finally always ends the session and disconnects, even after a failed
				// connect or check; their guards keep an earlier failure's status in result.
				try
				{
					// 接続開始
					Logger.Info("Channel Connecting...");
					progress.UpdateStateAsync(-1, TextId.G020);
					ChannelConnect(TextId.M022E);

					// 通信開始
					Logger.Info("Session Connecting...");
					progress.UpdateStateAsync(-1, TextId.G021);
					StartCommunication(TextId.M022E);

					// 認証
					Logger.Info("Authenticating...");
					progress.UpdateStateAsync(-1, TextId.G022);
					// A communication failure and a rejected password get different message ids,
					// and both end the flow through the catch below.
					Authenticate(TextId.M022E, TextId.M023E);

					// オプション情報取得
					Logger.Info("Getting parameter...");
					progress.UpdateStateAsync();
					string type;
					string mcu1VerMajor;
					string mcu1VerMinor;
					string mcu2VerMajor;
					string mcu2VerMinor;
					// The model code and versions come back as strings; see GetOption for how they
					// are formatted.
					GetOption(out type, out mcu1VerMajor, out mcu1VerMinor, out mcu2VerMajor, out mcu2VerMinor,
						TextId.M022E);

					// 機種チェック
					if (type != parameterDefinitions.ModelCode)
					{
						// The message is set before throwing because the catch below only logs.
						result.ErrorMessageId = TextId.M024E;
						throw new CommunicationException();
					}
					// バージョンチェック
					if (mcu1VerMajor != parameterDefinitions.ParameterVersion)
					{
						result.ErrorMessageId = TextId.M025E;
						throw new CommunicationException();
					}
					// Only the values not checked above are stored as named parameters for the
					// caller.
					result.AddParameter("RevLow", mcu1VerMinor);
					result.AddParameter("RevMcu2", mcu2VerMajor);
					result.AddParameter("RevLowMcu2", mcu2VerMinor);

					// 読込開始
					Logger.Info("Start uploading blocks");
					progress.UpdateStateAsync(-1, TextId.G023);
					StartUpload();

					// 指定されたIDのパラメータを順に取得
					for (int id=1; id<=maxId; ++id)
					{
						Logger.Info("Upload block:" + id);
						progress.UpdateStateAsync();
						// Blocks are read in id order and added to blocks; any failure throws and
						// skips the remaining ids.
						UploadBlock(id);
					}
				}
				finally
				{
					// 通信終了
					Logger.Info("Session Disconnecting...");
					progress.UpdateStateAsync(-1, TextId.G024);
					// Passing true lets a refusal with the sequence-error code 50 end the session
					// without an error message.
					StopCommunication(TextId.M027E, true);

					// 接続終了
					Logger.Info("Channel Disconnecting...");
					progress.UpdateStateAsync(-1, TextId.G025);
					ChannelDisconnect(TextId.M027E);
				}

				Logger.Info("Uploading complete");
			}
			catch (CommunicationException)
			{
				// The throwing helper already filled result, so it is only logged here.
				Logger.Error("Communication error:{0}, {1}, {2}, {3}", result.IsTimeout, result.Success, result.ErrorCode, result.ErrorMessageId);
			}
			catch (Exception ex)
			{
				Logger.Error(ex, "Unexpected Exception");
				// Any other exception is reported as a failure with error code 0xFF and the
				// generic message M099E.
				result.SetResult(false, true, 0xFF);
				result.ErrorMessageId = TextId.M099E;
			}
		}

		/// <summary>
		/// 安全ツールへパラメータをダウンロードします。
		/// </summary>
		public CommunicationResult Download(Blocks blocks, string password, ParameterDefinitions definitions)
		{
			// The step total is 7 + Count + 1 + Count + 2, so 10 blocks give 30.
			int stepTotal = 7 + blocks.Count + 1 + blocks.Count + 2;
			this.blocks = blocks;
			this.password = password;
			this.parameterDefinitions = definitions;

			progress = new ProgressWindow(stepTotal);
			using (ProgressWindow p = progress)
			{
				System.ComponentModel.BackgroundWorker backgroundWorker = new System.ComponentModel.BackgroundWorker();
				backgroundWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(this.DownloadAction);
				backgroundWorker.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.OnCompleted);
				backgroundWorker.RunWorkerAsync();

				// 進捗ウインドウを表示（ブロック）
				progress.ShowDialog();
			}

			return result;
		}

		/* @devnote 通信処理 */
		private void DownloadAction(object sender, System.ComponentModel.DoWorkEventArgs e)
		{
			// The number of blocks written also bounds the read-back loop, so ids 1 through Count
			// are used for both.
			int maxId = blocks.Count;

			Logger.Info("Start downloading parameter");

			try
			{
				// Writes every block and commits them to flash, then opens a second session on the
				// same channel and reads every block back; one finally closes whichever session is
				// open.
				try
				{
					// 接続開始
					Logger.Info("Channel Connecting...");
					progress.UpdateStateAsync(-1, TextId.G010);
					ChannelConnect(TextId.M014E);

					// 通信開始
					Logger.Info("Session Connecting...");
					progress.UpdateStateAsync(-1, TextId.G011);
					StartCommunication(TextId.M014E);

					// 認証
					Logger.Info("Authenticating...");
					progress.UpdateStateAsync(-1, TextId.G012);
					Authenticate(TextId.M014E, TextId.M015E);

					// オプション情報取得
					Logger.Info("Getting parameter...");
					progress.UpdateStateAsync();
					string type;
					string mcu1VerMajor;
					string mcu1VerMinor;
					string mcu2VerMajor;
					string mcu2VerMinor;
					GetOption(out type, out mcu1VerMajor, out mcu1VerMinor, out mcu2VerMajor, out mcu2VerMinor,
						TextId.M014E);

					// 機種チェック
					if (type != parameterDefinitions.ModelCode)
					{
						result.ErrorMessageId = TextId.M016E;
						throw new CommunicationException();
					}
					// バージョンチェック
					if (mcu1VerMajor != parameterDefinitions.ParameterVersion)
					{
						result.ErrorMessageId = TextId.M017E;
						throw new CommunicationException();
					}

					// 書込開始
					Logger.Info("Start downloading blocks");
					progress.UpdateStateAsync(-1, TextId.G013);
					StartDownload();

					// 指定されたIDのパラメータを順に設定
					for (int id=1; id<=maxId; ++id)
					{
						Logger.Info("Download block:" + id);
						progress.UpdateStateAsync();
						// Blocks must hold ids 1 through Count; DownloadBlock sends each one as a
						// 24-byte packet.
						DownloadBlock(id);
					}

					// 書込終了
					Logger.Info("Download completed...");
					progress.UpdateStateAsync(-1, TextId.G014);
					// Asks for the write result; a failed write report throws with M018E before
					// any flash commit.
					EndDownload();

					// 書込終了後の処理
					Logger.Info("Writing to flash...");
					progress.UpdateStateAsync();
					WriteBlocksToFlash();

					// 通信終了
					Logger.Info("Session Disconnecting...");
					progress.UpdateStateAsync(-1, TextId.G016);
					// Passing false means a sequence-error refusal is not tolerated here.
					// StopCommunication never throws, so the flow continues into the new session
					// in every case.
					StopCommunication(TextId.M021E, false);

					// 通信開始
					Logger.Info("Session Connecting...");
					progress.UpdateStateAsync(-1, TextId.G011);
					// The device is entered again with the same password, and the same model and
					// version checks are repeated before the read-back.
					StartCommunication(TextId.M014E);

					// 認証
					Logger.Info("Authenticating...");
					progress.UpdateStateAsync(-1, TextId.G012);
					Authenticate(TextId.M014E, TextId.M015E);

					// オプション情報取得
					Logger.Info("Getting parameter...");
					progress.UpdateStateAsync();
					GetOption(out type, out mcu1VerMajor, out mcu1VerMinor, out mcu2VerMajor, out mcu2VerMinor,
						TextId.M014E);

					// 機種チェック
					if (type != parameterDefinitions.ModelCode)
					{
						result.ErrorMessageId = TextId.M016E;
						throw new CommunicationException();
					}
					// バージョンチェック
					if (mcu1VerMajor != parameterDefinitions.ParameterVersion)
					{
						result.ErrorMessageId = TextId.M017E;
						throw new CommunicationException();
					}

					// 読込開始
					Logger.Info("Start uploading...");
					progress.UpdateStateAsync(-1, TextId.G015);
					StartUpload2();

					// 空のブロック集合を作成
					blocks = new Blocks();

					// 指定されたIDのパラメータを順に取得
					for (int id=1; id<=maxId; ++id)
					{
						Logger.Info("Upload block:" + id);
						progress.UpdateStateAsync();
						// UploadBlock2 differs from UploadBlock only in reporting M020E on
						// failure; it adds into the fresh collection created just above.
						UploadBlock2(id);
					}
				}
				finally
				{
					// 通信終了
					Logger.Info("Session Disconnecting...");
					progress.UpdateStateAsync(-1, TextId.G016);
					StopCommunication(TextId.M021E, true);

					// 接続終了
					Logger.Info("Channel Disconnecting...");
					progress.UpdateStateAsync(-1, TextId.G017);
					ChannelDisconnect(TextId.M021E);
				}

				Logger.Info("Downloading complete");
			}
			catch (CommunicationException)
			{
				Logger.Error("Communication error:{0}, {1}, {2}, {3}", result.IsTimeout, result.Success, result.ErrorCode, result.ErrorMessageId);
			}
			catch (Exception ex)
			{
				Logger.Error(ex, "Unexpected Exception");
				result.SetResult(false, true, 0xFF);
				result.ErrorMessageId = TextId.M099E;
			}
		}

		#region パスワードの変更

		/// <summary>
		/// 安全ツールへ新しいパスワードを設定します。
		/// </summary>
		public CommunicationResult ChangePassword(string oldPassword, string newPassword, ParameterDefinitions definitions)
		{
			// Fixed step count matching the eight progress updates in ChangePasswordAction.
			int stepTotal = 8;
			// Authenticate sends this field, so the old password grants access before the new one
			// is sent.
			this.password = oldPassword;
			this.parameterDefinitions = definitions;

			progress = new ProgressWindow(stepTotal);
			using (ProgressWindow p = progress)
			{
				System.ComponentModel.BackgroundWorker backgroundWorker = new System.ComponentModel.BackgroundWorker();
				backgroundWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(this.ChangePasswordAction);
				backgroundWorker.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.OnCompleted);
				// The new password travels as the worker argument rather than in a field.
				backgroundWorker.RunWorkerAsync(newPassword);

				// 進捗ウインドウを表示（ブロック）
				progress.ShowDialog();
			}

			return result;
		}

		/* @devnote 通信処理 */
		private void ChangePasswordAction(object sender, System.ComponentModel.DoWorkEventArgs e)
		{
			string newPassword = (string)e.Argument;

			Logger.Info("Start changing password");

			try
			{
				try
				{
					// 接続開始
					Logger.Info("Channel Connecting...");
					progress.UpdateStateAsync(-1, TextId.G050);
					ChannelConnect(TextId.M028E);

					// 通信開始
					Logger.Info("Session Connecting...");
					progress.UpdateStateAsync(-1, TextId.G051);
					StartCommunication(TextId.M028E);

					// 認証
					Logger.Info("Authenticating...");
					progress.UpdateStateAsync(-1, TextId.G052);
					Authenticate(TextId.M028E, TextId.M029E);

					// オプション情報取得
					Logger.Info("Getting parameter...");
					progress.UpdateStateAsync();
					string type;
					string mcu1VerMajor;
					string mcu1VerMinor;
					string mcu2VerMajor;
					string mcu2VerMinor;
					GetOption(out type, out mcu1VerMajor, out mcu1VerMinor, out mcu2VerMajor, out mcu2VerMinor,
						TextId.M028E);

					// 機種チェック
					if (type != parameterDefinitions.ModelCode)
					{
						// Only the model code is checked here; versions are not compared for a
						// password change.
						result.ErrorMessageId = TextId.M030E;
						throw new CommunicationException();
					}

					// パスワードを設定
					Logger.Info("Changing password...");
					progress.UpdateStateAsync(-1, TextId.G053);
					// The new password is sent first and is written to flash only after the device
					// reports that it accepted it.
					NewPassword(newPassword);

					// パスワードを書込
					Logger.Info("Writing to flash...");
					progress.UpdateStateAsync(-1, TextId.G053);
					WritePasswordToFlash();
				}
				finally
				{
					// 通信終了
					Logger.Info("Session Disconnecting...");
					progress.UpdateStateAsync(-1, TextId.G054);
					StopCommunication(TextId.M033E, true);

					// 接続終了
					Logger.Info("Channel Disconnecting...");
					progress.UpdateStateAsync(-1, TextId.G055);
					ChannelDisconnect(TextId.M033E);
				}

				Logger.Info("Changing password complete");
			}
			catch (CommunicationException)
			{
				Logger.Error("Communication error:{0}, {1}, {2}, {3}", result.IsTimeout, result.Success, result.ErrorCode, result.ErrorMessageId);
			}
			catch (Exception ex)
			{
				Logger.Error(ex, "Unexpected Exception");
				result.SetResult(false, true, 0xFF);
				result.ErrorMessageId = TextId.M099E;
			}
		}
		#endregion パスワードの変更

		#region 個別操作
		/* @devnote チャネルの接続 */
		private void ChannelConnect(TextId errorMessageId)
		{
			// Records the connect outcome with error code 0, and throws with the caller's message
			// id when result then reports a timeout.
			bool timeout = transferChannel.FsChannelConnect();
			result.SetResult(!timeout, timeout, 0);
			if (result.IsTimeout)
			{
				result.ErrorMessageId = errorMessageId;
				throw new CommunicationException();
			}
		}

		/* @devnote チャネルの切断 */
		private void ChannelDisconnect(TextId errorMessageId)
		{
			bool timeout = transferChannel.FsChannelDisconnect();
			// Records the disconnect outcome only if result still shows no earlier problem, so the
			// first failure stays reported. A throw here escapes the finally and reaches the
			// worker's catch.
			if (!result.IsTimeout && result.Success && result.ErrorCode == 0)
			{
				result.SetResult(!timeout, timeout, 0);
				if (result.IsTimeout)
				{
					result.ErrorMessageId = errorMessageId;
					throw new CommunicationException();
				}
			}
		}

		/* @devnote 通信開始のコマンドを送信 */
		private void StartCommunication(TextId errorMessageId)
		{
			bool responseOK = false;
			byte errCode = 0;

			bool timeout = false;
			// The command helpers share this loop pattern: they retry only when the returned flag
			// held in timeout is true, the response is not OK and the error code is busy (51). Any
			// other outcome ends the loop at once.
			for (int retryCount=0; retryCount<MaxRetryCount; ++retryCount)
			{
				timeout = transferChannel.FsCmdPcAccessStart(out responseOK, out errCode);
				if (!timeout || responseOK || errCode != BusyError) break;
				Thread.Sleep(BusyError);
			}

			// The last attempt's flags and code are what get recorded, including a busy code if
			// all 40 attempts were busy.
			result.SetResult(!timeout, responseOK, errCode);
			if (result.IsTimeout || !result.Success)
			{
				result.ErrorMessageId = errorMessageId;
				throw new CommunicationException();
			}
		}

		/* @devnote 通信終了のコマンドを送信 */
		private void StopCommunication(TextId errorMessageId, bool flagSeqErrIsOK)
		{
			bool responseOK = false;
			byte errCode = 0;

			bool timeout = false;
			// This uses the same busy retry as the other helpers, pausing RetryDelay (100 ms)
			// between attempts.
			for (int retryCount=0; retryCount<MaxRetryCount; ++retryCount)
			{
				timeout = transferChannel.FsCmdCompletingPcAccessMode(out responseOK, out errCode);
				if (!timeout || responseOK || (errCode != BusyError)) break;
				Thread.Sleep(RetryDelay);
			}

			// As in ChannelDisconnect, an earlier failure is left untouched. This method records
			// but never throws, so cleanup always continues to the channel disconnect.
			if (!result.IsTimeout && result.Success && result.ErrorCode == 0)
			{
				result.SetResult(!timeout, responseOK, errCode);
				// With flagSeqErrIsOK true, a refusal with code 50 gets no message id; a timeout
				// or any other refusal gets the caller's id.
				if (result.IsTimeout || (!result.Success && (!flagSeqErrIsOK || (errCode != SeqError))))
				{
					result.ErrorMessageId = errorMessageId;
					result.SetResult(!timeout, responseOK, errCode);
				}
			}
		}

		/* @devnote オプション情報取得のコマンドを送信 */
		private void GetOption(
			out string type, out string mcu1VerMajor, out string mcu1VerMinor, out string mcu2VerMajor, out string mcu2VerMinor,
			TextId commErrorMessageId)
		{
			bool responseOK = false;
			byte errCode = 0;

			byte i2cType = 0;
			ushort i2cMcu1SystemVersion = 0;
			ushort i2cMcu2SystemVersion = 0;

			bool timeout = false;
			for (int retryCount=0; retryCount<MaxRetryCount; ++retryCount)
			{
				timeout = transferChannel.FsCmdRequiringSafetyOptionCheck(
					out responseOK, out errCode, out i2cType, out i2cMcu1SystemVersion, out i2cMcu2SystemVersion);
				if (!timeout || responseOK || (errCode != BusyError)) break;
				Thread.Sleep(BusyError);
			}

			// The out values are assigned only after a successful reply; on failure the throw
			// leaves the method first.
			result.SetResult(!timeout, responseOK, errCode);
			if (result.IsTimeout || !result.Success)
			{
				result.ErrorMessageId = commErrorMessageId;
				throw new CommunicationException();
			}

			// The model byte becomes two hex digits, so 0x1A gives "1A". Each 16-bit version
			// splits into a high-byte major and a low-byte minor, each shown as at least two
			// decimal digits, so 0x0203 gives "02" and "03".
			type = i2cType.ToString("X2");
			mcu1VerMajor = (i2cMcu1SystemVersion / 256).ToString("D2");
			mcu1VerMinor = (i2cMcu1SystemVersion % 256).ToString("D2");
			mcu2VerMajor = (i2cMcu2SystemVersion / 256).ToString("D2");
			mcu2VerMinor = (i2cMcu2SystemVersion % 256).ToString("D2");
		}

		/* @devnote 理メーカーパスワード送信のコマンドを送信 */
		private void Authenticate(TextId execErrorMessageId, TextId errorMessageId)
		{
			bool responseOK = false;
			byte errCode = 0;
			bool authResult = false;

			bool timeout = false;
			for (int retryCount=0; retryCount<MaxRetryCount; ++retryCount)
			{
				timeout = transferChannel.FsCmdSendingPassword(password, out responseOK, out errCode, out authResult);
				if (!timeout || responseOK || (errCode != BusyError)) break;
				Thread.Sleep(BusyError);
			}

			result.SetResult(!timeout, responseOK, errCode);
			// authRslt is recorded before the checks, so result carries it even when the call
			// fails.
			result.AddParameter("authRslt", authResult);
			if (result.IsTimeout || !result.Success)
			{
				result.ErrorMessageId = execErrorMessageId;
				throw new CommunicationException();
			}
			// A reply that arrives but rejects the password uses the second message id, which
			// separates a wrong password from a communication failure.
			if (!authResult)
			{
				result.ErrorMessageId = errorMessageId;
				throw new CommunicationException();
			}
		}

		/* @devnote 読み込み開始（全データ）のコマンドを送信 */
		private void StartUpload()
		{
			bool responseOK = false;
			byte errCode = 0;

			bool timeout = false;
			for (int retryCount=0; retryCount<MaxRetryCount; ++retryCount)
			{
				timeout = transferChannel.FsCmdRequiringToStartReading(out responseOK, out errCode);
				if (!timeout || responseOK || (errCode != BusyError)) break;
				Thread.Sleep(BusyError);
			}

			result.SetResult(!timeout, responseOK, errCode);
			if (result.IsTimeout || !result.Success)
			{
				// Upload's read errors report M026E; StartUpload2 sends the same command but
				// reports M020E for Download's read-back.
				result.ErrorMessageId = TextId.M026E;
				throw new CommunicationException();
			}
		}

		/* @devnote 読み込み開始（全データ）のコマンドを送信 */
		private void StartUpload2()
		{
			bool responseOK = false;
			byte errCode = 0;

			bool timeout = false;
			for (int retryCount=0; retryCount<MaxRetryCount; ++retryCount)
			{
				timeout = transferChannel.FsCmdRequiringToStartReading(out responseOK, out errCode);
				if (!timeout || responseOK || (errCode != BusyError)) break;
				Thread.Sleep(BusyError);
			}

			result.SetResult(!timeout, responseOK, errCode);
			if (result.IsTimeout || !result.Success)
			{
				result.ErrorMessageId = TextId.M020E;
				throw new CommunicationException();
			}
		}

		/* @devnote データ送受信（読込）のコマンドを送信 */
		private void UploadBlock(int id)
		{
			bool responseOK = false;
			byte errCode = 0;
			byte[] blockData = null;

			bool timeout = false;
			for (int retryCount=0; retryCount<MaxRetryCount; ++retryCount)
			{
				// The block id is sent as a single byte.
				timeout = transferChannel.FsCmdSendingReadingPacket(out responseOK, out errCode, (byte)id, out blockData);
				if (!timeout || responseOK || (errCode != BusyError)) break;
				Thread.Sleep(BusyError);
			}

			result.SetResult(!timeout, responseOK, errCode);
			if (result.IsTimeout || !result.Success)
			{
				result.ErrorMessageId = TextId.M026E;
				throw new CommunicationException();
			}

			// ブロックをコピーして格納
			// ブロックの合計のバイト数、メモリを確保し0クリア
			byte[] buff = new byte[parameterDefinitions.GetBlockSizeTotal(id)];
			// The stored buffer is sized from the definitions' total for this id, and only its
			// first 24 bytes come from the reply. With a total of 40 bytes, bytes 24 to 39 stay
			// zero; with a total of 16, only 16 reply bytes are kept.
			Array.Clear(buff, 0, buff.Length);
			// ブロック１個分のバイト数だけを格納
			Buffer.BlockCopy(blockData, 0, buff, 0, Math.Min(buff.Length, 24));
			// The buffer is stored under the same id that was requested.
			blocks.AddBlock(id, buff);
		}

		private void UploadBlock2(int id)
		{
			bool responseOK = false;
			byte errCode = 0;
			byte[] blockData = null;

			bool timeout = false;
			for (int retryCount=0; retryCount<MaxRetryCount; ++retryCount)
			{
				timeout = transferChannel.FsCmdSendingReadingPacket(out responseOK, out errCode, (byte)id, out blockData);
				if (!timeout || responseOK || (errCode != BusyError)) break;
				Thread.Sleep(BusyError);
			}

			result.SetResult(!timeout, responseOK, errCode);
			if (result.IsTimeout || !result.Success)
			{
				result.ErrorMessageId = TextId.M020E;
				throw new CommunicationException();
			}

			// ブロックをコピーして格納
			// ブロックの合計のバイト数、メモリを確保し0クリア
			byte[] buff = new byte[parameterDefinitions.GetBlockSizeTotal(id)];
			Array.Clear(buff, 0, buff.Length);
			// ブロック１個分のバイト数だけを格納
			Buffer.BlockCopy(blockData, 0, buff, 0, Math.Min(buff.Length, 24));
			blocks.AddBlock(id, buff);
		}

		/* @devnote 書込開始（全データ）のコマンドを送信 */
		private void StartDownload()
		{
			bool responseOK = false;
			byte errCode = 0;

			bool timeout = false;
			for (int retryCount=0; retryCount<MaxRetryCount; ++retryCount)
			{
				timeout = transferChannel.FsCmdRequiringToStartWriting(out responseOK, out errCode);
				if (!timeout || responseOK || (errCode != BusyError)) break;
				Thread.Sleep(BusyError);
			}

			result.SetResult(!timeout, responseOK, errCode);
			if (result.IsTimeout || !result.Success)
			{
				result.ErrorMessageId = TextId.M018E;
				throw new CommunicationException();
			}
		}

		/* @devnote データ送受信（書込）のコマンドを送信 */
		private void DownloadBlock(int id)
		{
			bool responseOK = false;
			byte errCode = 0;
			bool procOK = false;

			// ブロック１個分ずつ格納
			byte[] blockData = new byte[24];
			// Packs the block into a fixed 24-byte packet: a shorter block is zero-padded, and a
			// longer one is cut to its first 24 bytes.
			Array.Clear(blockData, 0, blockData.Length);
			Buffer.BlockCopy(blocks.GetBlock(id), 0, blockData, 0, Math.Min(blockData.Length, blocks.GetBlock(id).Length));

			bool timeout = false;
			for (int retryCount=0; retryCount<MaxRetryCount; ++retryCount)
			{
				timeout = transferChannel.FsCmdSendingWritingPacket(out responseOK, out errCode, (byte)id, blockData, out procOK);
				if (!timeout || responseOK || (errCode != BusyError)) break;
				Thread.Sleep(BusyError);
			}

			result.SetResult(!timeout, responseOK, errCode);
			if (result.IsTimeout || !result.Success)
			{
				result.ErrorMessageId = TextId.M018E;
				throw new CommunicationException();
			}
			// procOK is the device's verdict on the packet, and a false verdict fails with the
			// same message as a transport error.
			if (!procOK)
			{
				result.ErrorMessageId = TextId.M018E;
				throw new CommunicationException();
			}
		}

		/* @devnote 書込終了（全データ）のコマンドを送信 */
		private void EndDownload()
		{
			bool responseOK = false;
			byte errCode = 0;
			bool procOK = false;

			bool timeout = false;
			for (int retryCount=0; retryCount<MaxRetryCount; ++retryCount)
			{
				timeout = transferChannel.FsCmdRequiringWritingResult(out responseOK, out errCode, out procOK);
				if (!timeout || responseOK || (errCode != BusyError)) break;
				Thread.Sleep(BusyError);
			}
			
			result.SetResult(!timeout, responseOK, errCode);
			// procRslt is stored before the checks, so result keeps the device's write verdict
			// even on failure.
			result.AddParameter("procRslt", procOK);
			if (result.IsTimeout || !result.Success)
			{
				result.ErrorMessageId = TextId.M018E;
				throw new CommunicationException();
			}
			if (!procOK)
			{
				result.ErrorMessageId = TextId.M018E;
				throw new CommunicationException();
			}
		}

		/* @devnote 書込書込終了後の処理（書込終了）のコマンドを送信 */
		private void WriteBlocksToFlash()
		{
			bool responseOK = false;
			byte errCode = 0;
			bool procOK = false;

			bool timeout = false;
			for (int retryCount=0; retryCount<MaxRetryCount; ++retryCount)
			{
				timeout = transferChannel.FsCmdRequiringWritingDataToFlash(out responseOK, out errCode, out procOK);
				if (!timeout || responseOK || (errCode != BusyError)) break;
				// This helper pauses RetryDelay between busy retries.
				Thread.Sleep(RetryDelay);
			}
			
			result.SetResult(!timeout, responseOK, errCode);
			result.AddParameter("procRslt", procOK);
			if (result.IsTimeout || !result.Success)
			{
				result.ErrorMessageId = TextId.M019E;
				throw new CommunicationException();
			}
			if (!procOK)
			{
				result.ErrorMessageId = TextId.M019E;
				throw new CommunicationException();
			}
		}

		/* @devnote 新しいメーカーパスワード送信（パスワード設定・変更）のコマンドを送信 */
		private void NewPassword(string newPassword)
		{
			bool responseOK = false;
			byte errCode = 0;
			bool procOK = false;

			bool timeout = false;
			for (int retryCount=0; retryCount<MaxRetryCount; ++retryCount)
			{
				// The device's verdict in procOK must be true before WritePasswordToFlash runs.
				timeout = transferChannel.FsCmdRequiringWritingNewPassword(out responseOK, out errCode, newPassword, out procOK);
				if (!timeout || responseOK || (errCode != BusyError)) break;
				Thread.Sleep(BusyError);
			}
			
			result.SetResult(!timeout, responseOK, errCode);
			result.AddParameter("procRslt", procOK);
			if (result.IsTimeout || !result.Success)
			{
				result.ErrorMessageId = TextId.M031E;
				throw new CommunicationException();
			}
			if (!procOK)
			{
				result.ErrorMessageId = TextId.M031E;
				throw new CommunicationException();
			}
		}

		/* @devnote 書込書込終了後の処理（書込終了）のコマンドを送信 */
		private void WritePasswordToFlash()
		{
			bool responseOK = false;
			byte errCode = 0;
			bool procOK = false;

			bool timeout = false;
			for (int retryCount=0; retryCount<MaxRetryCount; ++retryCount)
			{
				timeout = transferChannel.FsCmdRequiringWritingNewPasswordToFlash(out responseOK, out errCode, out procOK);
				if (!timeout || responseOK || (errCode != BusyError)) break;
				Thread.Sleep(BusyError);
			}

			result.SetResult(!timeout, responseOK, errCode);
			result.AddParameter("procRslt", procOK);
			if (result.IsTimeout || !result.Success)
			{
				// M032E covers both a transport failure and a rejected flash write.
				result.ErrorMessageId = TextId.M032E;
				throw new CommunicationException();
			}
			if (!procOK)
			{
				result.ErrorMessageId = TextId.M032E;
				throw new CommunicationException();
			}
		}
		#endregion 個別操作
	}
}
