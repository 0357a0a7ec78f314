/*
 * Registers the application's menu commands with the component framework, each as a command name
 * plus an execute delegate and a state delegate. Most commands search the focused window's
 * controls for one implementing a per-command interface and pass Execute or GetCommandState to it.
 * File and Undo/Redo entries wrap framework commands captured at startup. Event hooks are added in
 * stages: lifecycle events in Initialize, solution events at StartupCompleting, and editor, focus
 * and activation events at StartupCompleted. mTemplateSaveFlag switches close and shutdown to a
 * save-as prompt, and parameter or program URIs are resolved into opened or activated editors.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.IO;
using System.ComponentModel;
using System.Reflection;
using Syritia.Components;
using Syritia.ObjectStore;
using Syritia.ObjectStore.Model;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStoreUI;
using Syritia.UIFramework;
using System.Collections.Generic;
using Syritia.Views;
using Draviria.Integration;
using Draviria.IntegrationDomain;
using Draviria.IntegrationUI;
using Draviria.Mediator.Commands;

namespace Draviria.Mediator {
	/// <summary>
	/// アプリケーション コマンド管理コンポーネント。
	/// </summary>
	public class CommandManager : SyritiaComponent, IJumpResolver {
		#region コマンド名
		/// <summary>ファイル＞新規作成</summary>
		private const string CommandNameFileNew = @"File.New";
		/// <summary>ファイル＞開く</summary>
		private const string CommandNameFileOpen = @"File.Open";
		/// <summary>ファイル＞閉じる</summary>
		private const string CommandNameFileClose = @"File.Close";
		/// <summary>ファイル＞上書き保存</summary>
		private const string CommandNameFileSave = @"File.Save";
		/// <summary>ファイル＞名前を付けて保存</summary>
		private const string CommandNameFileSaveAs = @"File.SaveAs";
		/// <summary>ファイル＞印刷</summary>
		private const string CommandNameFilePrint = @"File.Print";
		/// <summary>編集＞元に戻す</summary>
		private const string CommandNameEditUndo = @"Edit.Undo";
		/// <summary>編集＞やり直し</summary>
		private const string CommandNameEditRedo = @"Edit.Redo";
		/// <summary>編集＞切り取り</summary>
		private const string CommandNameEditCut = @"Edit.Cut";
		/// <summary>編集＞コピー</summary>
		private const string CommandNameEditCopy = @"Edit.Copy";
		/// <summary>編集＞貼り付け</summary>
		private const string CommandNameEditPaste = @"Edit.Paste";
		/// <summary>編集＞挿入</summary>
		private const string CommandNameEditInsert = @"Edit.Insert";
		/// <summary>編集＞削除</summary>
		private const string CommandNameEditDelete = @"Edit.Delete";
		/// <summary>編集＞検索</summary>
		private const string CommandNameEditFind = @"Edit.Find";
		/// <summary>編集＞置換</summary>
		private const string CommandNameEditReplace = @"Edit.Replace";
		/// <summary>構成＞装置追加</summary>
		private const string CommandNameConfigurationAddDevice = @"Configuration.AddDevice";
		/// <summary>構成＞接続</summary>
		private const string CommandNameConfigurationConnect = @"Configuration.Connect";
		/// <summary>構成＞切断</summary>
		private const string CommandNameConfigurationDisconnect = @"Configuration.Disconnect";
		/// <summary>構成＞スキャン</summary>
		private const string CommandNameConfigurationScan = @"Configuration.Scan";
		/// <summary>構成＞装置削除</summary>
		private const string CommandNameConfigurationDelete = @"Configuration.Delete";
		/// <summary>構成＞プロジェクト設定</summary>
		private const string CommandNameConfigurationSettings = @"Configuration.Settings";
		/// <summary>構成＞SCS PLC IF変更専用テンプレート＞新規作成</summary>
		private const string CommandNameConfigurationNewUserTemplate = @"Configuration.NewUserTemplate";
		/// <summary>構成＞SCS PLC IF変更専用テンプレート＞ファイルから取込む</summary>
		private const string CommandNameConfigurationImportUserTemplate = @"Configuration.ImportUserTemplate";
		/// <summary>構成＞SCS PLC IF変更専用テンプレート＞開く</summary>
		private const string CommandNameConfigurationOpenUserTemplate = @"Configuration.OpenUserTemplate";
		/// <summary>構成＞SCS PLC IF変更専用テンプレート＞専用テンプレートを削除する</summary>
		private const string CommandNameConfigurationDeleteUserTemplate = @"Configuration.DeleteUserTemplate";
		/// <summary>構成＞構成ファイルを読み込む</summary>
		private const string CommandNameConfigurationUpdateCatalog = @"Configuration.UpdateCatalog";
		/// <summary>パラメータ＞現在値にて比較</summary>
		private const string CommandNameParameterCompareToCurrentValue = @"Parameter.CompareToCurrentValue";
		/// <summary>パラメータ＞初期値（ファイル設定値）にて比較</summary>
		private const string CommandNameParameterCompareToDefaultValue = @"Parameter.CompareToDefaultValue";
		/// <summary>パラメータ＞ファイル値にて比較</summary>
		private const string CommandNameParameterCompareToFileValue = @"Parameter.CompareToFileValue";
		/// <summary>パラメータ＞ダウンロード</summary>
		private const string CommandNameParameterDownload = @"Parameter.Download";
		/// <summary>パラメータ＞全てをダウンロード</summary>
		private const string CommandNameParameterDownloadAll = @"Parameter.DownloadAll";
		/// <summary>パラメータ＞変更のあった項目のみダウンロード</summary>
		private const string CommandNameParameterDownloadChanged = @"Parameter.DownloadChanged";
		/// <summary>パラメータ＞アップロード</summary>
		private const string CommandNameParameterUpload = @"Parameter.Upload";
		/// <summary>パラメータ＞全てをアップロード</summary>
		private const string CommandNameParameterUploadAll = @"Parameter.UploadAll";
		/// <summary>パラメータ＞ファイルから取込む</summary>
		private const string CommandNameParameterImport = @"Parameter.Import";
		/// <summary>パラメータ＞ファイルに出力する</summary>
		private const string CommandNameParameterExport = @"Parameter.Export";
		/// <summary>モニタ＞リストの作成</summary>
		private const string CommandNameMonitorNew = @"Monitor.New";
		/// <summary>モニタ＞リストを削除する</summary>
		private const string CommandNameMonitorDelete = @"Monitor.Delete";
		/// <summary>モニタ＞リスト表示設定</summary>
		private const string CommandNameMonitorSettings = @"Monitor.Settings";
		/// <summary>モニタ＞グラフ表示設定</summary>
		private const string CommandNameMonitorGraphSettings = @"Monitor.GraphSettings";
		/// <summary>モニタ＞モニタ開始</summary>
		private const string CommandNameMonitorStart = @"Monitor.Start";
		/// <summary>モニタ＞モニタ停止</summary>
		private const string CommandNameMonitorStop = @"Monitor.Stop";
		/// <summary>モニタ＞縦軸表示スケール拡大</summary>
		private const string CommandNameMonitorZoomOut = @"Monitor.ZoomOut";
		/// <summary>モニタ＞縦軸表示スケール縮小</summary>
		private const string CommandNameMonitorZoomIn = @"Monitor.ZoomIn";
		/// <summary>モニタ＞ファイルから取込む</summary>
		private const string CommandNameMonitorImport = @"Monitor.Import";
		/// <summary>モニタ＞ファイルに出力する</summary>
		private const string CommandNameMonitorExport = @"Monitor.Export";
		/// <summary>プログラム＞新規作成</summary>
		private const string CommandNameProgramNew = @"Program.New";
		/// <summary>プログラム＞追加</summary>
		private const string CommandNameProgramAdd = @"Program.Add";
		/// <summary>プログラム＞削除</summary>
		private const string CommandNameProgramDel = @"Program.Del";
		/// <summary>プログラム＞コンパイル</summary>
		private const string CommandNameProgramCompile = @"Program.Compile";
		/// <summary>プログラム＞ダウンロード</summary>
		private const string CommandNameProgramDownload = @"Program.Download";
		/// <summary>プログラム＞アップロード</summary>
		private const string CommandNameProgramUpload = @"Program.Upload";
		/// <summary>プログラム＞コンパイル＆ダウンロード</summary>
		private const string CommandNameProgramCompileDownload = @"Program.CompileDownload";
		/// <summary>プログラム＞ダウンロード＆アップロード用パスワードの設定</summary>
		private const string CommandNameProgramPasswordSet = @"Program.PasswordSet";
		/// <summary>プログラム＞プログラムファイルに保存</summary>
		private const string CommandNameProgramSave = @"Program.Save";
		/// <summary>プログラム＞プログラムファイルから読み込み</summary>
		private const string CommandNameProgramLoad = @"Program.Load";
		/// <summary>プログラム＞全てのプログラムを空にする</summary>
		private const string CommandNameProgramClear = @"Program.Clear";
		/// <summary>プログラム＞連続実行開始</summary>
		private const string CommandNameProgramRun = @"Program.Run";
		/// <summary>プログラム＞連続実行継続</summary>
		private const string CommandNameProgramContinue = @"Program.Continue";
		/// <summary>プログラム＞連続実行停止</summary>
		private const string CommandNameProgramStop = @"Program.Stop";
		/// <summary>プログラム＞ファイルから取込む</summary>
		private const string CommandNameProgramImport = @"Program.Import";
		/// <summary>プログラム＞ファイルに出力する</summary>
		private const string CommandNameProgramExport = @"Program.Export";
		/// <summary>ウィザード＞ウィザードのコマンドコレクション</summary>
		private const string CommandNameWizardCommandCollection = @"Wizard.WizardCommandCollection";
		/// <summary>拡張＞グループ一覧</summary>
		private const string CommandNameExtrasLauncherItemCollection = @"Extras.LauncherItemCollection";
		/// <summary>拡張＞グループ設定</summary>
		private const string CommandNameExtrasLauncherSettings = @"Extras.LauncherSettings";
		/// <summary>ヘルプ＞目次とキーワード索引</summary>
		private const string CommandNameHelpHelp = @"Help.Help";
		/// <summary>ヘルプ＞バージョン情報</summary>
		private const string CommandNameHelpVersion = @"Help.Version";
		#endregion
		#region ジャンプ
		#region プロトコル名
		/// <summary>「パラメータ値」ジャンプ先プロトコル名</summary>
		private const string JumpProtocolNameOfParameter = @"parameter";
		#endregion
		#endregion
		#region プライベート メンバ
		/// <summary>ファイル＞新規作成のコマンド</summary>
		private Command mFileNewCommand;
		/// <summary>ファイル＞開くのコマンド</summary>
		private Command mFileOpenCommand;
		/// <summary>ファイル＞閉じるのコマンド</summary>
		private Command mFileCloseCommand;
		/// <summary>ファイル＞上書き保存のコマンド</summary>
		private Command mFileSaveCommand;
		/// <summary>ファイル＞名前を付けて保存のコマンド</summary>
		private Command mFileSaveAsCommand;
		/// <summary>編集＞元に戻すのコマンド</summary>
		private Command mEditUndoCommand;
		/// <summary>編集＞やり直しのコマンド</summary>
		private Command mEditRedoCommand;
        /// <summary>UIフレームワークサービスオブジェクト</summary>
        private IUIFramework mUIFramework;
		/// <summary>オブジェクトストアサービスオブジェクト</summary>
		private IObjectStore mObjectStore;
		/// <summary>プログレスサービスオブジェクト</summary>
		private IProgress mProgress;
		/// <summary>装置コンテナカタログサービスオブジェクト</summary>
		private IDeviceContainerCatalog mDeviceContainerCatalog;
		/// <summary>構成サービスオブジェクト</summary>
		private IConfiguration mConfiguration;
		/// <summary>モニタ管理サービスオブジェクト</summary>
		private IMonitorManager mMonitorManager;
		/// <summary>メッセージログサービスオブジェクト</summary>
		private IMessageLogs2 mMessageLogs;
		/// <summary>プログラム＞アセンブリのコンフィグサービスオブジェクト</summary>
		private ISyritiaConfigurationService mProgramConfigurationService;
		/// <summary>削除対象ソリューション</summary>
		private List<string> mDeletingSolutionFiles;
		/// <summary>パラメータシートステータス最適化対象ソリューション</summary>
		private string mOptimizationSolutionFile = null;
		/// <summary>SCS用 PLC IF変更用テンプレート作成フラグ</summary>
		bool mTemplateSaveFlag = false;
		#endregion
		#region コンストラクタ
		/// <summary>
		/// 新規インスタンスを生成します。
		/// </summary>
		public CommandManager() {
			// The list exists from construction on, so Solution_SolutionClosing can append to it
			// without a null check. It gathers the connection strings of solutions that were still
			// unnamed when they closed. Adding does not check for duplicates.
			this.mDeletingSolutionFiles = new List<string>();
		}
		#endregion
		#region ISyritiaComponent
		/// <summary>
		/// イニシャライズ。
		/// コンポーネントインスタンス生成直後に呼び出されます。
		/// IComponentFramework の実装クラスから初期化処理を行う場合は、
		/// 必ず本メソッドから行って下さい。
		/// </summary>
		public override void Initialize() {
			// Only the four framework lifecycle events are hooked here. Solution events are hooked
			// later in ComponentFramework_StartupCompleting, and UI events in
			// ComponentFramework_StartupCompleted. A failure is traced and shown in a box but not
			// rethrown. The component then stays loaded with whatever handlers were attached
			// before the exception.
			try {
				base.ComponentFramework.StartupCompleting +=
					new EventHandler(this.ComponentFramework_StartupCompleting);
				base.ComponentFramework.StartupCompleted +=
					new EventHandler(this.ComponentFramework_StartupCompleted);
				base.ComponentFramework.Terminating +=
					new CancelEventHandler(this.ComponentFramework_Terminating);
				base.ComponentFramework.Terminated +=
					new EventHandler(this.ComponentFramework_Terminated);
			}
			catch (Exception Exc) {
				// Nearly every handler and command in this class ends in this shape: trace the
				// exception message, then show it in an error box whose caption is the application
				// name from CommonResources.
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		#endregion
		#region IJumpResolver メンバ
		/// <summary>
		/// 飛び先を解決できるかどうかを判定します。
		/// </summary>
		/// <param name="destination">飛び先の識別子。</param>
		/// <returns>挿入できる場合は true、それ以外は false。</returns>
		public bool CanJump(Uri destination) {
			// Result is set on every path, including the catch, so the method always returns an
			// answer instead of throwing. A null destination fails on the Scheme read and yields
			// false.
			bool Result;

			try {
				// The scheme test ignores case and uses the invariant culture. PARAMETER or
				// Parameter therefore takes the parameter-value path, which only needs the device
				// to resolve.
				if (string.Compare(destination.Scheme,
					CommandManager.JumpProtocolNameOfParameter, true, System.Globalization.CultureInfo.InvariantCulture) == 0) {
					Result = this.CanJumpParameter(destination);
				}
				else {
					// Any other scheme counts only if ProgramConfigurationListItem finds a program
					// configuration registered for it. The service is fetched on each call here
					// rather than through the cached ProgramConfigurationService property.
					ISyritiaConfigurationService ProgramConfigurationService =
						(ISyritiaConfigurationService)this.GetService(typeof(ISyritiaConfigurationService));
					ProgramConfigurationListItem ConfigItem = ProgramConfigurationListItem.GetJumpTargetProgramConfiguration(
						ProgramConfigurationService, destination.Scheme);
					if (ConfigItem != null) {
						Result = this.CanJumpProgram(destination);
					}
					else {
						// An unregistered scheme is not treated as an error: it reports false and
						// nothing is traced.
						Result = false;
					}
				}
			}
			catch (Exception Exc) {
				// Failures are traced but never shown, so asking whether a jump is possible never
				// raises a dialog.
				Result = false;
				Tracing.TraceEventError(0, Exc.Message);
			}
			return Result;
		}

		/// <summary>
		/// 指定された飛び先に対応するコンポーネントやビューに、制御を移します。
		/// </summary>
		/// <param name="destination">飛び先の識別子。</param>
		/// <param name="tag">追加情報。</param>
		public void JumpTo(Uri destination, object tag) {
			// Dispatch mirrors CanJump: the parameter scheme goes to JumpParameter, a registered
			// program scheme goes to JumpProgram, and an unregistered scheme is ignored. Unlike
			// CanJump, failures here are also shown to the user in an error box.
			try {
				if (string.Compare(destination.Scheme,
					CommandManager.JumpProtocolNameOfParameter, true, System.Globalization.CultureInfo.InvariantCulture) == 0) {
					this.JumpParameter(destination, tag);
				}
				else {
					ISyritiaConfigurationService ProgramConfigurationService =
						(ISyritiaConfigurationService)this.GetService(typeof(ISyritiaConfigurationService));
					ProgramConfigurationListItem ConfigItem = ProgramConfigurationListItem.GetJumpTargetProgramConfiguration(
						ProgramConfigurationService, destination.Scheme);
					if (ConfigItem != null) {
						// The configuration item supplies the assembly name and the full type
						// name. JumpProgram needs both to create a program editor by reflection
						// when no matching editor is open.
						this.JumpProgram(destination, tag, ConfigItem.ControlAssemblyName, ConfigItem.ControlType);
					}
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		#endregion
		#region ComponentFramework
		/// <summary>
		/// IComponentFramework.StartupCompleting イベント プロシージャ。
		/// </summary>
		/// <param name="sender">イベントの発信元。</param>
		/// <param name="e">イベント データを格納している EventArgs。</param>
		private void ComponentFramework_StartupCompleting(object sender, EventArgs e) {
			// Runs during startup, before StartupCompleted. It wires the five solution events that
			// drive the rest of the class: device and monitor construction on open, device data
			// commit on save, bookkeeping on closing, and teardown on closed.
			try {
				Tracing.TraceEventInformation(0, "StartupCompleting");

				// オブジェクトストア
				IObjectStore ObjectStore = this.ObjectStore;
				// Without an object store no solution event is hooked, so none of the Solution_
				// handlers in this class ever run for this instance.
				if (ObjectStore != null) {
					// ソリューション
					ObjectStore.Solution.SolutionCreating +=
						new EventHandler<SolutionCancelEventArgs>(this.Solution_SolutionCreating);
					ObjectStore.Solution.SolutionOpened +=
						new EventHandler<EventArgs>(this.Solution_SolutionOpened);
					ObjectStore.Solution.SolutionSaving +=
						new EventHandler<SolutionCancelEventArgs>(this.Solution_SolutionSaving);
					ObjectStore.Solution.SolutionClosing +=
						new EventHandler<SolutionCancelEventArgs>(this.Solution_SolutionClosing);
					ObjectStore.Solution.SolutionClosed +=
						new EventHandler<EventArgs>(this.Solution_SolutionClosed);
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// IComponentFramework.StartupCompleted イベント プロシージャ。
		/// </summary>
		/// <param name="sender">イベントの発信元。</param>
		/// <param name="e">イベント データを格納している EventArgs。</param>
		private void ComponentFramework_StartupCompleted(object sender, EventArgs e) {
			// Captures the framework's own file and undo/redo commands so the wrappers in this
			// class can delegate to them, then hooks editor, focus and main form events. The
			// commands are read from the object store UI component, so that component has to be
			// registered by the time this runs.
			try {
				Tracing.TraceEventInformation(0, "StartupCompleted");

				// Because of the direct cast, a component of another type raises
				// InvalidCastException. That lands in the catch and also skips the UI event hooks
				// further down. A null result only skips the command capture.
				ObjectStoreUIComponent ObjectStoreUIComponent =
					(ObjectStoreUIComponent)base.ComponentFramework.GetComponent("Syritia.ObjectStoreUI.ObjectStoreUIComponent");
				if (ObjectStoreUIComponent != null) {
					// Matching uses OriginalName against seven of the command name constants. A
					// name that is not found leaves its field null, and every wrapper checks for
					// null before using it. If a name appears twice, the later command wins.
					foreach (Command Command in ObjectStoreUIComponent.Commands) {
						switch (Command.OriginalName) {
							case CommandManager.CommandNameFileNew:
								this.mFileNewCommand = Command;
								break;
							case CommandManager.CommandNameFileOpen:
								this.mFileOpenCommand = Command;
								break;
							case CommandManager.CommandNameFileClose:
								this.mFileCloseCommand = Command;
								break;
							case CommandManager.CommandNameFileSave:
								this.mFileSaveCommand = Command;
								break;
							case CommandManager.CommandNameFileSaveAs:
								this.mFileSaveAsCommand = Command;
								break;
							case CommandManager.CommandNameEditUndo:
								this.mEditUndoCommand = Command;
								break;
							case CommandManager.CommandNameEditRedo:
								this.mEditRedoCommand = Command;
								break;
						}
					}
				}

				// UIフレームワーク
				IUIFramework UIFramework = this.UIFramework;
				// CurrentEditorChanged is used to hook each editor's Closing event. Focus changes
				// and main form activation both resync the object store's current transaction
				// domain through UpdateCurrentTransactionDomain. Without a UI framework none of
				// these are attached.
				if (UIFramework != null) {
					// エディタフレーム
					UIFramework.CurrentEditorChanged +=
						new EventHandler(this.UIFramework_CurrentEditorChanged);
					UIFramework.FocusedFrameworkWindowChanged +=
						new EventHandler(this.UIFramework_FocusedFrameworkWindowChanged);
					Form MainForm = UIFramework.MainForm;
					if (MainForm != null) {
						MainForm.Activated +=
							new EventHandler(this.MainForm_Activated);
					}
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// IComponentFramework.Terminating イベント プロシージャ。
		/// </summary>
		/// <param name="sender">イベントの発信元。</param>
		/// <param name="e">イベント データを格納している CancelEventArgs。</param>
		private void ComponentFramework_Terminating(object sender, CancelEventArgs e) {
			// Shutdown check that can be cancelled. Setting e.Cancel keeps the application
			// running. The busy-device, monitoring and connection prompts of
			// IsAllowedSolutionClose come first; only if they allow closing is the template save
			// prompt considered.
			try {
				Tracing.TraceEventInformation(0, "Terminating");

				bool Allow = this.IsAllowedSolutionClose();
				if (!Allow) {
					e.Cancel = true;
					return;
				}

				// While mTemplateSaveFlag is false nothing more happens here and shutdown
				// proceeds. When it is true, a Yes/No/Cancel prompt chooses between saving under a
				// new name, discarding the template work, or staying open.
				if (mTemplateSaveFlag) {
					//ソリューションを保存しますか？
					string message = Mediator.Properties.Messages.SavingSolutionMessage;
					string caption = Mediator.Properties.Messages.SavingSolutionTitle;
					DialogResult dialog = MessageBox.Show(message, caption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
					if (dialog == DialogResult.Yes) {
						//ソリューションを保存しますか？[はい]
						string iedWorkBeforePasss = this.Solution.ConnectionString;
						// The working directory is pointed at the user's documents folder before
						// the save-as runs. FileSaveAsCommandSaveAs does the same itself while the
						// template flag is set.
						Directory.SetCurrentDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Personal));

						// FileSaveAsCommandSaveAs returns false when the save-as command reports
						// no save, or when it throws after showing the error. Both cases cancel
						// shutdown.
						bool saveAs = this.FileSaveAsCommandSaveAs();
						if (saveAs) {
							//ユーザーが[保存]を押下

							string iedWorkAfterPasss = this.Solution.ConnectionString;
							// The flag is cleared before the solution is closed, so any later
							// check of it during this shutdown finds the template work already
							// handled.
							this.mTemplateSaveFlag = false;
							this.Solution.Close();

							if (!iedWorkAfterPasss.Equals(iedWorkBeforePasss)) {
								File.Delete(iedWorkBeforePasss);

								object context = null;
								object[] parameters = new string[1];
								this.IsNeedToOpenFile(parameters);
								parameters[0] = iedWorkBeforePasss;
								this.mFileOpenCommand.Execute(context, parameters);
							}
						}
						else {
							// Backing out of the save-as dialog keeps the application running with
							// the flag still set, so the next close or shutdown asks again.
							e.Cancel = true;
						}
					}
					else if (dialog == DialogResult.No) {
						//ソリューションを保存しますか？[いいえ]
						//ステータス更新前のデータに戻す
						this.mTemplateSaveFlag = false;

						// No discards the template work. The flag is already cleared, and the path
						// is read before Close so it is still at hand once the solution is closed.
						string templePass = this.Solution.ConnectionString;
						this.Solution.Close();
						//一時ソリューションファイルを削除
						File.Delete(templePass);
						
						object context = null;
						object[] parameters = new string[1];
						this.IsNeedToOpenFile(parameters);
						parameters[0] = templePass;
						this.mFileOpenCommand.Execute(context, parameters);
					}
					else {
						//ソリューションを保存しますか？[キャンセル]
						e.Cancel = true;    // アプリケーションの終了をキャンセル
					}
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// IComponentFramework.Terminated イベント プロシージャ。
		/// </summary>
		/// <param name="sender">イベントの発信元。</param>
		/// <param name="e">イベント データを格納している EventArgs。</param>
		private void ComponentFramework_Terminated(object sender, EventArgs e) {
			// Only traced. All cleanup happens in the Terminating handler and the solution event
			// handlers.
			Tracing.TraceEventInformation(0, "Terminated");
		}

		#endregion
		#region Solution
		/// <summary>
		/// Solution.SolutionCreating イベント プロシージャ。
		/// </summary>
		/// <param name="sender">イベントの発信元。</param>
		/// <param name="e">イベント データを格納している EventArgs。</param>
		private void Solution_SolutionCreating(object sender, SolutionCancelEventArgs e) {
			// Every newly created solution gets its initial project content from
			// CreateNewProjectCommand, run against the object store. A failure is reported, but
			// e.Cancel is not set, so creation still goes ahead.
			try {
				ICommand CreateNewProjectCommand = new Draviria.Integration.Commands.CreateNewProjectCommand(this.ObjectStore);
				CreateNewProjectCommand.Execute();
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Solution.SolutionOpened イベント プロシージャ。
		/// </summary>
		/// <param name="sender">イベントの発信元。</param>
		/// <param name="e">イベント データを格納している EventArgs。</param>
		private void Solution_SolutionOpened(object sender, EventArgs e) {
			// Builds runtime objects for a freshly opened solution: devices first through
			// IConfiguration.ConstructDevice, then monitors through
			// IMonitorManager.ConstructMonitor. The main form is reached through the mUIFramework
			// field directly. This relies on StartupCompleted having filled that field through the
			// UIFramework property.
			try {
				// カーソル変更 開始
				this.mUIFramework.MainForm.Cursor = Cursors.WaitCursor;

				IConfiguration Configuration = this.Configuration;
				// A missing configuration service is turned into an exception. The catch then
				// restores the cursor and reports it, and monitors are not constructed either.
				if (Configuration == null) {
					string Message = Mediator.Properties.Messages.ConfigurationIsNotAvailable;
					Tracing.TraceEventError(0, Message);
					throw new InvalidOperationException(Message);
				}
				Configuration.ConstructDevice();

				// モニタ管理（ここでモニタ機器（ＤＥＶ）を通信リストに登録）
				IMonitorManager MonitorManager = this.MonitorManager;
				// A missing monitor manager is handled the same way, with the same configuration
				// message. Devices constructed just before stay in place.
				if (MonitorManager == null) {
					string Message = Mediator.Properties.Messages.ConfigurationIsNotAvailable;
					Tracing.TraceEventError(0, Message);
					throw new InvalidOperationException(Message);
				}
				MonitorManager.ConstructMonitor();

				// カーソル変更 終了
				this.mUIFramework.MainForm.Cursor = Cursors.Default;
			}
			catch (Exception Exc) {
				// カーソル変更 終了
				this.mUIFramework.MainForm.Cursor = Cursors.Default;

				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Solution.SolutionSaving イベント プロシージャ。
		/// </summary>
		/// <param name="sender">イベントの発信元。</param>
		/// <param name="e">イベント データを格納している EventArgs。</param>
		private void Solution_SolutionSaving(object sender, SolutionCancelEventArgs e) {
			// Before the solution writes itself, each device saves its private data, and pending
			// edits in the device adding window are committed. Each device has its own try, so one
			// failing device is reported and the remaining devices are still saved.
			try {
				IConfiguration Configuration = this.Configuration;
				if (Configuration != null) {
					foreach (IDevice Device in Configuration.AllDevices) {
						try {
							Device.SaveDtmPrivateData();
						}
						catch (Exception Exc) {
							Tracing.TraceEventError(0, Exc.Message);
							string Message = string.Format(Draviria.Mediator.Properties.Messages.SavingDevicePrivateDataFailed, Device.DisplayName);
							Tracing.TraceEventError(0, Exc.Message);
							string Caption = CommonResources.GetApplicationName(this);
							MessageBox.Show(Exc.Message, Caption,
								MessageBoxButtons.OK, MessageBoxIcon.Error);
						}
					}
				}

				//装置DATA変更のCommit
				this.CommitDeviceAddingWindow();
			}
			catch (Exception Exc) {
				// An exception rethrown by CommitDeviceAddingWindow ends up here. e.Cancel is
				// never set, so the save itself is not stopped.
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Solution.SolutionClosing イベント プロシージャ。
		/// </summary>
		/// <param name="sender">イベントの発信元。</param>
		/// <param name="e">イベント データを格納している EventArgs。</param>
		private void Solution_SolutionClosing(object sender, SolutionCancelEventArgs e) {
			// Records what Solution_SolutionClosed needs once the solution is gone. An unnamed
			// solution's connection string is added to mDeletingSolutionFiles, and every closing
			// solution's string is kept in mOptimizationSolutionFile.
			try {
				//保存されていな新規ファイルなら、削除対象に加える
				ISolution solution = this.ObjectStore == null ? null : this.ObjectStore.Solution;
				if (solution != null) {
					if (solution.Unnamed) {
						this.mDeletingSolutionFiles.Add(solution.ConnectionString);
					}

					// Overwritten on each close, so it always names the most recently closed
					// solution. Solution_SolutionClosed reads it after the object store has let go
					// of that solution.
					this.mOptimizationSolutionFile = solution.ConnectionString;
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Solution.SolutionClosed イベント プロシージャ。
		/// </summary>
		/// <param name="sender">イベントの発信元。</param>
		/// <param name="e">イベント データを格納している EventArgs。</param>
		private void Solution_SolutionClosed(object sender, EventArgs e) {
			// Tears down in a fixed order: close all editor frames, release monitors from the
			// communication list, clear the device configuration, then empty two message logs. A
			// failure at any step skips the later steps but not the optimization launch below.
			try {
                IUIFramework UIFramework = this.UIFramework;
                if (UIFramework != null) {
                    // エディタ フレームを全て閉じる。
                    UIFramework.Editors.CloseAll();
                }
				// モニタ管理
				IMonitorManager MonitorManager = this.MonitorManager;
				if (MonitorManager != null) {
					//モニタ機器リストをクリア（ここでモニタ機器（ＤＥＶ）を通信リストから解放）
					MonitorManager.ReleaseMonitor();
				}
				// 構成
				IConfiguration Configuration = this.Configuration;
				if (Configuration != null) {
					//装置構成リストをクリア
					Configuration.ReleaseConfigration();
				}
				// メッセージログ
				IMessageLogs2 MessageLogs = this.MessageLogs;
				if (MessageLogs != null) {
					// Only these two logs are cleared by name; any other message log keeps its
					// entries when the next solution opens.
					MessageLogs.ClearMessageLog("DeviceContainer");
					MessageLogs.ClearMessageLog("ParameterCompare");
				}

			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}

			//最適化プロセスを起動
			string optimizeApp = Path.Combine(Application.StartupPath, "OptimizationBatch.exe");
			if (File.Exists(optimizeApp) && File.Exists(this.mOptimizationSolutionFile)) {
				System.Diagnostics.Process proc = new System.Diagnostics.Process();
				proc.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
				// The argument is quoted so that folders with spaces stay one argument (the file name needs no quotes,
				// and Mono finds no file of a quoted name). The process is not waited on.
				proc.StartInfo.FileName = optimizeApp;
				proc.StartInfo.Arguments = "\"" + this.mOptimizationSolutionFile + "\"";
				// The process is started and not tracked further; this handler returns right away,
				// while the batch keeps running in a hidden window.
				proc.Start();
			}
		}
		#endregion
		#region UIFramework
		/// <summary>
		/// UIFramework.CurrentEditorChanged イベント プロシージャ。
		/// </summary>
		/// <param name="sender">イベントの発信元。</param>
		/// <param name="e">イベント データを格納している EventArgs。</param>
		private void UIFramework_CurrentEditorChanged(object sender, EventArgs e) {
			// Each time an editor becomes current, its Closing event is hooked. Removing the
			// handler first keeps it attached at most once, even when the same editor becomes
			// current many times. Removing a handler that was never added does nothing.
			try {
				// エディタフレーム
				IEditorFrame EditorFrame;
				IUIFramework UIFramework = this.UIFramework;
				// A missing UI framework is only warned about, and there is then no editor to
				// hook.
				if (UIFramework == null) {
					Tracing.TraceEventWarning(0,
						"UIFramework service is not available when transaction domain is needed to change.");
					EditorFrame = null;
				}
				else {
					EditorFrame = UIFramework.CurrentEditor;
				}
				if (EditorFrame != null) {
					EditorFrame.Closing -=
						new CancelEventHandler(this.EditorFrame_Closing);
					EditorFrame.Closing +=
						new CancelEventHandler(this.EditorFrame_Closing);
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// UIFramework.FocusedFrameworkWindowChanged イベント プロシージャ。
		/// </summary>
		/// <param name="sender">イベントの発信元。</param>
		/// <param name="e">イベント データを格納している EventArgs。</param>
		private void UIFramework_FocusedFrameworkWindowChanged(object sender, EventArgs e) {
			// When focus moves between tool windows and editors, the object store's current
			// transaction domain is retargeted to the newly focused control, subject to the rules
			// in UpdateCurrentTransactionDomain.
			try {
				this.UpdateCurrentTransactionDomain();
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// MainForm.Activated イベント プロシージャ。
		/// </summary>
		/// <param name="sender">イベントの発信元。</param>
		/// <param name="e">イベント データを格納している EventArgs。</param>
		private void MainForm_Activated(object sender, EventArgs e) {
			// The same resync runs when the main form is activated. Here errors are only traced,
			// and no message box is shown.
			try {
				this.UpdateCurrentTransactionDomain();
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
			}
		}

		/// <summary>
		/// EditorFrame.Closing イベント プロシージャ。
		/// </summary>
		/// <param name="sender">イベントの発信元。</param>
		/// <param name="e">イベント データを格納している CancelEventArgs。</param>
		private void EditorFrame_Closing(object sender, CancelEventArgs e) {
			// Prompts only when the user closes the frame. If the arguments are not
			// FormClosingEventArgs, the reason counts as None, so those closes pass without
			// asking. The same holds when the sender is not an IEditorFrame or has no control.
			try {
				Control EditorControl = (sender as IEditorFrame)?.Control;
				CloseReason CloseReason = (e as FormClosingEventArgs)?.CloseReason ?? CloseReason.None;
				if (CloseReason == CloseReason.UserClosing && EditorControl != null) {
					// IsAllowedEditorFrameClose asks only for monitor list and graph windows that
					// are currently monitoring. Declining cancels this one close.
					bool Allow = this.IsAllowedEditorFrameClose(EditorControl);
					if (!Allow) {
						e.Cancel = true;
					}
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		#endregion
		#region DeviceCatalog
		/// <summary>
		/// DeviceCatalog.CatalogUpdateProgress イベント プロシージャ。
		/// </summary>
		/// <param name="sender">イベントの発信元。</param>
		/// <param name="e">イベント データを格納している EventArgs。</param>
		private void DeviceCatalog_CatalogUpdateProgress(object sender, CatalogUpdateProgressEventArgs e) {
			// Passes catalog update percentages and titles to the progress service while
			// ExecuteConfigurationUpdateCatalogCommand has this handler attached. Without a
			// progress service the event is ignored. Errors are traced only.
			try {
				IProgress Progress = this.Progress;
				if (Progress == null) {
					return;
				}
				Progress.Progress(e.CurrentPercent, e.Title);
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
			}
		}
		#endregion
		#region パブリック プロパティ
		/// <summary>
		/// UIフレームワークサービスオブジェクトへの参照を取得します。
		/// </summary>
		protected IUIFramework UIFramework {
			// Service lookup is lazy and cached after the first non-null result. A null result is
			// not cached, so each access calls GetService again until the service appears.
			get {
				if (this.mUIFramework == null) {
					// UIフレームワーク
					this.mUIFramework =
						(IUIFramework)this.GetService(typeof(IUIFramework));
				}
				return this.mUIFramework;
			}
		}
		/// <summary>
		/// オブジェクトストアサービスオブジェクトへの参照を取得します。
		/// </summary>
		protected IObjectStore ObjectStore {
			get {
				// Same lazy caching as UIFramework. A null store is looked up again on the next
				// access, and callers treat null as no store.
				if (this.mObjectStore == null) {
					// オブジェクトストア
					this.mObjectStore =
						(IObjectStore)this.GetService(typeof(IObjectStore));
				}
				return this.mObjectStore;
			}
		}
		/// <summary>
		/// ソリューションへの参照を取得します。
		/// </summary>
		protected ISolution Solution {
			// Not cached. It reads ObjectStore.Solution on every access, so it reflects whatever
			// solution is current at that moment, or null when there is no store.
			get {
				ISolution Result;
				// オブジェクトストア
				IObjectStore ObjectStore = this.ObjectStore;
				Result = ObjectStore == null ? null : ObjectStore.Solution;
				return Result;
			}
		}
		/// <summary>
		/// プログレスサービスオブジェクトへの参照を取得します。
		/// </summary>
		protected IProgress Progress {
			get {
				// Cached once found. Callers treat a null result as having no progress display and
				// skip the progress calls.
				if (this.mProgress == null) {
					// プログレス
					this.mProgress =
						(IProgress)this.GetService(typeof(IProgress));
				}
				return this.mProgress;
			}
		}
		/// <summary>
		/// 装置コンテナカタログサービスオブジェクトへの参照を取得します。
		/// </summary>
		protected IDeviceContainerCatalog DeviceContainerCatalog {
			get {
				// Cached once found. ExecuteHelpVersionCommand uses it without a null check, while
				// the catalog update command throws its own message when it is null.
				if (this.mDeviceContainerCatalog == null) {
					// 装置コンテナカタログ
					this.mDeviceContainerCatalog =
						(IDeviceContainerCatalog)this.GetService(typeof(IDeviceContainerCatalog));
				}
				return this.mDeviceContainerCatalog;
			}
		}
		/// <summary>
		/// 構成サービスオブジェクトへの参照を取得します。
		/// </summary>
		protected IConfiguration Configuration {
			get {
				// Cached once found. Several paths, such as GetFileSaveCommandState and
				// CommitDeviceAddingWindow, read members of it without a null check, so a missing
				// service shows up there as an exception.
				if (this.mConfiguration == null) {
					// 装置情報
					this.mConfiguration =
						(IConfiguration)this.GetService(typeof(IConfiguration));
				}
				return this.mConfiguration;
			}
		}
		/// <summary>
		/// モニタ管理サービスオブジェクトへの参照を取得します。
		/// </summary>
		protected IMonitorManager MonitorManager {
			get {
				// Cached once found. It is used for monitor construction and release and for the
				// add-monitor checks of the monitor commands.
				if (this.mMonitorManager == null) {
					// モニタ管理
					this.mMonitorManager =
						(IMonitorManager)this.GetService(typeof(IMonitorManager));
				}
				return this.mMonitorManager;
			}
		}
		/// <summary>
		/// メッセージログサービスオブジェクトへの参照を取得します。
		/// </summary>
		protected IMessageLogs2 MessageLogs {
			get {
				// Cached once found. Only Solution_SolutionClosed reads it, to clear two logs by
				// name.
				if (this.mMessageLogs == null) {
					// メッセージログ
					this.mMessageLogs =
						(IMessageLogs2)this.GetService(typeof(IMessageLogs2));
				}
				return this.mMessageLogs;
			}
		}
		/// <summary>
		/// プログラム＞アセンブリのコンフィグサービスオブジェクトへの参照を取得します。
		/// </summary>
		protected ISyritiaConfigurationService ProgramConfigurationService {
			get {
				// Cached once found. Only the launcher settings methods read this property; the
				// jump methods fetch the same service type directly each time.
				if (this.mProgramConfigurationService == null) {
					//プログラム＞アセンブリのコンフィグサービスオブジェクト
					this.mProgramConfigurationService =
						(ISyritiaConfigurationService)this.GetService(typeof(ISyritiaConfigurationService));
				}
				return this.mProgramConfigurationService;
			}
		}
		/// <summary>
		/// 現在フォーカスを持つコンポーネントのコマンドに向けたControlコレクションを作成して返す
		/// </summary>
		internal IList<Control> FocusedWindowControlsForCommand {
			// Builds the candidate list that every forwarding command searches, in order. The
			// focused framework window's own control comes first. When that window is a control
			// bar frame, each direct child of its control follows; deeper descendants are not
			// included. A new list is built on each call, and it is empty when no window has
			// focus.
			get {
				IUIFramework UIFramework = this.UIFramework;
				IFrameworkWindow FocusedFrameworkWindow = UIFramework == null ? null : UIFramework.FocusedFrameworkWindow;
				
				List<Control> controlsList = new List<Control>();
				
				if (FocusedFrameworkWindow != null) {
					// The focused window's control is added even if it is null. The as-casts in
					// the callers then find no match, rather than failing.
					controlsList.Add(FocusedFrameworkWindow.Control);
				}
				// The children are offered because a command interface may sit on a control hosted
				// inside the bar. Example: a bar whose control holds a tree view and a grid yields
				// the bar's control, then the tree view, then the grid; the first of these that
				// implements the wanted interface handles the command.
				if (FocusedFrameworkWindow is IControlBarFrame) {
					Control control = FocusedFrameworkWindow.Control;
					if (control != null) {
						foreach (Control c in control.Controls) {
							controlsList.Add(c);
						}
					}
				}
				return controlsList;
			}
		}
		#endregion
		#region SyritiaComponent
		/// <summary>
		/// ISyritiaComponent.Commands の実装です。
		/// </summary>
		public override System.Collections.IEnumerable Commands {
			// Builds a new array of command objects each time the property is read, pairing each
			// command name with its execute and state delegates. File Open uses the WithParams
			// delegates so a path can be passed in. Close, Save and Save As are subclasses that
			// also carry the Closing, Close, Save and SaveAs delegates of this class. The wizard
			// and launcher entries build their own items from ConfigurationService.
			get {
				Command[] Commands = new Command[] {
					// ファイル＞新規作成
					new GlobalSyritiaCommand(
						CommandManager.CommandNameFileNew,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteFileNewCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetFileNewCommandState)),
					// ファイル＞開く
					new GlobalSyritiaCommand(
						CommandManager.CommandNameFileOpen,
						// 引数が必要な場合は「WithParams」の付いた物を使用して下さい
						new GlobalSyritiaCommand.ExecuteCommandMethodWithParams(this.ExecuteFileOpenCommand),
						new GlobalSyritiaCommand.CommandStateMethodWithParams(this.GetFileOpenCommandState)),
					// ファイル＞閉じる
					// サブクラス化です
					new GlobalFileCloseCommand(
						CommandManager.CommandNameFileClose,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteFileCloseCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetFileCloseCommandState),
						new ClosingCommandMethod(this.FileCloseCommandClosing),
						new CloseCommandMethod(this.FileCloseCommandClose)),
					// ファイル＞上書き保存
					// サブクラス化です
					new GlobalFileSaveCommand(
						CommandManager.CommandNameFileSave,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteFileSaveCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetFileSaveCommandState),
						new SaveCommandMethod(this.FileSaveCommandSave)),
					// ファイル＞名前を付けて保存
					// サブクラス化です
					new GlobalFileSaveAsCommand(
						CommandManager.CommandNameFileSaveAs,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteFileSaveAsCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetFileSaveAsCommandState),
						new SaveAsCommandMethod(this.FileSaveAsCommandSaveAs)),
					// ファイル＞印刷
					new GlobalSyritiaCommand(
						CommandManager.CommandNameFilePrint,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteFilePrintCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetFilePrintCommandState)),
					// 編集＞元に戻す
					new GlobalSyritiaCommand(
						CommandManager.CommandNameEditUndo,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteEditUndoCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetEditUndoCommandState)),
					// 編集＞やり直し
					new GlobalSyritiaCommand(
						CommandManager.CommandNameEditRedo,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteEditRedoCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetEditRedoCommandState)),
					// 編集＞切り取り
					new GlobalSyritiaCommand(
						CommandManager.CommandNameEditCut,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteEditCutCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetEditCutCommandState)),
					// 編集＞コピー
					new GlobalSyritiaCommand(
						CommandManager.CommandNameEditCopy,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteEditCopyCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetEditCopyCommandState)),
					// 編集＞貼り付け
					new GlobalSyritiaCommand(
						CommandManager.CommandNameEditPaste,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteEditPasteCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetEditPasteCommandState)),
					// 編集＞挿入
					new GlobalSyritiaCommand(
						CommandManager.CommandNameEditInsert,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteEditInsertCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetEditInsertCommandState)),
					// 編集＞削除
					new GlobalSyritiaCommand(
						CommandManager.CommandNameEditDelete,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteEditDeleteCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetEditDeleteCommandState)),
					// 編集＞検索
					new GlobalSyritiaCommand(
						CommandManager.CommandNameEditFind,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteEditFindCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetEditFindCommandState)),
					// 編集＞置換
					new GlobalSyritiaCommand(
						CommandManager.CommandNameEditReplace,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteEditReplaceCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetEditReplaceCommandState)),
					// 構成＞装置追加
					new GlobalSyritiaCommand(
						CommandManager.CommandNameConfigurationAddDevice,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteConstructorAddDeviceCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetConstructorAddDeviceCommandState)),
					// 構成＞接続
					new GlobalSyritiaCommand(
						CommandManager.CommandNameConfigurationConnect,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteConfigurationConnectCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetConfigurationConnectCommandState)),
					// 構成＞切断
					new GlobalSyritiaCommand(
						CommandManager.CommandNameConfigurationDisconnect,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteConfigurationDisconnectCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetConfigurationDisconnectCommandState)),
					// 構成＞スキャン
					new GlobalSyritiaCommand(
						CommandManager.CommandNameConfigurationScan,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteConfigurationScanCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetConfigurationScanCommandState)),
					// 構成＞装置削除
					new GlobalSyritiaCommand(
						CommandManager.CommandNameConfigurationDelete,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteConfigurationDeleteCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetConfigurationDeleteCommandState)),
					// 構成＞プロジェクト設定
					new GlobalSyritiaCommand(
						CommandManager.CommandNameConfigurationSettings,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteConfigurationSettingsCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetConfigurationSettingsCommandState)),
					// 構成＞SCS PLC IF変更専用テンプレート＞新規作成
					new GlobalSyritiaCommand(
						CommandManager.CommandNameConfigurationNewUserTemplate,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteConstructorNewUserTemplateCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetConstructorNewUserTemplateCommandState)),
					// 構成＞SCS PLC IF変更専用テンプレート＞ファイルから取込む
					new GlobalSyritiaCommand(
						CommandManager.CommandNameConfigurationImportUserTemplate,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteConstructorImportUserTemplateCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetConstructorImportUserTemplateCommandState)),
					// 構成＞SCS PLC IF変更専用テンプレート＞開く
					new GlobalSyritiaCommand(
						CommandManager.CommandNameConfigurationOpenUserTemplate,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteConstructorOpenUserTemplateCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetConstructorOpenUserTemplateCommandState)),
					// 構成＞SCS PLC IF変更専用テンプレート＞専用テンプレートを削除する
					new GlobalSyritiaCommand(
						CommandManager.CommandNameConfigurationDeleteUserTemplate,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteConstructorDeleteUserTemplateCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetConstructorDeleteUserTemplateCommandState)),
					// 構成＞構成ファイルを読み込む
					new GlobalSyritiaCommand(
						CommandManager.CommandNameConfigurationUpdateCatalog,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteConfigurationUpdateCatalogCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetConfigurationUpdateCatalogCommandState)),
					// パラメータ＞現在値にて比較
					new GlobalSyritiaCommand(
						CommandManager.CommandNameParameterCompareToCurrentValue,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteParameterCompareToCurrentValueCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetParameterCompareToCurrentValueCommandState)),
					// パラメータ＞初期値（ファイル設定値）にて比較
					new GlobalSyritiaCommand(
						CommandManager.CommandNameParameterCompareToDefaultValue,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteParameterCompareToDefaultValueCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetParameterCompareToDefaultValueCommandState)),
					// パラメータ＞ファイル値にて比較
					new GlobalSyritiaCommand(
						CommandManager.CommandNameParameterCompareToFileValue,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteParameterCompareToFileValueCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetParameterCompareToFileValueCommandState)),
					// パラメータ＞ダウンロード
					new GlobalSyritiaCommand(
						CommandManager.CommandNameParameterDownload,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteParameterDownloadCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetParameterDownloadCommandState)),
					// パラメータ＞全てをダウンロード
					new GlobalSyritiaCommand(
						CommandManager.CommandNameParameterDownloadAll,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteParameterDownloadAllCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetParameterDownloadAllCommandState)),
					// パラメータ＞変更のあった項目のみダウンロード
					new GlobalSyritiaCommand(
						CommandManager.CommandNameParameterDownloadChanged,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteParameterDownloadChangedCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetParameterDownloadChangedCommandState)),
					// パラメータ＞アップロード
					new GlobalSyritiaCommand(
						CommandManager.CommandNameParameterUpload,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteParameterUploadCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetParameterUploadCommandState)),
					// パラメータ＞全てをアップロード
					new GlobalSyritiaCommand(
						CommandManager.CommandNameParameterUploadAll,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteParameterUploadAllCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetParameterUploadAllCommandState)),
					// パラメータ＞ファイルから取込む
					new GlobalSyritiaCommand(
						CommandManager.CommandNameParameterImport,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteParameterImportCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetParameterImportCommandState)),
					// パラメータ＞ファイルに出力する
					new GlobalSyritiaCommand(
						CommandManager.CommandNameParameterExport,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteParameterExportCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetParameterExportCommandState)),
					// モニタ＞リストの作成
					new GlobalSyritiaCommand(
						CommandManager.CommandNameMonitorNew,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteMonitorNewCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetMonitorNewCommandState)),
					// モニタ＞リストを削除する
					new GlobalSyritiaCommand(
						CommandManager.CommandNameMonitorDelete,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteMonitorDeleteCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetMonitorDeleteCommandState)),
					// モニタ＞リスト表示設定
					new GlobalSyritiaCommand(
						CommandManager.CommandNameMonitorSettings,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteMonitorSettingsCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetMonitorSettingsCommandState)),
					// モニタ＞グラフ表示設定
					new GlobalSyritiaCommand(
						CommandManager.CommandNameMonitorGraphSettings,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteMonitorGraphSettingsCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetMonitorGraphSettingsCommandState)),
					// モニタ＞モニタ開始
					new GlobalSyritiaCommand(
						CommandManager.CommandNameMonitorStart,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteMonitorStartCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetMonitorStartCommandState)),
					// モニタ＞モニタ停止
					new GlobalSyritiaCommand(
						CommandManager.CommandNameMonitorStop,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteMonitorStopCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetMonitorStopCommandState)),
					// モニタ＞縦軸表示スケール拡大
					new GlobalSyritiaCommand(
						CommandManager.CommandNameMonitorZoomOut,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteMonitorZoomOutCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetMonitorZoomOutCommandState)),
					// モニタ＞縦軸表示スケール縮小
					new GlobalSyritiaCommand(
						CommandManager.CommandNameMonitorZoomIn,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteMonitorZoomInCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetMonitorZoomInCommandState)),
					// モニタ＞ファイルから取込む
					new GlobalSyritiaCommand(
						CommandManager.CommandNameMonitorImport,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteMonitorImportCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetMonitorImportCommandState)),
					// モニタ＞ファイルに出力する
					new GlobalSyritiaCommand(
						CommandManager.CommandNameMonitorExport,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteMonitorExportCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetMonitorExportCommandState)),
					// プログラム＞新規作成
					new GlobalSyritiaCommand(
						CommandManager.CommandNameProgramNew,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteProgramNewCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetProgramNewCommandState)),
					// プログラム＞追加
					new GlobalSyritiaCommand(
						CommandManager.CommandNameProgramAdd,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteProgramAddCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetProgramAddCommandState)),
					// プログラム＞削除
					new GlobalSyritiaCommand(
						CommandManager.CommandNameProgramDel,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteProgramDelCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetProgramDelCommandState)),
					// プログラム＞コンパイル
					new GlobalSyritiaCommand(
						CommandManager.CommandNameProgramCompile,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteProgramCompileCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetProgramCompileCommandState)),
					// プログラム＞ダウンロード
					new GlobalSyritiaCommand(
						CommandManager.CommandNameProgramDownload,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteProgramDownloadCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetProgramDownloadCommandState)),
					// プログラム＞アップロード
					new GlobalSyritiaCommand(
						CommandManager.CommandNameProgramUpload,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteProgramUploadCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetProgramUploadCommandState)),
					// プログラム＞コンパイル＆ダウンロード
					new GlobalSyritiaCommand(
						CommandManager.CommandNameProgramCompileDownload,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteProgramCompileDownloadCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetProgramCompileDownloadCommandState)),
					// プログラム＞パスワードの設定
					new GlobalSyritiaCommand(
						CommandManager.CommandNameProgramPasswordSet,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteProgramPasswordSetCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetProgramPasswordSetCommandState)),
					// プログラム＞プログラムファイルに保存
					new GlobalSyritiaCommand(
						CommandManager.CommandNameProgramSave,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteProgramSaveCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetProgramSaveCommandState)),
					// プログラム＞プログラムファイルから読込み
					new GlobalSyritiaCommand(
						CommandManager.CommandNameProgramLoad,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteProgramLoadCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetProgramLoadCommandState)),
					// プログラム＞全てのプログラムを空にする
					new GlobalSyritiaCommand(
						CommandManager.CommandNameProgramClear,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteProgramClearCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetProgramClearCommandState)),
					// プログラム＞連続実行開始
					new GlobalSyritiaCommand(
						CommandManager.CommandNameProgramRun,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteProgramRunCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetProgramRunCommandState)),
					// プログラム＞連続実行継続
					new GlobalSyritiaCommand(
						CommandManager.CommandNameProgramContinue,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteProgramContinueCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetProgramContinueCommandState)),
					// プログラム＞連続実行停止
					new GlobalSyritiaCommand(
						CommandManager.CommandNameProgramStop,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteProgramStopCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetProgramStopCommandState)),
					// プログラム＞ファイルから取込む
					new GlobalSyritiaCommand(
						CommandManager.CommandNameProgramImport,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteProgramImportCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetProgramImportCommandState)),
					// プログラム＞ファイルに出力する
					new GlobalSyritiaCommand(
						CommandManager.CommandNameProgramExport,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteProgramExportCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetProgramExportCommandState)),
					// ウィザード＞ウィザードのコマンドコレクション
					new WizardCommandCollection(
						 CommandManager.CommandNameWizardCommandCollection,
						 this,
						 this.ConfigurationService),
					// 拡張＞グループ一覧
					new LauncherItemCollectionCommand(
						CommandManager.CommandNameExtrasLauncherItemCollection,
						this.ConfigurationService),
					// 拡張＞グループ設定
					new GlobalSyritiaCommand(
						CommandManager.CommandNameExtrasLauncherSettings,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteExtrasLauncherSettingsCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetExtrasLauncherSettingsCommandState)),
					// ヘルプ＞目次とキーワード索引
					new GlobalSyritiaCommand(
						CommandManager.CommandNameHelpHelp,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteHelpHelpCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetHelpHelpCommandState)),
					// ヘルプ＞バージョン情報
					new GlobalSyritiaCommand(
						CommandManager.CommandNameHelpVersion,
						new GlobalSyritiaCommand.ExecuteCommandMethod(this.ExecuteHelpVersionCommand),
						new GlobalSyritiaCommand.CommandStateMethod(this.GetHelpVersionCommandState)),
				};
				// The array is returned as a plain IEnumerable, in the order listed above.
				return Commands;
			}
		}
		#endregion

		#region ファイル＞新規作成

		/// <summary>
		/// New project flow. It confirms with a Yes/No box, lets IsAllowedSolutionClose check busy
		/// devices, monitors and connections, runs the framework's new command, then opens the
		/// device adding window. Declining at any step leaves the current solution open.
		/// </summary>
		private void ExecuteFileNewCommand() {
			try {
				//「TMPシート」コマンド]押下時のメッセージ表示
				string Caption = CommonResources.GetApplicationName(this);
				DialogResult dialogResult = MessageBox.Show(
							 Mediator.Properties.Messages.NewProjectOpening,
							 Caption,
							 MessageBoxButtons.YesNo,
							 MessageBoxIcon.Question);
				if (dialogResult == DialogResult.Yes)
				{
					bool Allow = this.IsAllowedSolutionClose();
					// A null mFileNewCommand means StartupCompleted did not find File.New. In that
					// case the confirmed request does nothing further.
					if (Allow && this.mFileNewCommand != null) {
						mFileNewCommand.Execute();
						//ソリューション新規作成後
						this.ExecuteConstructorAddDeviceCommand();

					}
				}
				
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Reports the captured File.New state, or None when it was not captured or the query
		/// throws.
		/// </summary>
		private CommandStates GetFileNewCommandState() {
			try {
				if (this.mFileNewCommand == null) {
					return CommandStates.None;
				}
				return this.mFileNewCommand.GetCommandState();
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				return CommandStates.None;
			}
		}

		#endregion
		#region ファイル＞開く

		/// <summary>
		/// Open flow: pick a file if no path was given, and stop if it is already open or a
		/// network-share warning is declined. Then check that the current solution may close, open
		/// through the framework command, and show either the first device or the device adding
		/// window.
		/// </summary>
		private void ExecuteFileOpenCommand(object context, params object[] parameters) {
			try {
				// A caller may pass the path as the first parameter, which skips the dialog. A
				// null or empty parameter array means the user picks the file.
				if (parameters == null || parameters.Length <= 0) {
					string ProjectExtension = this.ObjectStore.Configuration.ProjectExtension;
					OpenFileDialog Dialog = new OpenFileDialog(); {
						string Filters = string.Empty;
						// The filter is built as the project-file entry, formatted with the
						// store's project extension, then a bar, then the all-files entry.
						Filters += string.Format(Mediator.Properties.Strings.FilterProjectFile, ProjectExtension);
						Filters += "|";
						Filters += Mediator.Properties.Strings.FilterAllFile;
						Dialog.Filter = Filters;
						Dialog.FilterIndex = 0;
						Dialog.AddExtension = true;
						Dialog.DefaultExt = ProjectExtension;
						Dialog.Multiselect = false;
						Dialog.ShowHelp = false;
						Dialog.ShowReadOnly = false;
						Dialog.ValidateNames = true;
					}
					DialogResult DialogResult = Dialog.ShowDialog();
					if (DialogResult != DialogResult.OK) {
						// Cancelling the dialog ends the command before any close check or prompt.
						return;
					}
					// The chosen file replaces the parameters, so the rest of the method treats
					// dialog paths and caller paths the same way.
					parameters = new string[] { Dialog.FileName };
				}

				// Returns false when the path equals the open solution's path (ignoring case), or
				// when the user answers No to the network-share warning.
				bool NeedToOpen = this.IsNeedToOpenFile(parameters);
				if (NeedToOpen) {
					bool Allow = this.IsAllowedSolutionClose();
					if (Allow && this.mFileOpenCommand != null) {
						// The follow-up reads mConfiguration directly, and that field is set only
						// after the Configuration property has been read, as
						// Solution_SolutionOpened does. With devices present, the first one,
						// Devices[0], is shown in a device view; an empty configuration opens the
						// device adding window instead.
						this.mFileOpenCommand.Execute(context, parameters);

						//ソリューション読込み後
						if (this.mConfiguration.Devices.Count > 0)
						{
							//装置がすでにあれば、装置ビューを開く
							this.ExecuteConstructorViewDeviceCommand(this.mConfiguration.Devices[0]);
						}
						else
						{
							this.ExecuteConstructorAddDeviceCommand();
						}
					}
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Passes context and parameters through to the captured File.Open command's own state
		/// query, or returns None if it was not captured.
		/// </summary>
		private CommandStates GetFileOpenCommandState(object context, params object[] parameters) {
			try {
				if (this.mFileOpenCommand == null) {
					return CommandStates.None;
				}
				return this.mFileOpenCommand.GetCommandState(context, parameters);
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				return CommandStates.None;
			}
		}

		#endregion
		#region ファイル＞閉じる

		/// <summary>
		/// Close flow. It checks that the solution may close and pushes each dirty program editor
		/// into the project so its edits belong to the solution. It then runs either the template
		/// save prompt or the framework's close command.
		/// </summary>
		private void ExecuteFileCloseCommand() {
			try {
				bool Allow = this.IsAllowedSolutionClose();
				if (Allow && this.mFileCloseCommand != null) {
					IUIFramework UIFramework = this.UIFramework;
					if (UIFramework == null) {
						throw new InvalidOperationException(Mediator.Properties.Messages.UIFrameworkIsNotAvailable);
					}
					foreach (IEditorFrame EditorFrame in UIFramework.Editors) {
						Draviria.IntegrationViews.IProgramEditorControl ProgramEditor =
							EditorFrame.Control as Draviria.IntegrationViews.IProgramEditorControl;
						// Only dirty editors are pushed here, whereas ExecuteFileSaveCommand
						// pushes every program editor.
						if (ProgramEditor != null && ProgramEditor.IsDirty) {
							// プログラムエディタを保存状態にする
							ProgramEditor.SaveProgramToProject();
						}
					}

					//ソリューションを閉じる
					if (mTemplateSaveFlag) {
						//ソリューションを保存しますか？
						string message = Mediator.Properties.Messages.SavingSolutionMessage;
						string caption = Mediator.Properties.Messages.SavingSolutionTitle;
						// Same Yes/No/Cancel template prompt as in ComponentFramework_Terminating
						// and FileCloseCommandClose. Cancel, or backing out of the save-as, leaves
						// the solution open with the flag still set.
						DialogResult result = MessageBox.Show(message, caption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
						if (result == DialogResult.Yes) {
							//ソリューションを保存しますか？[はい]
							string iedWorkBeforePasss = this.Solution.ConnectionString;
							bool saveAs = this.FileSaveAsCommandSaveAs();
							if (saveAs) {
								//ユーザーが[保存]を押下
								string iedWorkAfterPasss = this.Solution.ConnectionString;
								this.mTemplateSaveFlag = false;
								this.Solution.Close();

								if (!iedWorkAfterPasss.Equals(iedWorkBeforePasss)) {
									File.Delete(iedWorkBeforePasss);

									object context = null;
									object[] parameters = new string[1];
									this.IsNeedToOpenFile(parameters);
									parameters[0] = iedWorkBeforePasss;
									this.mFileOpenCommand.Execute(context, parameters);
								}
							}
						}
						else if (result == DialogResult.No) {
							//ソリューションを保存しますか？[いいえ]
							//ステータス更新前のデータに戻す

							this.mTemplateSaveFlag = false;
							// Read before Close, while the solution still holds its connection
							// string.
							string templePass = this.Solution.ConnectionString;
							this.Solution.Close();
							//一時ソリューションファイルを削除
							File.Delete(templePass);

							object context = null;
							object[] parameters = new string[1];
							this.IsNeedToOpenFile(parameters);
							parameters[0] = templePass;
							this.mFileOpenCommand.Execute(context, parameters);
						}
					}
					else {
						// Without the template flag, the captured framework close command performs
						// the close.
						this.mFileCloseCommand.Execute();
					}
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Captured File.Close state, or None. Unlike most state methods, this one also shows an
		/// error box when the query throws.
		/// </summary>
		private CommandStates GetFileCloseCommandState() {
			try {
				if (this.mFileCloseCommand == null) {
					return CommandStates.None;
				}
				return this.mFileCloseCommand.GetCommandState();
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
				return CommandStates.None;
			}
		}

		/// <summary>
		/// Closing delegate of GlobalFileCloseCommand. It passes the call to the captured command's
		/// IFileCloseCommand.Closing, and returns false when that command lacks the interface or
		/// throws.
		/// </summary>
		private bool FileCloseCommandClosing() {
			try {
				if (this.mFileCloseCommand is IFileCloseCommand) {
					return ((IFileCloseCommand)this.mFileCloseCommand).Closing();
				}
				return false;
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}
		}

		/// <summary>
		/// Close delegate of GlobalFileCloseCommand; returns whether the close went through. With
		/// the template flag set, Yes returns the save-as result, No returns true and Cancel
		/// returns false. Without the flag, the captured IFileCloseCommand.Close decides. Example:
		/// flag set, Yes, then the save-as dialog is cancelled: the result is false and the
		/// solution stays open.
		/// </summary>
		private bool FileCloseCommandClose() {
			bool Result;
			try {
				if (this.mFileCloseCommand is IFileCloseCommand) {
					if (mTemplateSaveFlag) {
						//ソリューションを保存しますか？
						string message = Mediator.Properties.Messages.SavingSolutionMessage;
						string caption = Mediator.Properties.Messages.SavingSolutionTitle;
						DialogResult result = MessageBox.Show(message, caption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
						if (result == DialogResult.Yes) {
							//ソリューションを保存しますか？[はい]
							string iedWorkBeforePasss = this.Solution.ConnectionString;
							Result = this.FileSaveAsCommandSaveAs();
							// Result keeps the save-as answer, so a cancelled save-as is reported
							// as a refused close.
							if (Result) {
								//ユーザーが[保存]を押下
								string iedWorkAfterPasss = this.Solution.ConnectionString;
								this.mTemplateSaveFlag = false;
								this.Solution.Close();

								if (!iedWorkAfterPasss.Equals(iedWorkBeforePasss)) {
									File.Delete(iedWorkBeforePasss);

									object context = null;
									object[] parameters = new string[1];
									this.IsNeedToOpenFile(parameters);
									parameters[0] = iedWorkBeforePasss;
									this.mFileOpenCommand.Execute(context, parameters);
								}
							}
						}
						else if (result == DialogResult.No) {
							//ソリューションを保存しますか？[いいえ]
							//ステータス更新前のデータに戻す

							this.mTemplateSaveFlag = false;
							string templePass = this.Solution.ConnectionString;
							this.Solution.Close();

							// Set before the file work below. If that work throws, the catch
							// replaces it with false.
							Result = true;

							//一時ソリューションファイルを削除
							File.Delete(templePass);

							object context = null;
							object[] parameters = new string[1];
							this.IsNeedToOpenFile(parameters);
							parameters[0] = templePass;
							this.mFileOpenCommand.Execute(context, parameters);
						}
						else {
							//ソリューションを保存しますか？[キャンセル]
							Result = false;
						}
					}
					else {
						Result = ((IFileCloseCommand)this.mFileCloseCommand).Close();
					}
				}
				else {
					// A captured command without IFileCloseCommand never closes through this
					// delegate.
					Result = false;
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
				// Any failure in the prompt paths counts as a refused close.
				Result = false;
			}
			return Result;
		}

		#endregion
		#region ファイル＞上書き保存

		/// <summary>
		/// Pushes every open program editor into the project, dirty or not, before the framework's
		/// save writes the solution. The template flag is cleared only after the save command
		/// returns, so a save that throws leaves the flag set.
		/// </summary>
		private void ExecuteFileSaveCommand() {
			try {
				if (this.mFileSaveCommand != null) {
					IUIFramework UIFramework = this.UIFramework;
					if (UIFramework == null) {
						throw new InvalidOperationException(Mediator.Properties.Messages.UIFrameworkIsNotAvailable);
					}
					foreach (IEditorFrame EditorFrame in UIFramework.Editors) {
						Draviria.IntegrationViews.IProgramEditorControl ProgramEditorControl =
							EditorFrame.Control as Draviria.IntegrationViews.IProgramEditorControl;
						if (ProgramEditorControl != null) {
							ProgramEditorControl.SaveProgramToProject();
						}
					}
					this.mFileSaveCommand.Execute();
					this.mTemplateSaveFlag = false;
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Starts from the captured File.Save state, then forces Enabled if any program editor is
		/// dirty or any device reports IsDirty. Example: framework state None plus one dirty device
		/// gives Enabled. A missing UI framework or configuration fails inside the try, and the
		/// result is None.
		/// </summary>
		private CommandStates GetFileSaveCommandState() {
			CommandStates Result;
			try {
				if (this.mFileSaveCommand == null) {
					Result = CommandStates.None;
				}
				else {
					Result = this.mFileSaveCommand.GetCommandState();
				}
				IUIFramework UIFramework = this.UIFramework;
				if (UIFramework == null) {
					throw new InvalidOperationException(Mediator.Properties.Messages.UIFrameworkIsNotAvailable);
				}
				// Each open program editor is checked, so unsaved program edits enable saving even
				// when the framework's own state would not.
				foreach (IEditorFrame EditorFrame in UIFramework.Editors) {
					Draviria.IntegrationViews.IProgramEditorControl ProgramEditor = 
						EditorFrame.Control as Draviria.IntegrationViews.IProgramEditorControl;
					if (ProgramEditor != null && ProgramEditor.IsDirty) {
						// プログラムが編集状態ならば、保存を許可する
						Result = CommandStates.Enabled;
					}
				}
				// Every device in AllDevices is read. Nothing in this method clears these dirty
				// flags.
				IList<IDevice> AllDevices = this.Configuration.AllDevices;
				foreach (IDevice Device in AllDevices) {
					if (Device.IsDirty == true) {
						Result = CommandStates.Enabled;
					}
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		/// <summary>
		/// Save delegate of GlobalFileSaveCommand. It passes onClosing to IFileSaveCommand.Save,
		/// and returns false when the captured command lacks the interface or throws.
		/// </summary>
		private bool FileSaveCommandSave(bool onClosing) {
			try {
				if (this.mFileSaveCommand is IFileSaveCommand) {
					return ((IFileSaveCommand)this.mFileSaveCommand).Save(onClosing);
				}
				return false;
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}
		}

		#endregion
		#region ファイル＞名前を付けて保存

		/// <summary>
		/// Save-as flow. For an unnamed solution, the current temporary path is remembered so it
		/// can be deleted after a successful save. For a named solution, its path only chooses the
		/// starting directory. Program editors are pushed into the project before the framework's
		/// save-as runs.
		/// </summary>
		private void ExecuteFileSaveAsCommand() {
			try {
				string SolutionConnectionStringSolutionConnectionStringBeforeSave;
				string SolutionConnectionStringSolutionConnectionStringAfterSave;
				ISolution Solution = this.Solution;

				// Exactly one variable is set per case: BeforeSave holds an unnamed solution's
				// path, AfterSave holds a named solution's path, and both stay null without a
				// solution.
				if (Solution == null) {
					SolutionConnectionStringSolutionConnectionStringBeforeSave = null;
					SolutionConnectionStringSolutionConnectionStringAfterSave = null;
				}
				else if (Solution.Unnamed) {
					SolutionConnectionStringSolutionConnectionStringBeforeSave = Solution.ConnectionString;
					SolutionConnectionStringSolutionConnectionStringAfterSave = null;
				}
				else {
					SolutionConnectionStringSolutionConnectionStringBeforeSave = null;
					SolutionConnectionStringSolutionConnectionStringAfterSave = Solution.ConnectionString;
				}
				if (this.mFileSaveAsCommand != null) {
					string DirectoryName;
					// The starting folder is the user's documents folder when there is no named
					// path or the template flag is set. Otherwise it is the current file's folder.
					// Example: a named solution stored in a project folder starts the dialog in
					// that folder.
					if (SolutionConnectionStringSolutionConnectionStringAfterSave == null || mTemplateSaveFlag) {
						DirectoryName = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
					}
					else {
						DirectoryName = Path.GetDirectoryName(SolutionConnectionStringSolutionConnectionStringAfterSave);
					}
					try {
						// Setting the current directory can fail, for example if the folder no
						// longer exists. The save-as then starts from whatever directory is
						// current.
						Environment.CurrentDirectory = DirectoryName;
					}
					catch {
						/*無視*/
					}
					IUIFramework UIFramework = this.UIFramework;
					if (UIFramework == null) {
						throw new InvalidOperationException(Mediator.Properties.Messages.UIFrameworkIsNotAvailable);
					}
					foreach (IEditorFrame EditorFrame in UIFramework.Editors) {
						Draviria.IntegrationViews.IProgramEditorControl ProgramEditorControl =
							EditorFrame.Control as Draviria.IntegrationViews.IProgramEditorControl;
						if (ProgramEditorControl != null) {
							ProgramEditorControl.SaveProgramToProject();
						}
					}
					this.mFileSaveAsCommand.Execute();
					this.mTemplateSaveFlag = false;
				}
				try {
					// The temporary file is removed only when the solution was unnamed before, is
					// named now, and the old file still exists. Example: an unnamed solution saved
					// under a chosen name has its temporary file deleted here. A cancelled dialog
					// leaves the solution unnamed and keeps the file. Errors are ignored.
					if (Solution != null && !string.IsNullOrEmpty(SolutionConnectionStringSolutionConnectionStringBeforeSave) && !Solution.Unnamed && File.Exists(SolutionConnectionStringSolutionConnectionStringBeforeSave)) {
						File.Delete(SolutionConnectionStringSolutionConnectionStringBeforeSave);
					}
				}
				catch {
					/*無視*/
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Captured File.SaveAs state, or None when it was not captured or the query throws.
		/// </summary>
		private CommandStates GetFileSaveAsCommandState() {
			try {
				if (this.mFileSaveAsCommand == null) {
					return CommandStates.None;
				}
				return this.mFileSaveAsCommand.GetCommandState();
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				return CommandStates.None;
			}
		}

		/// <summary>
		/// SaveAs delegate of GlobalFileSaveAsCommand, also used as the save step of the template
		/// prompts. Returns the captured IFileSaveAsCommand.SaveAs result. On success it commits
		/// pending device adding edits and deletes a former temporary file, as
		/// ExecuteFileSaveAsCommand does.
		/// </summary>
		private bool FileSaveAsCommandSaveAs() {
			bool Result;
			try {
				string SolutionConnectionStringSolutionConnectionStringBeforeSave;
				ISolution Solution = this.Solution;
				if (Solution == null) {
					SolutionConnectionStringSolutionConnectionStringBeforeSave = null;
				}
				else if (Solution.Unnamed) {
					SolutionConnectionStringSolutionConnectionStringBeforeSave = Solution.ConnectionString;
				}
				else {
					SolutionConnectionStringSolutionConnectionStringBeforeSave = null;
				}
				if (this.mFileSaveAsCommand is IFileSaveAsCommand) {
					// ソリューションを開いている直接はユーザの意思で新規作りたいので、
					// テンプレートから開いた場合は開くと一緒で初期フォルダをMyDocumentsに変更する！
					if (mTemplateSaveFlag) {
						// This directory change has no try of its own, so a failure lands in the
						// outer catch and the method returns false.
						Environment.CurrentDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
					}

					Result = ((IFileSaveAsCommand)this.mFileSaveAsCommand).SaveAs();
				}
				else {
					Result = false;
				}
				if (Result == true) {
					// The commit runs only after a successful save-as, so a cancelled dialog
					// leaves the device adding window's edits pending.
					this.CommitDeviceAddingWindow();
				}
				try {
					if (Solution != null && !string.IsNullOrEmpty(SolutionConnectionStringSolutionConnectionStringBeforeSave) && !Solution.Unnamed && File.Exists(SolutionConnectionStringSolutionConnectionStringBeforeSave)) {
						File.Delete(SolutionConnectionStringSolutionConnectionStringBeforeSave);
					}
				}
				catch {
					/*無視*/
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
				Result = false;
			}
			return Result;
		}

		/// <summary>
		/// Finalizes edits made in the device adding window. It switches the object store to that
		/// window's transaction domain, opens a transaction, releases every user operation lock,
		/// then commits and clears the log. On failure it rolls back and rethrows for the caller to
		/// report. The previous current domain is restored in every case.
		/// </summary>
		private void CommitDeviceAddingWindow() {
			IUIFramework UIFramework = this.UIFramework;
			IObjectStore ObjectStore = this.ObjectStore;
			ITransactionDomain OldTransactionDomain = null;
			ITransactionDomain TransactionDomain = null;
			try {
				if (ObjectStore == null) {
					OldTransactionDomain = null;
					TransactionDomain = null;
				}
				else {
					// Only the first DeviceAddingWindow that has a transaction domain is used;
					// other editors are ignored.
					foreach (IEditorFrame EditorFrame in UIFramework.Editors) {
						DeviceAddingWindow DeviceAddingWindow = EditorFrame.Control as DeviceAddingWindow;
						if (DeviceAddingWindow != null && DeviceAddingWindow.TransactionDomain != null) {
							OldTransactionDomain = ObjectStore.CurrentTransactionDomain;
							// If the current domain already has an active transaction, no
							// transaction is started and TransactionDomain stays null. The lock
							// releases below then run without a transaction of this method, and
							// nothing is committed here.
							if (OldTransactionDomain.IsTransactionActive == false) {
								TransactionDomain = DeviceAddingWindow.TransactionDomain;
								// コマンド実行のトランザクションドメインを、
								// ドキュメントビューのトランザクションドメインに切り替える。切り替えておかないと、
								// SaveDtmPrivateData のトランザクション内容を保存するとき、
								// 間違って PropertyView のトランザクションドメインを使って保存してしまう。
								ObjectStore.CurrentTransactionDomain = TransactionDomain;
								// トランザクションを開始する。
								TransactionDomain.StartTransaction(@"SaveDtmPrivateData");
							}
							else {
								TransactionDomain = null;
							}
							break;
						}
					}
					// The lock releases run whether or not a transaction was started, and even
					// when no device adding window is open.
					foreach (IDevice Communication in this.Configuration.Communications) {
						// 【ユーザ操作禁止】状態だった場合はプロパティの値を書き戻してから変更を確定する
						if (Communication.UserOperationLock == true) {
							Communication.UserOperationLock = false;
						}
					}
					foreach (IDevice Device in this.Configuration.Devices) {
						// 【ユーザ操作禁止】状態だった場合はプロパティの値を書き戻してから変更を確定する
						if (Device.UserOperationLock == true) {
							Device.UserOperationLock = false;
						}
					}
					// TransactionDomain is non-null only when this method started the transaction,
					// so the commit and clear apply only to its own transaction.
					if (TransactionDomain != null && TransactionDomain.IsTransactionActive) {
						// コミットして、これまでに記録されたトランザクションログを破棄する。
						// 入力途中の値は保存状態に反映する。
						TransactionDomain.CommitTransaction();
						TransactionDomain.ClearTransactions();
					}
				}
			}
			catch (Exception ex) {
				// ここで発生した例外は Solution_SolutionSave で補足される。
				if (TransactionDomain != null && TransactionDomain.IsTransactionActive) {
					// ロールバックして、これまでに記録されたトランザクションログを使って元に戻す。
					// 入力途中の値は保存状態には反映されない。
					TransactionDomain.RollbackTransaction();
				}
				// Callers catch this. Solution_SolutionSaving reports it; FileSaveAsCommandSaveAs
				// reports it and returns false.
				throw ex;
			}
			finally {
				// Restores the previous domain only when this method switched it, so a domain set
				// by others is left untouched.
				if (ObjectStore != null && TransactionDomain != null && ObjectStore.CurrentTransactionDomain != OldTransactionDomain) {
					ObjectStore.CurrentTransactionDomain = OldTransactionDomain;
				}
			}
		}

		#endregion
		#region ファイル＞印刷

		/// <summary>
		/// Forwarding pattern used by most commands below: take the first control in
		/// FocusedWindowControlsForCommand that implements the command's interface, here
		/// IFilePrintCommand, and call its Execute. When no control matches, nothing happens and no
		/// message is shown.
		/// </summary>
		private void ExecuteFilePrintCommand() {
			try {
				Draviria.IntegrationViews.Commands.IFilePrintCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IFilePrintCommand;
					// The search stops at the first match, so the focused window's own control
					// takes priority over a child of a control bar.
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// State pattern used by most commands: None when no candidate implements the interface,
		/// otherwise that control's own state. None is also what the project settings entry returns
		/// to keep itself hidden, so print is hidden while the focused window cannot print.
		/// </summary>
		private CommandStates GetFilePrintCommandState() {
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IFilePrintCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IFilePrintCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				// Errors in a state query are traced only, never shown, and report None.
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region 編集＞元に戻す

		/// <summary>
		/// Undo passes to the framework command captured at startup; no focused-window search
		/// happens on execute.
		/// </summary>
		private void ExecuteEditUndoCommand() {
			try {
				if (this.mEditUndoCommand != null) {
					this.mEditUndoCommand.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Starts from the captured undo state, then forces None if any candidate control is a
		/// device adding window, device view, configuration window or property view. Example: the
		/// framework allows undo, but a property view inside a focused control bar hides it.
		/// </summary>
		private CommandStates GetEditUndoCommandState() {
			CommandStates Result;
			try {
				if (this.mEditUndoCommand == null) {
					Result = CommandStates.None;
				}
				else {
					Result = this.mEditUndoCommand.GetCommandState();
				}
				// Only the focused candidates are checked. With one of these windows open but not
				// focused, undo keeps the framework's state.
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					if (TargetWindow is DeviceAddingWindow) {
						return CommandStates.None;
					}
					if (TargetWindow is DeviceViewWindow) {
						return CommandStates.None;
					}
					if (TargetWindow is ConfigurationWindow) {
						return CommandStates.None;
					}
					if (TargetWindow is PropertyView) {
						return CommandStates.None;
					}
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region 編集＞やり直し

		/// <summary>
		/// Redo passes to the captured framework command, the same way undo does.
		/// </summary>
		private void ExecuteEditRedoCommand() {
			try {
				if (this.mEditRedoCommand != null) {
					this.mEditRedoCommand.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Same rule as undo: the captured redo state, overridden to None while one of the four
		/// device or property window types is among the focused candidates.
		/// </summary>
		private CommandStates GetEditRedoCommandState() {
			CommandStates Result;
			try {
				if (this.mEditRedoCommand == null) {
					Result = CommandStates.None;
				}
				else {
					Result = this.mEditRedoCommand.GetCommandState();
				}
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					if (TargetWindow is DeviceAddingWindow) {
						return CommandStates.None;
					}
					if (TargetWindow is DeviceViewWindow) {
						return CommandStates.None;
					}
					if (TargetWindow is ConfigurationWindow) {
						return CommandStates.None;
					}
					if (TargetWindow is PropertyView) {
						return CommandStates.None;
					}
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region 編集＞切り取り

		/// <summary>
		/// Cut goes to the first focused candidate implementing IEditCutCommand; later candidates
		/// are not asked even if they also support cut.
		/// </summary>
		private void ExecuteEditCutCommand() {
			try {
				Draviria.IntegrationViews.Commands.IEditCutCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IEditCutCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Cut is offered only while a focused candidate implements IEditCutCommand, and then with
		/// that control's own state.
		/// </summary>
		private CommandStates GetEditCutCommandState() {
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IEditCutCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IEditCutCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region 編集＞コピー

		/// <summary>
		/// Copy runs on the first candidate implementing IEditCopyCommand; without one the command
		/// does nothing.
		/// </summary>
		private void ExecuteEditCopyCommand() {
			try {
				Draviria.IntegrationViews.Commands.IEditCopyCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IEditCopyCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Copy state comes from the first IEditCopyCommand candidate; it is None when there is
		/// none or when the query throws.
		/// </summary>
		private CommandStates GetEditCopyCommandState() {
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IEditCopyCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IEditCopyCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region 編集＞貼り付け

		/// <summary>
		/// Paste runs on the first IEditPasteCommand candidate. What gets pasted, and from where,
		/// is up to that control.
		/// </summary>
		private void ExecuteEditPasteCommand() {
			try {
				Draviria.IntegrationViews.Commands.IEditPasteCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IEditPasteCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Paste state comes entirely from the focused control, so any check on what is available
		/// to paste belongs to that control.
		/// </summary>
		private CommandStates GetEditPasteCommandState() {
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IEditPasteCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IEditPasteCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region 編集＞挿入

		/// <summary>
		/// Insert runs on the first IEditInsertCommand candidate; its errors are shown in an error
		/// box like the other execute methods.
		/// </summary>
		private void ExecuteEditInsertCommand() {
			try {
				Draviria.IntegrationViews.Commands.IEditInsertCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IEditInsertCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Insert state is None unless a focused candidate implements IEditInsertCommand.
		/// </summary>
		private CommandStates GetEditInsertCommandState() {
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IEditInsertCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IEditInsertCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region 編集＞削除

		/// <summary>
		/// Edit delete runs on the first IEditDeleteCommand candidate. It is separate from the
		/// configuration delete command, which uses IConfigurationDeleteCommand.
		/// </summary>
		private void ExecuteEditDeleteCommand() {
			try {
				Draviria.IntegrationViews.Commands.IEditDeleteCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IEditDeleteCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Edit delete state comes from the first IEditDeleteCommand candidate, or None.
		/// </summary>
		private CommandStates GetEditDeleteCommandState() {
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IEditDeleteCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IEditDeleteCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region 編集＞検索

		/// <summary>
		/// Find runs on the first IEditFindCommand candidate; how searching works is up to that
		/// control.
		/// </summary>
		private void ExecuteEditFindCommand() {
			try {
				Draviria.IntegrationViews.Commands.IEditFindCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IEditFindCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Find state is None when the focused window offers no IEditFindCommand control.
		/// </summary>
		private CommandStates GetEditFindCommandState() {
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IEditFindCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IEditFindCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region 編集＞置換

		/// <summary>
		/// Replace runs on the first IEditReplaceCommand candidate.
		/// </summary>
		private void ExecuteEditReplaceCommand() {
			try {
				Draviria.IntegrationViews.Commands.IEditReplaceCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IEditReplaceCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Replace state comes from the first IEditReplaceCommand candidate, or None when no
		/// candidate supports it.
		/// </summary>
		private CommandStates GetEditReplaceCommandState() {
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IEditReplaceCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IEditReplaceCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region 構成＞装置追加

		/// <summary>
		/// Keeps a single device adding window. An open one is activated; otherwise a new one is
		/// opened under a key equal to the DeviceAddingWindow enum name. It is also called after
		/// File New and after opening a solution without devices.
		/// </summary>
		private void ExecuteConstructorAddDeviceCommand() {
			try {
				IUIFramework UIFramework = this.UIFramework;
				if (UIFramework == null) {
					throw new InvalidOperationException(Mediator.Properties.Messages.UIFrameworkIsNotAvailable);
				}

				// The search covers all open editors, not only the focused one.
				IEditorFrame EditorFrame = null;
				foreach (IEditorFrame TargetEditorFrame in UIFramework.Editors) {
					if (TargetEditorFrame.Control is DeviceAddingWindow) {
						EditorFrame = TargetEditorFrame;
						break;
					}
				}

				if (EditorFrame == null) {
					DeviceAddingWindow DeviceAddingWindow = new DeviceAddingWindow();
					EditorFrame = UIFramework.OpenEditorWindow(
						IntegrationCommon.EnumEditorFrame.DeviceAddingWindow.ToString(),
						DeviceAddingWindow);
					// The window receives its frame before EndInit, so its frame is set when
					// initialization finishes.
					DeviceAddingWindow.EditorFrame = EditorFrame;
					EditorFrame.EndInit();
				}
				else {
					EditorFrame.Activate();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Shows a device view after a solution opens. Any existing device view frame is activated
		/// as it is; industryDevice is used only when a new window has to be created. The new key
		/// is the DeviceViewWindow enum name, '#' and the device's display name, for example
		/// DeviceViewWindow#Pump1.
		/// </summary>
		private void ExecuteConstructorViewDeviceCommand(IDevice industryDevice)
		{
			try
			{
				IUIFramework UIFramework = this.UIFramework;
				if (UIFramework == null)
				{
					throw new InvalidOperationException(Mediator.Properties.Messages.UIFrameworkIsNotAvailable);
				}

				IEditorFrame EditorFrame = null;
				foreach (IEditorFrame TargetEditorFrame in UIFramework.Editors)
				{
					if (TargetEditorFrame.Control is DeviceViewWindow)
					{
						EditorFrame = TargetEditorFrame;
						break;
					}
				}

				if (EditorFrame == null)
				{

					DeviceViewWindow DeviceViewWindow = new DeviceViewWindow(industryDevice);
					string WindowKey = IntegrationCommon.EnumEditorFrame.DeviceViewWindow.ToString() + '#' + industryDevice.DisplayName;
					EditorFrame = UIFramework.OpenEditorWindow(
						WindowKey,
						DeviceViewWindow);
					DeviceViewWindow.EditorFrame = EditorFrame;
					EditorFrame.EndInit();
				}
				else
				{
					EditorFrame.Activate();
				}
			}
			catch (Exception Exc)
			{
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Adding devices is always enabled, whatever has focus.
		/// </summary>
		private CommandStates GetConstructorAddDeviceCommandState() {
			CommandStates Result = CommandStates.Enabled;
			return Result;
		}

		#endregion
		#region 構成＞構成ウィンドウを開く

		/// <summary>
		/// Single-window pattern for the configuration window: activate an open one, or open a new
		/// one keyed by the ConfigurationWindow enum name and finish it with EndInit.
		/// </summary>
		private void ExecuteConfigurationOpenCommand() {
			try {
				IUIFramework UIFramework = this.UIFramework;
				if (UIFramework == null) {
					throw new InvalidOperationException(Mediator.Properties.Messages.UIFrameworkIsNotAvailable);
				}
				IEditorFrame EditorFrame = null;
				foreach (IEditorFrame TargetEditorFrame in UIFramework.Editors) {
					if (TargetEditorFrame.Control is ConfigurationWindow) {
						EditorFrame = TargetEditorFrame;
						break;
					}
				}
				if (EditorFrame == null) {
					ConfigurationWindow ConfigurationWindow = new ConfigurationWindow();
					EditorFrame = UIFramework.OpenEditorWindow(
						IntegrationCommon.EnumEditorFrame.ConfigurationWindow.ToString(),
						ConfigurationWindow);
					ConfigurationWindow.EditorFrame = EditorFrame;
					EditorFrame.EndInit();
				}
				else {
					EditorFrame.Activate();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Always Enabled, like the add device state.
		/// </summary>
		private CommandStates GetConfigurationOpenCommandState() {
			CommandStates Result = CommandStates.Enabled;
			return Result;
		}

		#endregion
		#region 構成＞接続

		/// <summary>
		/// Connect runs on the first IConfigurationConnectCommand candidate; the connection itself
		/// is handled by that control.
		/// </summary>
		private void ExecuteConfigurationConnectCommand() {
			try {
				Draviria.IntegrationViews.Commands.IConfigurationConnectCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IConfigurationConnectCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Connect state comes from the first IConfigurationConnectCommand candidate, or None.
		/// </summary>
		private CommandStates GetConfigurationConnectCommandState() {
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IConfigurationConnectCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IConfigurationConnectCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region 構成＞切断

		/// <summary>
		/// Disconnect runs on the first IConfigurationDisconnectCommand candidate.
		/// </summary>
		private void ExecuteConfigurationDisconnectCommand() {
			try {
				Draviria.IntegrationViews.Commands.IConfigurationDisconnectCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IConfigurationDisconnectCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Disconnect state is None while no focused candidate supports it.
		/// </summary>
		private CommandStates GetConfigurationDisconnectCommandState() {
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IConfigurationDisconnectCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IConfigurationDisconnectCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region 構成＞スキャン

		/// <summary>
		/// Scan runs on the first IConfigurationScanCommand candidate.
		/// </summary>
		private void ExecuteConfigurationScanCommand() {
			try {
				Draviria.IntegrationViews.Commands.IConfigurationScanCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IConfigurationScanCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Scan state comes from the first IConfigurationScanCommand candidate, or None if the
		/// query throws.
		/// </summary>
		private CommandStates GetConfigurationScanCommandState() {
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IConfigurationScanCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IConfigurationScanCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region 構成＞装置削除

		/// <summary>
		/// Device delete runs on the first IConfigurationDeleteCommand candidate.
		/// </summary>
		private void ExecuteConfigurationDeleteCommand() {
			try {
				Draviria.IntegrationViews.Commands.IConfigurationDeleteCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IConfigurationDeleteCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Device delete state comes from the first IConfigurationDeleteCommand candidate.
		/// </summary>
		private CommandStates GetConfigurationDeleteCommandState() {
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IConfigurationDeleteCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IConfigurationDeleteCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region 構成＞プロジェクト設定

		private void ExecuteConfigurationSettingsCommand() {
			// 未実装です
		}

		private CommandStates GetConfigurationSettingsCommandState() {
			// 非表示にしておいて下さい
			CommandStates Result = CommandStates.None;
			return Result;
		}

		#endregion
		#region 構成＞SCS PLC IF変更専用テンプレート＞新規作成

		/// <summary>
		/// New user template runs on the first IConfigurationNewUserTemplateCommand candidate.
		/// </summary>
		private void ExecuteConstructorNewUserTemplateCommand() {
			try {
				Draviria.IntegrationViews.Commands.IConfigurationNewUserTemplateCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IConfigurationNewUserTemplateCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// New template state comes from the focused IConfigurationNewUserTemplateCommand
		/// candidate, or None.
		/// </summary>
		private CommandStates GetConstructorNewUserTemplateCommandState() {
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IConfigurationNewUserTemplateCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IConfigurationNewUserTemplateCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region 構成＞SCS PLC IF変更専用テンプレート＞ファイルから取込む

		/// <summary>
		/// Template import runs on the first IConfigurationImportUserTemplateCommand candidate.
		/// </summary>
		private void ExecuteConstructorImportUserTemplateCommand() {
			try {
				Draviria.IntegrationViews.Commands.IConfigurationImportUserTemplateCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IConfigurationImportUserTemplateCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Template import state comes from the first IConfigurationImportUserTemplateCommand
		/// candidate, or None.
		/// </summary>
		private CommandStates GetConstructorImportUserTemplateCommandState() {
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IConfigurationImportUserTemplateCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IConfigurationImportUserTemplateCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region 構成＞SCS PLC IF変更専用テンプレート＞開く

		/// <summary>
		/// Opening a user template runs on the first IConfigurationOpenUserTemplateCommand
		/// candidate.
		/// </summary>
		private void ExecuteConstructorOpenUserTemplateCommand() {
			try {
				Draviria.IntegrationViews.Commands.IConfigurationOpenUserTemplateCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IConfigurationOpenUserTemplateCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Open template state comes from the first IConfigurationOpenUserTemplateCommand
		/// candidate, or None.
		/// </summary>
		private CommandStates GetConstructorOpenUserTemplateCommandState() {
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IConfigurationOpenUserTemplateCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IConfigurationOpenUserTemplateCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region 構成＞SCS PLC IF変更専用テンプレート＞専用テンプレートを削除する

		/// <summary>
		/// Deleting a user template runs on the first IConfigurationDeleteUserTemplateCommand
		/// candidate.
		/// </summary>
		private void ExecuteConstructorDeleteUserTemplateCommand() {
			try {
				Draviria.IntegrationViews.Commands.IConfigurationDeleteUserTemplateCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IConfigurationDeleteUserTemplateCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Delete template state comes from the first IConfigurationDeleteUserTemplateCommand
		/// candidate, or None.
		/// </summary>
		private CommandStates GetConstructorDeleteUserTemplateCommandState() {
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IConfigurationDeleteUserTemplateCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IConfigurationDeleteUserTemplateCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region 設定＞構成ファイルを読み込む

		/// <summary>
		/// Reloads the device catalog. The progress handler is attached before the update and
		/// detached in finally. Then come a 100-step progress bar, a modal progress dialog, trace
		/// lines for the installed communication, gateway and device entries, and a refresh of an
		/// open configuration window. Success and failure both end the progress bar and show a
		/// message.
		/// </summary>
		private void ExecuteConfigurationUpdateCatalogCommand() {
			IDeviceContainerCatalog DeviceContainerCatalog = null;
			IProgress MainProgress = null;
			try {
				#region 構成ファイルを読み込む
				try {
					// 装置コンテナカタログ
					DeviceContainerCatalog = this.DeviceContainerCatalog;
					// Throwing before subscribing keeps the finally consistent:
					// DeviceContainerCatalog is non-null there exactly when the handler was
					// attached.
					if (DeviceContainerCatalog == null) {
						throw new InvalidOperationException(Mediator.Properties.Messages.DeviceContainerCatalogIsNotAvailable);
					}

					DeviceContainerCatalog.CatalogUpdateProgress +=
						new EventHandler<CatalogUpdateProgressEventArgs>(this.DeviceCatalog_CatalogUpdateProgress);

					// プログレス
					MainProgress = this.Progress;
					if (MainProgress != null) {
						// The range of 100 matches the CurrentPercent values passed on by
						// DeviceCatalog_CatalogUpdateProgress, and the first step shows the
						// starting text at 0.
						MainProgress.Begin(Mediator.Properties.Strings.UpdateCatalog, 100);
						MainProgress.Progress(0, Mediator.Properties.Strings.UpdateCatalogStarting);
					}
					// 構成ファイルを読み込む
					DeviceContainerCatalog.UpdateCatalog();

					// 構成ファイルを読み込んでいる途中の進捗を表示する
					ProgressDialog ProgressDialog = new ProgressDialog(DeviceContainerCatalog, Mediator.Properties.Strings.UpdateCatalog);
					// ShowDialog blocks until the dialog closes. The dialog is given the catalog,
					// and the listing below runs only after it closes.
					ProgressDialog.ShowDialog();

					IList<IDeviceInformation> Communications = DeviceContainerCatalog.Catalog.Communications;
					// Each installed entry is traced with its display name and key, leaving a
					// record of what the reload found.
					foreach (IDeviceInformation Communication in Communications) {
						Tracing.TraceEventInformation(0,
							@"Installed communication DTM: " + Communication.DisplayName + @", Key=" + Communication.DeviceKey);
					}
					IList<IDeviceInformation> Gateways = DeviceContainerCatalog.Catalog.Gateways;
					foreach (IDeviceInformation Gateway in Gateways) {
						Tracing.TraceEventInformation(0,
							@"Installed gateway DTM: " + Gateway.DisplayName + @", Key=" + Gateway.DeviceKey);
					}
					IList<IDeviceInformation> Devices = DeviceContainerCatalog.Catalog.Devices;
					foreach (IDeviceInformation Device in Devices) {
						Tracing.TraceEventInformation(0,
							@"Installed device DTM: " + Device.DisplayName + @", Key=" + Device.DeviceKey);
					}

					IUIFramework UIFramework = this.UIFramework;
					if (UIFramework != null) {
						ConfigurationWindow ConfigurationWindow = null;
						foreach (IEditorFrame EditorFrame in UIFramework.Editors) {
							ConfigurationWindow = EditorFrame.Control as ConfigurationWindow;
							if (ConfigurationWindow != null) {
								break;
							}
						}
						// Only a configuration window that is already open is refreshed; none is
						// opened here.
						if (ConfigurationWindow != null) {
							ConfigurationWindow.CatalogDisp();
						}
					}
					if (MainProgress != null) {
						// A one-step sub-progress, started and ended at once, shows the finished
						// label before the main progress ends.
						IProgress SubProgress = MainProgress.CreateSubProgress();
						SubProgress.Begin(Mediator.Properties.Strings.UpdateCatalogFinished, 1);
						SubProgress.End();
						MainProgress.End();
					}
					string Caption = CommonResources.GetApplicationName(this);
					MessageBox.Show(Mediator.Properties.Messages.CatalogUpdated, Caption,
						MessageBoxButtons.OK, MessageBoxIcon.Information);
				}
				catch (Exception Exc) {
					Tracing.TraceEventError(0, Exc.Message);
					if (MainProgress != null) {
						IProgress SubProgress = MainProgress.CreateSubProgress();
						// The failure path ends the progress the same way but with the error
						// label, so the progress bar is closed on either outcome.
						SubProgress.Begin(Mediator.Properties.Strings.Error, 1);
						SubProgress.End();
						MainProgress.End();
					}
					string Caption = CommonResources.GetApplicationName(this);
					MessageBox.Show(Exc.Message, Caption,
						MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
				#endregion
			}
			finally {
				if (DeviceContainerCatalog != null) {
					DeviceContainerCatalog.CatalogUpdateProgress -=
						new EventHandler<CatalogUpdateProgressEventArgs>(this.DeviceCatalog_CatalogUpdateProgress);
				}
			}
		}

		private CommandStates GetConfigurationUpdateCatalogCommandState() {
			//いつでも使える
			return CommandStates.Enabled;
		}

		#endregion

		#region パラメータ＞現在値にて比較

		/// <summary>
		/// パラメータ＞現在値にて比較の実行メソッドです。
		/// </summary>
		public void ExecuteParameterCompareToCurrentValueCommand() {
			// Compare to the current value runs on the first
			// IParameterCompareToCurrentValueCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IParameterCompareToCurrentValueCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterCompareToCurrentValueCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// パラメータ＞現在値にて比較の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetParameterCompareToCurrentValueCommandState() {
			// Compare-to-current state comes from the first IParameterCompareToCurrentValueCommand
			// candidate, or None when the focused window has none.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IParameterCompareToCurrentValueCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterCompareToCurrentValueCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region パラメータ＞初期値（ファイル設定値）にて比較

		/// <summary>
		/// パラメータ＞初期値（ファイル設定値）にて比較の実行メソッドです。
		/// </summary>
		public void ExecuteParameterCompareToDefaultValueCommand() {
			// Compare to the default value runs on the first
			// IParameterCompareToDefaultValueCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IParameterCompareToDefaultValueCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterCompareToDefaultValueCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// パラメータ＞初期値（ファイル設定値）にて比較の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetParameterCompareToDefaultValueCommandState() {
			// Compare-to-default state comes from the first IParameterCompareToDefaultValueCommand
			// candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IParameterCompareToDefaultValueCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterCompareToDefaultValueCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region パラメータ＞ファイル値にて比較

		/// <summary>
		/// パラメータ＞ファイル値にて比較の実行メソッドです。
		/// </summary>
		public void ExecuteParameterCompareToFileValueCommand() {
			// Compare to the file value runs on the first IParameterCompareToFileValueCommand
			// candidate.
			try {
				Draviria.IntegrationViews.Commands.IParameterCompareToFileValueCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterCompareToFileValueCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// パラメータ＞ファイル値にて比較の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetParameterCompareToFileValueCommandState() {
			// Compare-to-file state comes from the first IParameterCompareToFileValueCommand
			// candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IParameterCompareToFileValueCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterCompareToFileValueCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region パラメータ＞ダウンロード

		/// <summary>
		/// パラメータ＞ダウンロードの実行メソッドです。
		/// </summary>
		public void ExecuteParameterDownloadCommand() {
			// Parameter download runs on the first IParameterDownloadCommand candidate; the
			// transfer is done by that control.
			try {
				Draviria.IntegrationViews.Commands.IParameterDownloadCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterDownloadCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// パラメータ＞ダウンロードの状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetParameterDownloadCommandState() {
			// Parameter download state comes from the first IParameterDownloadCommand candidate,
			// or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IParameterDownloadCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterDownloadCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region パラメータ＞全てをダウンロード

		/// <summary>
		/// パラメータ＞全てをダウンロードの実行メソッドです。
		/// </summary>
		public void ExecuteParameterDownloadAllCommand() {
			// Download-all runs on the first IParameterDownloadAllCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IParameterDownloadAllCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterDownloadAllCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// パラメータ＞全てをダウンロードの状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetParameterDownloadAllCommandState() {
			// Download-all state comes from the first IParameterDownloadAllCommand candidate, or
			// None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IParameterDownloadAllCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterDownloadAllCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region パラメータ＞変更のあった項目のみダウンロード

		/// <summary>
		/// パラメータ＞変更のあった項目のみダウンロードの実行メソッドです。
		/// </summary>
		public void ExecuteParameterDownloadChangedCommand() {
			// Download of changed items runs on the first IParameterDownloadChangedCommand
			// candidate.
			try {
				Draviria.IntegrationViews.Commands.IParameterDownloadChangedCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterDownloadChangedCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// パラメータ＞変更のあった項目のみダウンロードの状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetParameterDownloadChangedCommandState() {
			// Download-changed state comes from the first IParameterDownloadChangedCommand
			// candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IParameterDownloadChangedCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterDownloadChangedCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region パラメータ＞アップロード

		/// <summary>
		/// パラメータ＞アップロードの実行メソッドです。
		/// </summary>
		public void ExecuteParameterUploadCommand() {
			// Parameter upload runs on the first IParameterUploadCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IParameterUploadCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterUploadCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// パラメータ＞アップロードの状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetParameterUploadCommandState() {
			// Parameter upload state comes from the first IParameterUploadCommand candidate, or
			// None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IParameterUploadCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterUploadCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region パラメータ＞全てをアップロード

		/// <summary>
		/// パラメータ＞全てをアップロードの実行メソッドです。
		/// </summary>
		public void ExecuteParameterUploadAllCommand() {
			// Upload-all runs on the first IParameterUploadAllCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IParameterUploadAllCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterUploadAllCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// パラメータ＞全てをアップロードの状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetParameterUploadAllCommandState() {
			// Upload-all state comes from the first IParameterUploadAllCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IParameterUploadAllCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterUploadAllCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region パラメータ＞ファイルから取込む

		/// <summary>
		/// パラメータ＞ファイルから取込むの実行メソッドです。
		/// </summary>
		public void ExecuteParameterImportCommand() {
			// Parameter import runs on the first IParameterImportCommand candidate, which handles
			// choosing and reading the file.
			try {
				Draviria.IntegrationViews.Commands.IParameterImportCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterImportCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// パラメータ＞ファイルから取込むの状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetParameterImportCommandState() {
			// Parameter import state comes from the first IParameterImportCommand candidate, or
			// None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IParameterImportCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterImportCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region パラメータ＞ファイルに出力する

		/// <summary>
		/// パラメータ＞ファイルに出力するの実行メソッドです。
		/// </summary>
		public void ExecuteParameterExportCommand() {
			// Parameter export runs on the first IParameterExportCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IParameterExportCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterExportCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// パラメータ＞ファイルに出力するの状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetParameterExportCommandState() {
			// Parameter export state comes from the first IParameterExportCommand candidate, or
			// None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IParameterExportCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IParameterExportCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion

		#region モニタ＞リストの作成

		/// <summary>
		/// モニタ＞リストの作成の実行メソッドです。
		/// </summary>
		public void ExecuteMonitorNewCommand() {
			// Finds the project tree view by scanning every control bar frame, not just the
			// focused one. Each frame's control is checked first, then its direct children. The
			// first tree view found opens a new monitor setting through OpenMonitorSetting(null);
			// without a tree view nothing happens.
			try {
				IUIFramework UIFramework = this.UIFramework;
				if (UIFramework == null) {
					throw new InvalidOperationException(Mediator.Properties.Messages.UIFrameworkIsNotAvailable);
				}
				ProjectTreeView ProjectTreeView = null;
				foreach (IControlBarFrame ControlBarFrame in UIFramework.ControlBarFrames.Values) {
					Control TargetControl = ControlBarFrame.Control;
					ProjectTreeView = TargetControl as ProjectTreeView;
					if (ProjectTreeView == null && TargetControl != null) {
						foreach (Control TargetWindow in TargetControl.Controls) {
							ProjectTreeView = TargetWindow as ProjectTreeView;
							if (ProjectTreeView != null) {
								break;
							}
						}
					}
					if (ProjectTreeView != null) {
						break;
					}
				}
				if (ProjectTreeView != null) {
					ProjectTreeView.OpenMonitorSetting(null);
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// モニタ＞リストの作成の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetMonitorNewCommandState() {
			// Enabled exactly when the monitor manager's IsAllowedToAddMonitor is true. A missing
			// manager throws and is reported as None.
			CommandStates Result;
			try {
				IMonitorManager MonitorManager = this.MonitorManager;
				if (MonitorManager == null) {
					string Message = Mediator.Properties.Messages.ConfigurationIsNotAvailable;
					throw new InvalidOperationException(Message);
				}
				if (MonitorManager.IsAllowedToAddMonitor == true) {
					Result = CommandStates.Enabled;
				}
				else {
					Result = CommandStates.None;
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region モニタ＞リストを削除する

		/// <summary>
		/// モニタ＞リストを削除するの実行メソッドです。
		/// </summary>
		public void ExecuteMonitorDeleteCommand() {
			// Deleting a monitor list runs on the first IMonitorDeleteCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IMonitorDeleteCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IMonitorDeleteCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// モニタ＞リストを削除するの状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetMonitorDeleteCommandState() {
			// Monitor delete state comes from the first IMonitorDeleteCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IMonitorDeleteCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IMonitorDeleteCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region モニタ＞リスト表示設定

		/// <summary>
		/// モニタ＞リスト表示設定の実行メソッドです。
		/// </summary>
		public void ExecuteMonitorSettingsCommand() {
			// List display settings run on the first IMonitorSettingsCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IMonitorSettingsCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IMonitorSettingsCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// モニタ＞リスト表示設定の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetMonitorSettingsCommandState() {
			// List settings state comes from the first IMonitorSettingsCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IMonitorSettingsCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IMonitorSettingsCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region モニタ＞グラフ表示設定

		/// <summary>
		/// モニタ＞グラフ表示設定の実行メソッドです。
		/// </summary>
		public void ExecuteMonitorGraphSettingsCommand() {
			// Graph display settings run on the first IMonitorGraphSettingsCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IMonitorGraphSettingsCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IMonitorGraphSettingsCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// モニタ＞グラフ表示設定の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetMonitorGraphSettingsCommandState() {
			// Graph settings state comes from the first IMonitorGraphSettingsCommand candidate, or
			// None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IMonitorGraphSettingsCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IMonitorGraphSettingsCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region モニタ＞モニタ開始

		/// <summary>
		/// モニタ＞モニタ開始の実行メソッドです。
		/// </summary>
		public void ExecuteMonitorStartCommand() {
			// Monitor start runs on the first IMonitorStartCommand candidate. Once started, the
			// window's MonitorStatus is what IsAllowedSolutionClose and IsAllowedEditorFrameClose
			// check.
			try {
				Draviria.IntegrationViews.Commands.IMonitorStartCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IMonitorStartCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// モニタ＞モニタ開始の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetMonitorStartCommandState() {
			// Monitor start state comes from the first IMonitorStartCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IMonitorStartCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IMonitorStartCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region モニタ＞モニタ停止

		/// <summary>
		/// モニタ＞モニタ停止の実行メソッドです。
		/// </summary>
		public void ExecuteMonitorStopCommand() {
			// Monitor stop runs on the first IMonitorStopCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IMonitorStopCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IMonitorStopCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// モニタ＞モニタ停止の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetMonitorStopCommandState() {
			// Monitor stop state comes from the first IMonitorStopCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IMonitorStopCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IMonitorStopCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region モニタ＞縦軸表示スケール拡大

		/// <summary>
		/// モニタ＞縦軸表示スケール拡大の実行メソッドです。
		/// </summary>
		public void ExecuteMonitorZoomOutCommand() {
			// The vertical zoom named ZoomOut runs on the first IMonitorZoomOutCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IMonitorZoomOutCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IMonitorZoomOutCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// モニタ＞縦軸表示スケール拡大の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetMonitorZoomOutCommandState() {
			// ZoomOut state comes from the first IMonitorZoomOutCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IMonitorZoomOutCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IMonitorZoomOutCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region モニタ＞縦軸表示スケール縮小

		/// <summary>
		/// モニタ＞縦軸表示スケール縮小の実行メソッドです。
		/// </summary>
		public void ExecuteMonitorZoomInCommand() {
			// The vertical zoom named ZoomIn runs on the first IMonitorZoomInCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IMonitorZoomInCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IMonitorZoomInCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// モニタ＞縦軸表示スケール縮小の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetMonitorZoomInCommandState() {
			// ZoomIn state comes from the first IMonitorZoomInCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IMonitorZoomInCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IMonitorZoomInCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region モニタ＞ファイルから取込む

		/// <summary>
		/// モニタ＞ファイルから取込むの実行メソッドです。
		/// </summary>
		public void ExecuteMonitorImportCommand() {
			// Uses the same control bar search as ExecuteMonitorNewCommand and ends in
			// OpenMonitorDataFile(null). This method has no try/catch, so the UI framework
			// exception and any failure in the tree view go to whatever invoked the delegate.
			IUIFramework UIFramework = this.UIFramework;
			if (UIFramework == null) {
				throw new InvalidOperationException(Mediator.Properties.Messages.UIFrameworkIsNotAvailable);
			}
			ProjectTreeView ProjectTreeView = null;
			foreach (IControlBarFrame ControlBarFrame in UIFramework.ControlBarFrames.Values) {
				Control TargetControl = ControlBarFrame.Control;
				ProjectTreeView = TargetControl as ProjectTreeView;
				if (ProjectTreeView == null && TargetControl != null) {
					foreach (Control TargetWindow in TargetControl.Controls) {
						ProjectTreeView = TargetWindow as ProjectTreeView;
						if (ProjectTreeView != null) {
							break;
						}
					}
				}
				if (ProjectTreeView != null) {
					break;
				}
			}
			if (ProjectTreeView != null) {
				ProjectTreeView.OpenMonitorDataFile(null);
			}
		}

		/// <summary>
		/// モニタ＞ファイルから取込むの状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetMonitorImportCommandState() {
			// Enabled only when the captured File.SaveAs state is Enabled and the monitor manager
			// allows adding a monitor. Example: save-as enabled but IsAllowedToAddMonitor false
			// gives None. Any save-as state other than Enabled is returned unchanged, without
			// asking the manager.
			CommandStates Result;
			try {
				if (this.mFileSaveAsCommand == null) {
					Result = CommandStates.None;
				}
				else {
					Result = this.mFileSaveAsCommand.GetCommandState();
				}
				if (Result == CommandStates.Enabled) {
					IMonitorManager MonitorManager = this.MonitorManager;
					if (MonitorManager == null) {
						string Message = Mediator.Properties.Messages.ConfigurationIsNotAvailable;
						throw new InvalidOperationException(Message);
					}
					if (MonitorManager.IsAllowedToAddMonitor == true) {
						Result = CommandStates.Enabled;
					}
					else {
						Result = CommandStates.None;
					}
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region モニタ＞ファイルに出力する

		/// <summary>
		/// モニタ＞ファイルに出力するの実行メソッドです。
		/// </summary>
		public void ExecuteMonitorExportCommand() {
			// Monitor export runs on the first IMonitorExportCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IMonitorExportCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IMonitorExportCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// モニタ＞ファイルに出力するの状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetMonitorExportCommandState() {
			// Monitor export state comes from the first IMonitorExportCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IMonitorExportCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IMonitorExportCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion

		#region プログラム＞新規作成

		/// <summary>
		/// プログラム＞新規作成の実行メソッドです。
		/// </summary>
		public void ExecuteProgramNewCommand() {
			// New program runs on the first IProgramNewCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IProgramNewCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramNewCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// プログラム＞新規作成の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetProgramNewCommandState() {
			// New program state comes from the first IProgramNewCommand candidate, or None when
			// the focused window offers none.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IProgramNewCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramNewCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region プログラム＞追加

		/// <summary>
		/// プログラム＞追加の実行メソッドです。
		/// </summary>
		public void ExecuteProgramAddCommand() {
			// Adding a program runs on the first IProgramAddCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IProgramAddCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramAddCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// プログラム＞追加の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetProgramAddCommandState() {
			// Add program state comes from the first IProgramAddCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IProgramAddCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramAddCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region プログラム＞削除

		/// <summary>
		/// プログラム＞削除の実行メソッドです。
		/// </summary>
		public void ExecuteProgramDelCommand() {
			// Deleting a program runs on the first IProgramDelCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IProgramDelCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramDelCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// プログラム＞削除の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetProgramDelCommandState() {
			// Delete program state comes from the first IProgramDelCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IProgramDelCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramDelCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region プログラム＞コンパイル

		/// <summary>
		/// プログラム＞コンパイルの実行メソッドです。
		/// </summary>
		public void ExecuteProgramCompileCommand() {
			// Compile runs on the first IProgramCompileCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IProgramCompileCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramCompileCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// プログラム＞コンパイルの状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetProgramCompileCommandState() {
			// Compile state comes from the first IProgramCompileCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IProgramCompileCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramCompileCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region プログラム＞ダウンロード

		/// <summary>
		/// プログラム＞ダウンロードの実行メソッドです。
		/// </summary>
		public void ExecuteProgramDownloadCommand() {
			// Program download runs on the first IProgramDownloadCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IProgramDownloadCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramDownloadCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// プログラム＞ダウンロードの状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetProgramDownloadCommandState() {
			// Program download state comes from the first IProgramDownloadCommand candidate, or
			// None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IProgramDownloadCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramDownloadCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region プログラム＞アップロード

		/// <summary>
		/// プログラム＞アップロードの実行メソッドです。
		/// </summary>
		public void ExecuteProgramUploadCommand() {
			// Program upload runs on the first IProgramUploadCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IProgramUploadCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramUploadCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// プログラム＞アップロードの状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetProgramUploadCommandState() {
			// Program upload state comes from the first IProgramUploadCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IProgramUploadCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramUploadCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region プログラム＞コンパイル＆ダウンロード

		/// <summary>
		/// プログラム＞コンパイル＆ダウンロードの実行メソッドです。
		/// </summary>
		public void ExecuteProgramCompileDownloadCommand() {
			// The combined compile and download runs on the first IProgramCompileDownloadCommand
			// candidate as one call; this method does not chain the separate compile and download
			// commands.
			try {
				Draviria.IntegrationViews.Commands.IProgramCompileDownloadCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramCompileDownloadCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// プログラム＞コンパイル＆ダウンロードの状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetProgramCompileDownloadCommandState() {
			// Compile-and-download state comes from the first IProgramCompileDownloadCommand
			// candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IProgramCompileDownloadCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramCompileDownloadCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region プログラム＞ダウンロード＆アップロード用パスワードの設定

		/// <summary>
		/// プログラム＞ダウンロード＆アップロード用パスワードの設定の実行メソッドです。
		/// </summary>
		public void ExecuteProgramPasswordSetCommand() {
			// Password setting runs on the first IProgramPasswordSetCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IProgramPasswordSetCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramPasswordSetCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// プログラム＞ダウンロード＆アップロード用パスワードの設定の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetProgramPasswordSetCommandState() {
			// Password setting state comes from the first IProgramPasswordSetCommand candidate, or
			// None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IProgramPasswordSetCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramPasswordSetCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region プログラム＞プログラムファイルに保存

		/// <summary>
		/// プログラム＞プログラムファイルに保存の実行メソッドです。
		/// </summary>
		public void ExecuteProgramSaveCommand() {
			// Save runs on the first IProgramSaveCommand candidate with true.
			// ExecuteProgramClearCommand calls the same interface with false.
			try {
				Draviria.IntegrationViews.Commands.IProgramSaveCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramSaveCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute(true);
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// プログラム＞プログラムファイルに保存の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetProgramSaveCommandState() {
			// Program save state comes from the first IProgramSaveCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IProgramSaveCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramSaveCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region プログラム＞プログラムファイルから読込み

		/// <summary>
		/// プログラム＞プログラムファイルから読込みの実行メソッドです。
		/// </summary>
		public void ExecuteProgramLoadCommand() {
			// Program load runs on the first IProgramLoadCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IProgramLoadCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramLoadCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// プログラム＞プログラムファイルから読込みの状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetProgramLoadCommandState() {
			// Program load state comes from the first IProgramLoadCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IProgramLoadCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramLoadCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region プログラム＞全てのプログラムを空にする

		/// <summary>
		/// プログラム＞全てのプログラムを空にするの実行メソッドです。
		/// </summary>
		public void ExecuteProgramClearCommand() {
			// Clears all programs through the first IProgramClearCommand candidate, then calls
			// Execute(false) on the first IProgramSaveCommand candidate. The two searches are
			// independent, so the save may go to a different control, or run even when no clear
			// control was found.
			try {
				Draviria.IntegrationViews.Commands.IProgramClearCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramClearCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
				// This second search scans the focused candidates again from the start, looking
				// for the save interface this time.
				Draviria.IntegrationViews.Commands.IProgramSaveCommand SaveControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					SaveControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramSaveCommand;
					if (SaveControl != null) {
						break;
					}
				}
				if (SaveControl != null) {
					SaveControl.Execute(false);
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// プログラム＞全てのプログラムを空にするの状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetProgramClearCommandState() {
			// Clear state follows the clear control only; whether a save control exists does not
			// affect it.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IProgramClearCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramClearCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region プログラム＞連続実行開始

		/// <summary>
		/// プログラム＞連続実行開始の実行メソッドです。
		/// </summary>
		public void ExecuteProgramRunCommand() {
			// Starting a continuous run goes to the first IProgramRunCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IProgramRunCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramRunCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// プログラム＞連続実行開始の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetProgramRunCommandState() {
			// Run state comes from the first IProgramRunCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IProgramRunCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramRunCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region プログラム＞連続実行継続

		/// <summary>
		/// プログラム＞連続実行継続の実行メソッドです。
		/// </summary>
		public void ExecuteProgramContinueCommand() {
			// Continuing a run goes to the first IProgramContinueCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IProgramContinueCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramContinueCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// プログラム＞連続実行継続の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetProgramContinueCommandState() {
			// Continue state comes from the first IProgramContinueCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IProgramContinueCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramContinueCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region プログラム＞連続実行停止

		/// <summary>
		/// プログラム＞連続実行停止の実行メソッドです。
		/// </summary>
		public void ExecuteProgramStopCommand() {
			// Stopping a run goes to the first IProgramStopCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IProgramStopCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramStopCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// プログラム＞連続実行停止の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetProgramStopCommandState() {
			// Stop state comes from the first IProgramStopCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IProgramStopCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramStopCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region プログラム＞ファイルから取込む

		/// <summary>
		/// プログラム＞ファイルから取込むの実行メソッドです。
		/// </summary>
		public void ExecuteProgramImportCommand() {
			// Program import runs on the first IProgramImportCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IProgramImportCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramImportCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// プログラム＞ファイルから取込むの状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetProgramImportCommandState() {
			// Program import state comes from the first IProgramImportCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IProgramImportCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramImportCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region プログラム＞ファイルに出力する

		/// <summary>
		/// プログラム＞ファイルに出力するの実行メソッドです。
		/// </summary>
		public void ExecuteProgramExportCommand() {
			// Program export runs on the first IProgramExportCommand candidate.
			try {
				Draviria.IntegrationViews.Commands.IProgramExportCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramExportCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl != null) {
					TargetControl.Execute();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// プログラム＞ファイルに出力するの状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetProgramExportCommandState() {
			// Program export state comes from the first IProgramExportCommand candidate, or None.
			CommandStates Result;
			try {
				Draviria.IntegrationViews.Commands.IProgramExportCommand TargetControl = null;
				foreach (Control TargetWindow in this.FocusedWindowControlsForCommand) {
					TargetControl = TargetWindow as Draviria.IntegrationViews.Commands.IProgramExportCommand;
					if (TargetControl != null) {
						break;
					}
				}
				if (TargetControl == null) {
					Result = CommandStates.None;
				}
				else {
					Result = TargetControl.GetCommandState();
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion

		#region 拡張＞グループ設定

		/// <summary>
		/// 拡張＞グループ設定の実行メソッドです。
		/// </summary>
		public void ExecuteExtrasLauncherSettingsCommand() {
			// Opens the launcher item list dialog modally and passes it this component's Site.
			// Errors are shown like the other execute methods.
			try {
				ISyritiaConfigurationService ProgramConfigurationService =
					this.ProgramConfigurationService;
				LaunchedItemList LaunchedItemList =
					new LaunchedItemList(this.Site);
				LaunchedItemList.ShowDialog();
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// 拡張＞グループ設定の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetExtrasLauncherSettingsCommandState() {
			// A missing service is signalled by throwing; the catch traces it and turns it into
			// None.
			CommandStates Result;
			try {
				ISyritiaConfigurationService ProgramConfigurationService =
					this.ProgramConfigurationService;
				// Enabled only while ISyritiaConfigurationService is available.
				if (ProgramConfigurationService == null) {
					string Message = Mediator.Properties.Messages.ConfigurationIsNotAvailable;
					throw new InvalidOperationException(Message);
				}
				Result = CommandStates.Enabled;
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				Result = CommandStates.None;
			}
			return Result;
		}

		#endregion
		#region ヘルプ＞目次とキーワード索引

		/// <summary>
		/// ヘルプ＞目次とキーワード索引の実行メソッドです。
		/// </summary>
		public void ExecuteHelpHelpCommand() {
		}

		/// <summary>
		/// ヘルプ＞目次とキーワード索引の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetHelpHelpCommandState() {
			try {
				// ●[ヘルプ＞目次とキーワード索引]のコマンドを実行可能にしました。
				return CommandStates.Enabled;
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				return CommandStates.None;
			}
		}

		#endregion
		#region ヘルプ＞バージョン情報

		/// <summary>
		/// ヘルプ＞バージョン情報の実行メソッドです。
		/// </summary>
		public void ExecuteHelpVersionCommand() {
			// Shows the version dialog with the catalog's DtmList. A null list is traced, but the
			// dialog is still created with null. A missing catalog service fails on the member
			// access and is reported in an error box.
			try {
				IList<object> DtmList = this.DeviceContainerCatalog.Catalog.DtmList;
				if (DtmList == null) {
					Tracing.TraceEventError(0, "ExecuteHelpVersionCommand : DtmList returned null.");
				}
				VersionDialog VersionDialog = new VersionDialog(DtmList);
				VersionDialog.ShowDialog();
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(Exc.Message, Caption,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// ヘルプ＞バージョン情報の状態取得メソッドです。
		/// </summary>
		/// <returns>状態</returns>
		public CommandStates GetHelpVersionCommandState() {
			try {
				return CommandStates.Enabled;
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
				return CommandStates.None;
			}
		}
		#endregion
		#region プライベート メソッド

		/// <summary>
		/// トランザクションドメインを更新します。
		/// </summary>
		private void UpdateCurrentTransactionDomain() {
			// Points the object store at the transaction domain of the focused control, using the
			// first candidate that implements ITransactionProvider. The switch happens only when
			// there is no current domain or the current one has no active transaction. Example:
			// focus moves to another window while a transaction is running, and the current domain
			// stays as it is.
			IObjectStore ObjectStore = this.ObjectStore;
			if (ObjectStore == null) {
				Tracing.TraceEventWarning(0,
					"ObjectStore service is not available when transaction domain is needed to change.");
				return;
			}
			// 現在フォーカスを持つコンポーネントのコマンドに向けたControlコレクションを取得
			IList<Control> returnList = this.FocusedWindowControlsForCommand;
			// 現在フォーカスを持っているコンポーネントの取得
			Draviria.IntegrationViews.ITransactionProvider cmdMgrSupport;
			
			cmdMgrSupport = null;
			foreach (Control c in returnList) {
				if (c is Draviria.IntegrationViews.ITransactionProvider) {
					cmdMgrSupport = c as Draviria.IntegrationViews.ITransactionProvider;
					break;
				}
			}

			// A focused window without a provider keeps whatever domain is current, and only a
			// warning is traced.
			if (cmdMgrSupport == null) {
				Tracing.TraceEventWarning(0,
					"The control of the current framework window doesn't support transaction domain.");
				return;
			}
			if (ObjectStore.CurrentTransactionDomain == null || ObjectStore.CurrentTransactionDomain.IsTransactionActive == false) {
				ObjectStore.CurrentTransactionDomain = cmdMgrSupport.TransactionDomain;
			}
		}

		/// <summary>
		/// ソリューションが閉じるのが認められるかを確認します。
		/// </summary>
		/// <returns>ソリューションが閉じるのが認められる場合は true、認められない場合は false。</returns>
		private bool IsAllowedSolutionClose() {
			// Decides whether the open solution may close, asking the user where needed. Busy
			// devices refuse at once after a warning. Otherwise running monitors are stopped if
			// the user agrees, and connected communications are confirmed. Example: one monitoring
			// window and one connected device, answer Yes: monitors stop and the connection prompt
			// is skipped.
			bool Allow;
			// 装置のデータを読み込み中で、操作不能な状態なら、操作禁止
			bool DownloadedOrUploadedDevice = this.IsDownloadOrUploadDevices();
			if (DownloadedOrUploadedDevice) {
				Allow = false;
			}
			else {
				// 監視中なら、監視ウィンドウを強制停止
				IList<object> MonitoringEditors = this.GetMonitoringEditors();
				if (MonitoringEditors.Count > 0) {
					string Message = Mediator.Properties.Messages.AllMonitoringWindowClosing;
					string Caption = CommonResources.GetApplicationName(this);
					DialogResult DialogResult = MessageBox.Show(Message, Caption,
						MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
					if (DialogResult == DialogResult.Yes) {
						this.StopAllMonitor(MonitoringEditors);
						Allow = true;
					}
					else {
						Allow = false;
					}
				}
				else {
					Allow = true;
				}
				// 接続中の装置があったら、強制切断
				if (Allow && MonitoringEditors.Count <= 0) {
					Allow = this.IsAllowedDevicesDisconnect();
				}
			}
			return Allow;
		}

		/// <summary>
		/// エディタが閉じるのが認められるかを確認します。
		/// </summary>
		/// <param name="editorControl">エディタに表示されたユーザコントロール</param>
		private bool IsAllowedEditorFrameClose(Control editorControl) {
			// Only monitor lists and graphs that are monitoring ask for confirmation. Yes stops
			// that one window's monitoring and allows the close, No keeps it open, and all other
			// editors close without a prompt.
			bool Allow;
			if (editorControl is MonitorList) {
				MonitorList MonitorList = (MonitorList)editorControl;
				if (MonitorList.MonitorStatus) {
					string Message = Mediator.Properties.Messages.MonitoringWindowClosing;
					string Caption = CommonResources.GetApplicationName(this);
					DialogResult DialogResult = MessageBox.Show(Message, Caption,
						MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
					if (DialogResult == DialogResult.Yes) {
						MonitorList.MonitorStatus = false;
						Allow = true;
					}
					else {
						Allow = false;
					}
				}
				else {
					Allow = true;
				}
			}
			else if (editorControl is MonitorGraph) {
				MonitorGraph MonitorGraph = (MonitorGraph)editorControl;
				if (MonitorGraph.MonitorStatus) {
					string Message = Mediator.Properties.Messages.MonitoringWindowClosing;
					string Caption = CommonResources.GetApplicationName(this);
					DialogResult DialogResult = MessageBox.Show(Message, Caption,
						MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
					if (DialogResult == DialogResult.Yes) {
						MonitorGraph.MonitorStatus = false;
						Allow = true;
					}
					else {
						Allow = false;
					}
				}
				else {
					Allow = true;
				}
			}
			else {
				Allow = true;
			}
			return Allow;
		}

		/// <summary>
		/// 装置のデータ更新中かを確認します。
		/// </summary>
		/// <returns>データ更新中であれば、<see langword="true"/>。</returns>
		private bool IsDownloadOrUploadDevices() {

			// Scans the configured devices for the first one with a download, upload or compare in
			// progress, checked in that order for each device, and warns once with the matching
			// message. A missing configuration counts as nothing busy, with no dialog.
			IConfiguration Configuration = this.Configuration;
			if (Configuration == null) {
				return false;
			}
			bool Result = false;
			string ResultMessage = string.Empty;
			// Only Configuration.Devices is scanned here; communications are checked separately,
			// for IsConnecting, in IsAllowedDevicesDisconnect.
			foreach (IDevice Device in Configuration.Devices) {
				if (Device.IsDownloadInProgress) {
					Result = true;
					ResultMessage = Mediator.Properties.Messages.DownloadingDeviceExists;
					break;
				}
				if (Device.IsUploadInProgress) {
					Result = true;
					ResultMessage = Mediator.Properties.Messages.UploadingDeviceExists;
					break;
				}
				if (Device.IsCompareInProgress) {
					Result = true;
					ResultMessage = Mediator.Properties.Messages.ComparingDeviceExists;
					break;
				}
			}
			if (Result) {
				string Caption = CommonResources.GetApplicationName(this);
				MessageBox.Show(ResultMessage, Caption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
			return Result;
		}

		/// <summary>
		/// モニタ中（モニタ開始中）のエディタを列挙します。
		/// </summary>
		private IList<object> GetMonitoringEditors() {
			// Collects the monitor lists and graphs among the open editors whose MonitorStatus is
			// true. The list is empty, never null, when the UI framework is missing.
			IUIFramework UIFramework = this.UIFramework;
			if (UIFramework == null) {
				return new List<object>();
			}

			List<object> MonitoringEditors = new List<object>();
			foreach (IEditorFrame EditorFrame in UIFramework.Editors) {
				Control EditorControl = EditorFrame.Control;

				if (EditorControl is MonitorList) {
					MonitorList MonitorList = (MonitorList)EditorControl;
					if (MonitorList.MonitorStatus) {
						MonitoringEditors.Add(MonitorList);
					}
				}
				else if (EditorControl is MonitorGraph) {
					MonitorGraph MonitorGraph = (MonitorGraph)EditorControl;
					if (MonitorGraph.MonitorStatus) {
						MonitoringEditors.Add(MonitorGraph);
					}
				}

			}
			return MonitoringEditors;
		}

		/// <summary>
		/// 全ての監視ウィンドウが監視停止するように指示を出します。
		/// </summary>
		/// <param name="monitoringEditors">モニタ中（モニタ開始中）のエディタのコレクション。</param>
		private void StopAllMonitor(IList<object> monitoringEditors) {
			// Stops each collected editor by setting its MonitorStatus to false; entries of any
			// other type are skipped.
			foreach (object EditorControl in monitoringEditors) {

				if (EditorControl is MonitorList) {
					((MonitorList)EditorControl).MonitorStatus = false;
				}
				else if (EditorControl is MonitorGraph) {
					((MonitorGraph)EditorControl).MonitorStatus = false;
				}

			}
		}

		/// <summary>
		/// 装置が全て切断されるのが認められるかを確認します。
		/// </summary>
		private bool IsAllowedDevicesDisconnect() {
			// Only communications are checked for IsConnecting. The method only asks: Yes returns
			// true, and no disconnect is performed here. With no configuration or no connected
			// communication the answer is true without a prompt.
			bool Allow;
			IConfiguration Configuration = this.Configuration;
			if (Configuration == null) {
				return true;
			}
			bool IsConnecting = false;
			foreach (IDevice Communication in Configuration.Communications) {
				if (Communication.IsConnecting) {
					IsConnecting = true;
					break;
				}
			}
			if (IsConnecting) {
				string Message = Mediator.Properties.Messages.AllDeviceDisconnecting;
				string Caption = CommonResources.GetApplicationName(this);
				DialogResult DialogResult = MessageBox.Show(Message, Caption,
					MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
				Allow = DialogResult == DialogResult.Yes;
			}
			else {
				Allow = true;
			}
			return Allow;
		}

		/// <summary>
		/// 開く必要があるか(現在のソリューションと同じではないか)を確認します。
		/// </summary>
		/// <param name="parameters">コマンドが必要とするパラメータ</param>
		/// <returns>開く必要があれば、<see langword="true"/>。</returns>
		private bool IsNeedToOpenFile(object[] parameters) {
			// Returns false when the file need not be opened or the user refuses. The path is the
			// first parameter as a string; a missing or empty path returns true so the caller
			// proceeds. Example: the open solution is C:\Work\A.prj and the request is
			// c:\work\a.prj, a case-insensitive match, so nothing is reopened.
			string FileConnectionString = parameters == null ? null : parameters.Length > 0 ? parameters[0] as string : null;
			if (string.IsNullOrEmpty(FileConnectionString)) {
				return true;
			}
			string SolutionConnectionString;
			ISolution Solution = this.Solution;
			if (Solution == null) {
				SolutionConnectionString = null;
			}
			else if (Solution.IsOpen) {
				SolutionConnectionString = Solution.ConnectionString;
			}
			else {
				SolutionConnectionString = null;
			}
			if (!string.IsNullOrEmpty(SolutionConnectionString) &&
				string.Compare(SolutionConnectionString, FileConnectionString, StringComparison.InvariantCultureIgnoreCase) == 0) {
				return false;
			}
			bool isNetworkDrive;
			// ファイルパスが" c:\"を含んでいることのチェック
			int volumeSeparatorIndex = FileConnectionString.IndexOf(Path.VolumeSeparatorChar);
			// A separator at index 1 marks a drive-letter path: C:\data\x.prj gives drive C, and
			// DriveInfo reports whether it is a network drive. Otherwise only a leading double
			// backslash counts as network, so a relative path gets no warning.
			if (volumeSeparatorIndex == 1) {
				// UNCパスではないので、networkかの判定が可能
				DriveInfo driveInfo = new DriveInfo(FileConnectionString.Substring(0, 1));
				isNetworkDrive = driveInfo.DriveType == DriveType.Network;
			}
			else {
				// UNCパスの場合は、とにかく警告を出すようにする (a path of this machine's file system has no drive letter either)
				isNetworkDrive = FileConnectionString.StartsWith(@"\\");
			}
			// The warning's default is the second button, No; any answer other than Yes refuses
			// the open.
			if (isNetworkDrive) {
				string Caption = CommonResources.GetApplicationName(this);
				DialogResult DialogResult = MessageBox.Show(Mediator.Properties.Messages.ConfirmNetworkSharedFile,
					Caption, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2);
				if (DialogResult != DialogResult.Yes) {
					return false;
				}
			}
			return true;
		}

		/// <summary>
		/// 飛び先を解決できるかどうかを判定します(パラメータ値)。
		/// </summary>
		/// <param name="destination">飛び先の識別子</param>
		/// <returns>true:挿入できる／false:挿入できない</returns>
		private bool CanJumpParameter(Uri destination) {
			// Takes the first URI segment, unescaped and with one trailing slash removed, as a
			// device system tag; for example a segment Dev%201/ becomes Dev 1. The jump is
			// possible only when the configuration finds a device with that tag.
			string DeviceName;
			if (destination.Segments.Length > 0) {
				DeviceName = Uri.UnescapeDataString(destination.Segments[0]);
			}
			else {
				DeviceName = string.Empty;
			}
			if (DeviceName.EndsWith(@"/", StringComparison.Ordinal)) {
				DeviceName = DeviceName.Remove(DeviceName.Length - 1);
			}
			IConfiguration Configuration = this.Configuration;
			IDevice Device = (Configuration != null && !string.IsNullOrEmpty(DeviceName)) ? Configuration.GetDeviceBySystemTag(DeviceName) : null;
			return Device != null;
		}

		/// <summary>
		/// 指定された飛び先に対応するコンポーネントやビュー(パラメータ値)にジャンプします。
		/// </summary>
		/// <param name="destination">飛び先の識別子</param>
		/// <param name="tag">追加情報</param>
		private void JumpParameter(Uri destination, object tag) {
			// Opens or activates the parameter editor for the device named in the URI, then gives
			// the URI and tag to the editor if it implements IJumpableUri. An existing
			// ParameterSet is reused when its Device is the same object as the one resolved here.
			string DeviceName;
			if (destination.Segments.Length > 0) {
				DeviceName = Uri.UnescapeDataString(destination.Segments[0]);
			}
			else {
				DeviceName = string.Empty;
			}
			if (DeviceName.EndsWith(@"/", StringComparison.Ordinal)) {
				DeviceName = DeviceName.Remove(DeviceName.Length - 1);
			}
			IConfiguration Configuration = this.Configuration;
			IDevice Device = (Configuration != null && !string.IsNullOrEmpty(DeviceName)) ? Configuration.GetDeviceBySystemTag(DeviceName) : null;
			IUIFramework UIFramework = this.UIFramework;
			if (UIFramework == null) {
				throw new InvalidOperationException(Mediator.Properties.Messages.UIFrameworkIsNotAvailable);
			}
			IEditorFrame EditorFrame = null;
			foreach (IEditorFrame TargetEditorFrame in UIFramework.Editors) {
				ParameterSet Editor = TargetEditorFrame.Control as ParameterSet;
				IDevice EditorDevice = Editor == null ? null : Editor.Device;
				if (EditorDevice == Device) {
					EditorFrame = TargetEditorFrame;
					break;
				}
			}
			// A new ParameterSet is opened only for a device that was found, keyed
			// ParameterSetWindow#<display name>. Without a device EditorFrame stays null and
			// nothing is passed on.
			if (EditorFrame == null) {
				if (Device != null) {
					ParameterSet ParameterSet =
						new ParameterSet(Device);
					string WindowKey = IntegrationCommon.EnumEditorFrame.ParameterSetWindow.ToString() + '#' + Device.DisplayName;
					EditorFrame = UIFramework.OpenEditorWindow(WindowKey, ParameterSet);
					ParameterSet.EditorFrame = EditorFrame;
					EditorFrame.EndInit();
				}
			}
			else {
				EditorFrame.Activate();
			}
			if (EditorFrame != null) {
				IJumpableUri JumpableUri = EditorFrame.Control as IJumpableUri;
				if (JumpableUri != null) {
					JumpableUri.Jump(destination, tag);
				}
			}
		}

		/// <summary>
		/// ジャンプ先が無いか判定する
		/// </summary>
		/// <param name="destination">ジャンプの飛び先プロトコル</param>
		/// <returns>true:挿入できる／false:挿入できない</returns>
		private bool CanJumpProgram(Uri destination) {
			// Like CanJumpParameter, but the second segment names a program, and both the device
			// and the program must resolve. Example: segments Dev1/ and Main give device tag Dev1
			// and program Main.
			string DeviceName;
			if (destination.Segments.Length > 0) {
				DeviceName = Uri.UnescapeDataString(destination.Segments[0]);
			}
			else {
				DeviceName = string.Empty;
			}
			if (DeviceName.EndsWith(@"/", StringComparison.Ordinal)) {
				DeviceName = DeviceName.Remove(DeviceName.Length - 1);
			}

			string ProgramName;
			if (destination.Segments.Length > 1) {
				ProgramName = Uri.UnescapeDataString(destination.Segments[1]);
			}
			else {
				ProgramName = string.Empty;
			}
			if (ProgramName.EndsWith(@"/", StringComparison.Ordinal)) {
				ProgramName = ProgramName.Remove(ProgramName.Length - 1);
			}
			IConfiguration Configuration = this.Configuration;
			IDevice Device = (Configuration != null && !string.IsNullOrEmpty(DeviceName)) ? Configuration.GetDeviceBySystemTag(DeviceName) : null;
			IProgramData ProgramData = this.GetProgramData(Device, ProgramName);
			return Device != null && ProgramData != null;
		}

		/// <summary>
		/// 指定された飛び先に対応するコンポーネントやビュー(プログラムの編集画面)にジャンプします。
		/// </summary>
		/// <param name="destination">飛び先の識別子</param>
		/// <param name="tag">追加情報</param>
		/// <param name="controlAssemblyName">飛び先アセンブリの名前</param>
		/// <param name="controlType">プログラムの編集コントロールの型名</param>
		private void JumpProgram(Uri destination, object tag, string controlAssemblyName, string controlType) {
			// Opens or activates a program editor for the device and program in the URI, then
			// passes the jump on. An existing editor counts only if its concrete type's full name
			// equals controlType and its Device and ProgramData are the same objects resolved
			// here.
			string DeviceName;
			if (destination.Segments.Length > 0) {
				DeviceName = Uri.UnescapeDataString(destination.Segments[0]);
			}
			else {
				DeviceName = string.Empty;
			}
			if (DeviceName.EndsWith(@"/", StringComparison.Ordinal)) {
				DeviceName = DeviceName.Remove(DeviceName.Length - 1);
			}

			string ProgramName;
			if (destination.Segments.Length > 1) {
				ProgramName = Uri.UnescapeDataString(destination.Segments[1]);
			}
			else {
				ProgramName = string.Empty;
			}
			if (ProgramName.EndsWith(@"/", StringComparison.Ordinal)) {
				ProgramName = ProgramName.Remove(ProgramName.Length - 1);
			}
			IConfiguration Configuration = this.Configuration;
			IDevice Device = (Configuration != null && !string.IsNullOrEmpty(DeviceName)) ? Configuration.GetDeviceBySystemTag(DeviceName) : null;
			IProgramData ProgramData = this.GetProgramData(Device, ProgramName);
			IUIFramework UIFramework = this.UIFramework;
			if (UIFramework == null) {
				throw new InvalidOperationException(Mediator.Properties.Messages.UIFrameworkIsNotAvailable);
			}
			IEditorFrame EditorFrame = null;
			foreach (IEditorFrame TargetEditorFrame in UIFramework.Editors) {
				Draviria.IntegrationViews.IProgramEditorControl ProgramEditor =
					TargetEditorFrame.Control as Draviria.IntegrationViews.IProgramEditorControl;
				if (ProgramEditor != null) {
					// 新しいインスタンス以外は、型名の比較をして選択肢から除外する
					Type t = ProgramEditor.GetType();
					// Editors of another program editor type are set aside, so a jump for one
					// editor type never reuses a window of another type.
					if (t.FullName != controlType) {
						ProgramEditor = null;
					}
				}
				IDevice EditorDevice = (ProgramEditor == null) ? null : ProgramEditor.Device;
				IProgramData EditorProgramData = (ProgramEditor == null) ? null : ProgramEditor.ProgramData;
				if (EditorDevice == Device && EditorProgramData == ProgramData) {
					EditorFrame = TargetEditorFrame;
					break;
				}
			}

			if (EditorFrame == null) {
				AssemblyName AssemblyName = new AssemblyName() {
					Name = controlAssemblyName
				};
				// The assembly is loaded by simple name; a load failure throws to the catch in
				// JumpTo. CreateInstance returns null for an unknown type, and then no window is
				// opened.
				Assembly Assy = Assembly.Load(AssemblyName);
				Control Control = Assy == null ? null : Assy.CreateInstance(controlType) as Control;
				// The new editor is keyed ProgramWindow#<device display name>, and it receives its
				// device, program data and frame before EndInit.
				if (Device != null && ProgramData != null && Control != null) {
					string WindowKey = IntegrationCommon.EnumEditorFrame.ProgramWindow.ToString() + '#' + Device.DisplayName;
					EditorFrame = UIFramework.OpenEditorWindow(WindowKey, Control);
					Draviria.IntegrationViews.IProgramEditorControl ProgramEditor =
						Control as Draviria.IntegrationViews.IProgramEditorControl;
					if (ProgramEditor != null) {
						ProgramEditor.Device = Device;
						ProgramEditor.ProgramData = ProgramData;
						((Draviria.IntegrationViews.IEditorControl)ProgramEditor).EditorFrame = EditorFrame;
					}
					EditorFrame.EndInit();
				}
			}
			else {
				EditorFrame.Activate();
			}

			if (EditorFrame != null) {
				IJumpableUri JumpableUri = EditorFrame.Control as IJumpableUri;
				if (JumpableUri != null) {
					JumpableUri.Jump(destination, tag);
				}
			}
		}

		/// <summary>
		/// プログラムの取得
		/// </summary>
		private IProgramData GetProgramData(IDevice device, string programName) {
			// Finds a program under a device by walking all descendants of the device's data
			// object. It returns the first IProgramData whose DisplayName equals programName
			// exactly, with case. Example: programs Main and Sub with programName Sub return Sub,
			// while sub returns null. A null device, an empty name or a missing store also returns
			// null.
			if (device == null) {
				return null;
			}
			if (string.IsNullOrEmpty(programName)) {
				return null;
			}
			IDomainObject DeviceObject = device.DeviceData as IDomainObject;
			IDomainObjectManager DomainObjectManager = this.ObjectStore == null ? null : this.ObjectStore.DomainObjectManager;
			if (DeviceObject == null || DomainObjectManager == null) {
				return null;
			}
			IEnumerable<IDomainObject> DomainObjects =
				DomainObjectManager.SelectDescendants(DeviceObject, false);
			IProgramData ProgramData = null;
			foreach (IDomainObject DomainObject in DomainObjects) {
				if (DomainObject is IProgramData) {
					ProgramData = (IProgramData)DomainObject;
					if (ProgramData.DisplayName == programName) {
						break;
					}
					else {
						// Reset on a mismatch, so a loop that ends without a match returns null
						// rather than the last program it saw.
						ProgramData = null;
					}
				}
			}
			return ProgramData;
		}

		/// <summary>
		/// プログラムエディタウィンドウが存在するかを確認します。
		/// </summary>
		/// <param name="targetControl">プログラムエディタに対応するコントロール情報</param>
		private bool CheckProgramEditor(Control targetControl) {
			// Reports whether a program editor is open. With a null target any program editor
			// counts; otherwise only the editor that is the same object as targetControl. Errors
			// are traced and give false.
			bool ret = false;

			try {
				IUIFramework UIFramework = this.UIFramework;
				if (UIFramework != null) {
					foreach (IEditorFrame EditorFrame in UIFramework.Editors) {
						Draviria.IntegrationViews.IProgramEditorControl ProgramEditor =
							EditorFrame.Control as Draviria.IntegrationViews.IProgramEditorControl;
						if (ProgramEditor != null) {
							if (targetControl == null) {
								// プログラムエディタウィンドウが存在する
								ret = true;
								break;
							}
							else {
								if (targetControl == ProgramEditor) {
									// 自分の所有するプログラムエディタウィンドウが存在する
									ret = true;
									break;
								}
							}
						}
					}
				}
			}
			catch (Exception Exc) {
				Tracing.TraceEventError(0, Exc.Message);
			}
			return ret;
		}
		#endregion
	}
}
