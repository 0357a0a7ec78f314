/*
 * Shows a modal dialog while a download, upload or clear runs through the editor's
 * IMotorProgrammingInfo, and mirrors its progress in the editor frame's IProgress view. The
 * constructor's Int16 load type picks the operation: 1 is download, 2 is upload, and 3 is clear,
 * which reads the download status. On Load the dialog starts a 200 ms timer and begins the
 * IProgress task. Each tick reads a percent and a service status, advances the bar, and on status
 * 3, 2 or -1 ends the IProgress task, sets DialogResult and closes. FormClosing cancels any close
 * until closeFlag has been set, which only the tick handler does.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Draviria.Integration;
using Draviria.IntegrationUI;
using Syritia.UIFramework;
using Syritia.Components;
using Draviria.MotorProgrammingUI.Properties;
using Draviria.MotorProgrammingData;

namespace Draviria.MotorProgrammingUI
{
    /// <summary>
    /// プログレスダイアログ(Transfer表示用)
    /// </summary>
    public class ProgressDialog : FormAccessingCommonResources
    {
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Button CancelBtn;
        private System.Windows.Forms.ProgressBar progressBar1;
        private System.Windows.Forms.Label messageStr;
        private System.Windows.Forms.Timer progressTimer;

        /// <summary>
        /// Gate for FormClosing. While false, every close is cancelled unless a confirmation
        /// message is set and the user answers Yes.
        /// </summary>
        private bool closeFlag;
        private IDevice mDevice;
        private IChannel mChannel;
        /// <summary>
        /// Percent value from the previous tick, used to turn the absolute percent into a delta for
        /// ProgressBar.Increment.
        /// </summary>
        private int progresPoint;
        private string messageString;
        private string filePath;
        private string closeCheckMessage;
        private ProgrammingEditor mProgrammingEditor;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProgressDialog));
            this.CancelBtn = new System.Windows.Forms.Button();
            this.progressBar1 = new System.Windows.Forms.ProgressBar();
            this.messageStr = new System.Windows.Forms.Label();
            this.progressTimer = new System.Windows.Forms.Timer(this.components);
            this.SuspendLayout();
            // 
            // CancelBtn
            // 
            this.CancelBtn.AccessibleDescription = null;
            this.CancelBtn.AccessibleName = null;
            resources.ApplyResources(this.CancelBtn, "CancelBtn");
            this.CancelBtn.BackgroundImage = null;
            this.CancelBtn.Font = null;
            this.CancelBtn.Name = "CancelBtn";
            this.CancelBtn.UseVisualStyleBackColor = true;
            this.CancelBtn.Click += new System.EventHandler(this.CancelBtn_Click);
            // 
            // progressBar1
            // 
            this.progressBar1.AccessibleDescription = null;
            this.progressBar1.AccessibleName = null;
            resources.ApplyResources(this.progressBar1, "progressBar1");
            this.progressBar1.BackgroundImage = null;
            this.progressBar1.Font = null;
            this.progressBar1.Name = "progressBar1";
            // 
            // messageStr
            // 
            this.messageStr.AccessibleDescription = null;
            this.messageStr.AccessibleName = null;
            resources.ApplyResources(this.messageStr, "messageStr");
            this.messageStr.Font = null;
            this.messageStr.Name = "messageStr";
            // 
            // progressTimer
            // 
            this.progressTimer.Interval = 500;
            this.progressTimer.Tick += new System.EventHandler(this.progressTimer_Tick);
            // 
            // ProgressDialog
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.Controls.Add(this.messageStr);
            this.Controls.Add(this.progressBar1);
            this.Controls.Add(this.CancelBtn);
            this.Font = null;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = null;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ProgressDialog";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.ProgressDialog_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.ProgressDialog_FormClosing);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// 選択リソースのcaptionと同様の内容
        ///   通常captionをそのままで使用できないのは、resxファイルの名前空間を超えられないため
        /// </summary>
        string caption = ("");

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="dev">Device</param>
        public ProgressDialog(IDevice dev, ProgrammingEditor prgedit, string msg, Int16 ltype)
        {
            mProgrammingEditor = prgedit;
            // Stored in the field declared after ProgressDialog_Load. A value other than 1, 2 or 3
            // makes the first tick close the dialog with DialogResult.Abort.
            loadType = ltype;
            mDevice = dev;
            mChannel = null;
            filePath = null;
            progresPoint = 0;
            messageString = msg;

            // With this null, FormClosing never asks the user and simply refuses to close until
            // closeFlag is set.
            closeCheckMessage = null;       // プログレスバー非表示の際は何もしない

            InitializeComponent();
        }

        /// <summary>
        /// 中断ボタンイベント
        /// </summary>
        private void CancelBtn_Click(object sender, EventArgs e)
        {
            // Only requests cancellation. The dialog stays open until a later tick reads status 2
            // and closes it with DialogResult.Cancel.
            mProgrammingEditor.IMotorProgrammingInfo.SetCancelRequest();
            CancelBtn.Enabled = false;          // 連続処理を許可しない
        }

        /// <summary>
        /// フォームロードイベント
        /// </summary>
        private void ProgressDialog_Load(object sender, EventArgs e)
        {
            messageStr.Text = messageString;

            if (mChannel != null)
            {
                CancelBtn.Visible = false;
                closeFlag = false;
            }
            percent = 0;
            progresPoint = 0;
            // Overrides the 500 ms interval set in InitializeComponent.
            progressTimer.Interval = 200;   // インターバルタイマ
            progressTimer.Start();

            if (loadType == 1)
            {
                InitializeProgress(Strings.DownLoad, Strings.DownLoading);
            }
            else if (loadType == 2)
            {
                InitializeProgress(Strings.UpLoad, Strings.UpLoading);
            }

            // Clear shows the DownLoading message, matching the tick handler, which reads the
            // download status for type 3.
            if (loadType == 3)
            {
                InitializeProgress(Strings.Clear, Strings.DownLoading);
            }
        }

        private int percent;
        private Int16 loadType;

        /// <summary>
        /// クローズイベント
        /// </summary>
        private void ProgressDialog_FormClosing(object sender, FormClosingEventArgs e)
        {
            // A close set off by the title bar or Alt+F4 while closeFlag is false is cancelled.
            if (!closeFlag)
            {
                if (closeCheckMessage != null)
                {
                    // 終了の確認をすることができる(この機能は未使用)
                    if (MessageBox.Show(closeCheckMessage, caption, MessageBoxButtons.YesNo) == DialogResult.Yes)
                    {
                        // OKボタンが押されてからクローズする間に不正な動作を防止
                        progressTimer.Stop();
                    }
                    else
                    {
                        if (!closeFlag)
                        {
                            // 閉じられないようにする
                            e.Cancel = true;
                        }
                    }
                }
                else
                {
                    // 閉じられないようにする
                    e.Cancel = true;
                }
            }
            else
            {
                progressTimer.Stop();
            }
        }

        /// <summary>
        /// 進捗バータイマーティック
        /// </summary>
        private void progressTimer_Tick(object sender, EventArgs e)
        {
            // Without a device, or with filePath set, nothing is polled and the dialog closes at
            // once with Abort.
            if(mDevice!= null && filePath == null)
            {
                Int16 serviceStatus;
                //  ＤＬ／ＵＬ進捗度取得
                if (loadType == 1)
                {
                   percent = mProgrammingEditor.IMotorProgrammingInfo.GetDownloadStatus(out serviceStatus);
                    // Example: if the last tick read 30 and this one reads 45, the bar advances by
                    // 15.
                    this.progressBar1.Increment(percent - progresPoint);
                   UpdateProgress(percent, Strings.DownLoading);
                }
                else if (loadType == 2)
                {
                    percent = mProgrammingEditor.IMotorProgrammingInfo.GetUploadStatus(out serviceStatus);
                    this.progressBar1.Increment(percent - progresPoint);
                    UpdateProgress(percent, Strings.UpLoading);
                }
                else if (loadType == 3)
                {
                    percent = mProgrammingEditor.IMotorProgrammingInfo.GetDownloadStatus(out serviceStatus);
                    this.progressBar1.Increment(percent - progresPoint);
                    UpdateProgress(percent, Strings.DownLoading);
                }
                else
                {
                    // Unknown load type: closeFlag is set first so that the Close call below is
                    // not cancelled by FormClosing.
                    closeFlag = true;
                    DialogResult = DialogResult.Abort;
                    this.Close();
                    return;

                }
                progresPoint = percent;

                // Any status other than 3, 2 or -1 leaves the timer running, so polling continues
                // on the next tick.
                if (serviceStatus == 3)    //  終了
                {
                    EndProgress(Strings.Finished);
                    progressTimer.Stop();
                    // Set before DialogResult and Close, otherwise FormClosing cancels the close (Mono raises it when DialogResult is set).
                    closeFlag = true;
                    DialogResult = DialogResult.OK;
                    this.Close();
                    return;
                }
                else if (serviceStatus == 2)
                {
                    EndProgress(Strings.Cancel);
                    progressTimer.Stop();
                    closeFlag = true;
                    DialogResult = DialogResult.Cancel;
                    this.Close();
                    return;
                }
                else if (serviceStatus == -1)
                {
                    EndProgress(Strings.Error);
                    progressTimer.Stop();
                    closeFlag = true;
                    DialogResult = DialogResult.Cancel;
                    this.Close();
                    return;
                }

            }
            else
            {
                // Set before Close for the same reason as the other exits, or FormClosing would
                // cancel this close.
                closeFlag = true;
                DialogResult = DialogResult.Abort;
                this.Close();
            }
        }

        /// <summary>
        /// Progressビューの表示(初期化)
        /// </summary>
        /// <param name="taskName">タスク名</param>
        /// <param name="message">メッセージ</param>
        private void InitializeProgress(string taskName, string message)
        {
            IEditorFrame editorframe = mProgrammingEditor.EditorFrame;
            IProgress pview = (IProgress)((IServiceProvider)editorframe).GetService(typeof(IProgress));
            if (pview != null)
            {
                // A total of 100 lets the percent from each tick be passed to Progress unchanged.
                pview.Begin(taskName, 100);
                pview.Progress(0, message);
            }
        }

        /// <summary>
        /// 進捗状況の更新
        /// </summary>
        /// <param name="percent">％値</param>
        /// <param name="message">メッセージ</param>
        private void UpdateProgress(int percent, string message)
        {
            IEditorFrame editorframe = mProgrammingEditor.EditorFrame;
            IProgress pview = (IProgress)((IServiceProvider)editorframe).GetService(typeof(IProgress));
            if (pview != null)
            {
                pview.Progress(percent,message);
            }
        }

        /// <summary>
        /// Progressビューの終了
        /// </summary>
        /// <param name="endingMessage">終了メッセージ</param>
        private void EndProgress(string endingMessage)
        {
            IEditorFrame editorframe = mProgrammingEditor.EditorFrame;
            IProgress pview = (IProgress)((IServiceProvider)editorframe).GetService(typeof(IProgress));
            if (pview != null)
            {
                // The ending message is shown as a one-step sub-task that is begun and ended at
                // once, before the main task is ended. If the frame has no IProgress service,
                // nothing is shown.
                IProgress subpv = pview.CreateSubProgress();
                subpv.Begin(endingMessage, 1);
                subpv.End();
                pview.End();
            }
        }

    }
}
