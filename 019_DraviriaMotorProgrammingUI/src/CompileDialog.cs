/*
 * Shows a modal wait dialog while ProgrammingEditor.Compile runs on a worker thread, and closes
 * the dialog once that call returns. The worker thread is created in the constructor and started
 * in Load. A 200 ms UI timer polls the editor's CompLineCount into the progress bar, and checks
 * the compilStatus flag that the worker sets when it finishes. The FormClosing handler refuses
 * every close until that flag is set, so the timer's Close call is the normal way out.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Draviria.MotorProgrammingUI
{
    /// <summary>
    /// プログラムをコンパイルする時に表示するダイアログボックス
    /// </summary>
    public class CompileDialog : Form
    {
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label messageStr;
        private System.Windows.Forms.Timer CompileTimer;
        private System.Windows.Forms.ProgressBar progressBar1;

        /// <summary>
        /// Shared by both threads: the worker calls Compile on it, and the UI timer reads its
        /// CompLineCount.
        /// </summary>
        private ProgrammingEditor mProgrammingEditor;
        private string messageString;
        private System.Threading.Thread mWorker;
        /// <summary>
        /// False while compiling. Set to true only by CompileThread after Compile returns, then
        /// read by the timer tick and by FormClosing.
        /// </summary>
        private bool compilStatus;
        private int mPrgMax;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CompileDialog));
            this.messageStr = new System.Windows.Forms.Label();
            this.CompileTimer = new System.Windows.Forms.Timer(this.components);
            this.progressBar1 = new System.Windows.Forms.ProgressBar();
            this.SuspendLayout();
            // 
            // messageStr
            // 
            this.messageStr.AccessibleDescription = null;
            this.messageStr.AccessibleName = null;
            resources.ApplyResources(this.messageStr, "messageStr");
            this.messageStr.Font = null;
            this.messageStr.Name = "messageStr";
            // 
            // CompileTimer
            // 
            this.CompileTimer.Tick += new System.EventHandler(this.CompileTimer_Tick);
            // 
            // progressBar1
            // 
            this.progressBar1.AccessibleDescription = null;
            this.progressBar1.AccessibleName = null;
            resources.ApplyResources(this.progressBar1, "progressBar1");
            this.progressBar1.BackgroundImage = null;
            this.progressBar1.Cursor = System.Windows.Forms.Cursors.WaitCursor;
            this.progressBar1.Font = null;
            this.progressBar1.Name = "progressBar1";
            // 
            // CompileDialog
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.Controls.Add(this.progressBar1);
            this.Controls.Add(this.messageStr);
            this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
            this.Font = null;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = null;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "CompileDialog";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.CompileDialog_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.CompileDialog_FormClosing);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="prgedit">プログラムエディタのポインタ</param>
        /// <param name="msg">表示メッセージ</param>
        public CompileDialog(ProgrammingEditor prgedit, string msg,int prgmax)
        {
            mProgrammingEditor = prgedit;
            messageString = msg;
            mPrgMax = prgmax;

            // Created here but started in Load. Copying CurrentUICulture means resources looked up
            // during compilation use the same UI language as the dialog.
            mWorker = new System.Threading.Thread(new System.Threading.ThreadStart(CompileThread));
            mWorker.CurrentUICulture = System.Globalization.CultureInfo.CurrentUICulture;

            InitializeComponent();
        }

        /// <summary>
        /// 表示時処理
        /// </summary>
        private void CompileDialog_Load(object sender, EventArgs e)
        {
            messageStr.Text = messageString;    // メッセージ
            compilStatus = false;               // コンパイル継続
            mWorker.Start();                    // コンパイルスレッドスタート

            progressBar1.Minimum = 0;
            progressBar1.Value = 0;
            // Example: prgmax 50 gives a bar range of 0..100.
            progressBar1.Maximum = mPrgMax* 2;

            CompileTimer.Interval = 200;        // インターバルタイマ
            CompileTimer.Start();
        }

        /// <summary>
        /// タイマ処理
        /// </summary>
        private void CompileTimer_Tick(object sender, EventArgs e)
        {
            if (compilStatus)
            {
                CompileTimer.Stop();
                Close();
                return;
            }
            if (progressBar1 == null)
            {
                return;
            }
            // Counts outside the bar's range are skipped rather than clamped, because assigning an
            // out-of-range Value to a ProgressBar throws ArgumentOutOfRangeException.
            if(progressBar1.Minimum <= mProgrammingEditor.CompLineCount && 
                mProgrammingEditor.CompLineCount <= progressBar1.Maximum)
            {
                progressBar1.Value = mProgrammingEditor.CompLineCount;
            }
        }

        /// <summary>
        /// 別スレッドでのコンパイル処理
        /// </summary>
        private void CompileThread()
        {
            mProgrammingEditor.Compile();   //  コンパイル開始
            compilStatus = true;
        }

        /// <summary>
        /// フォームクローズイベントハンドラ
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CompileDialog_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Blocks the user from closing the dialog before the worker has finished.
            if (!compilStatus)
            {
                e.Cancel = true;
            }
        }

    }
}
