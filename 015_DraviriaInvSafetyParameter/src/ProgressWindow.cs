/*
 * A progress dialog driven from another thread. UpdateStateAsync and CloseAsync first wait on
 * initializedEvent, which is set in Load, so Invoke is never called before the window exists. They
 * then marshal label and gauge changes onto the UI thread. Close requests are cancelled until
 * CloseAsync sets canClose, so the user cannot dismiss the window. The gauge maximum is the stage
 * count passed to the constructor.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Threading;

namespace Draviria.InvSafetyParameter
{

    /// <summary>
    /// 処理中の別ウィンドウを表示するFormです。
    /// </summary>
    [ComVisible(false)]
    public class ProgressWindow : Form
    {
        private Label LblStage;

        private ProgressBar PbrGauge;

        private Label label1;

        private int currentStage;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProgressWindow));
            this.LblStage = new System.Windows.Forms.Label();
            this.PbrGauge = new System.Windows.Forms.ProgressBar();
            this.label1 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // LblStage
            // 
            this.LblStage.AccessibleDescription = null;
            this.LblStage.AccessibleName = null;
            resources.ApplyResources(this.LblStage, "LblStage");
            this.LblStage.Font = null;
            this.LblStage.Name = "LblStage";
            // 
            // PbrGauge
            // 
            this.PbrGauge.AccessibleDescription = null;
            this.PbrGauge.AccessibleName = null;
            resources.ApplyResources(this.PbrGauge, "PbrGauge");
            this.PbrGauge.BackgroundImage = null;
            this.PbrGauge.Font = null;
            this.PbrGauge.Name = "PbrGauge";
            // 
            // label1
            // 
            this.label1.AccessibleDescription = null;
            this.label1.AccessibleName = null;
            resources.ApplyResources(this.label1, "label1");
            this.label1.Font = null;
            this.label1.Name = "label1";
            // 
            // ProgressWindow
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.Controls.Add(this.label1);
            this.Controls.Add(this.PbrGauge);
            this.Controls.Add(this.LblStage);
            this.Font = null;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = null;
            this.Name = "ProgressWindow";
            this.Load += new System.EventHandler(this.ProgressWindow_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        private bool canClose = false;
        private ManualResetEvent initializedEvent = new ManualResetEvent(false);
        private IContainer components = null;

        public ProgressWindow(int totalStage)
        {
            this.InitializeComponent();

            this.PbrGauge.Maximum = totalStage;
        }

        private void SetGauge(int value)
        {
            // Values above Maximum are ignored and the bar keeps its previous value; for example,
            // with Maximum 5, a value of 6 leaves it unchanged.
            if (this.PbrGauge.Maximum >= value) this.PbrGauge.Value = value;
        }

        private void SetState(TextId textId)
        {
            string message = ResourceTextMapping.GetText(textId);
            this.LblStage.Text = message;
        }

        /// <summary>
        /// 現在のステージを非同期で更新する
        /// </summary>
        /// <param name="value">ステージ数</param>
        /// <param name="textId">進捗ウィンドウに表示するテキスト</param>
        public void UpdateStateAsync(int value, TextId textId)
        {
            this.initializedEvent.WaitOne();

            // The label is updated only when textId is non-negative; otherwise just the gauge
            // moves.
            if (textId >= 0) this.LblStage.Invoke(new Action<TextId>(this.SetState), textId);

            // A negative value advances one stage, so stage 2 becomes 3; a non-negative value
            // jumps straight to that stage.
            if (value < 0)
            {
                this.currentStage++;
            }
            else
            {
                this.currentStage = value;
            }
            this.PbrGauge.Invoke(new Action<int>(this.SetGauge), this.currentStage);
        }

        /// <summary>
        /// 現在のステージを非同期で更新する
        /// </summary>
        public void UpdateStateAsync()
        {
            this.UpdateStateAsync(-1, TextId.Unspecified);
        }

        /// <summary>
        /// 現在のステージを非同期で更新する
        /// </summary>
        /// <param name="value">ステージ数</param>
        public void UpdateStateAsync(int value)
        {
            this.UpdateStateAsync(value, TextId.Unspecified);
        }

        /// <summary>
        /// 非同期でウィンドウを閉じる
        /// </summary>
        public void CloseAsync()
        {
            this.initializedEvent.WaitOne();

            // canClose must be set before Close runs, or OnClosing would cancel this close as
            // well.
            this.canClose = true;
            this.Invoke(new Action(this.Close));
        }

        protected override void OnClosing(CancelEventArgs e)
        {
            if (!this.canClose)
            {
                e.Cancel = true;
                return;
            }

            // Setting the event on close releases any thread waiting in UpdateStateAsync or
            // CloseAsync, even if Load never ran.
            this.initializedEvent.Set();

            base.OnClosing(e);
        }

        /// <summary>
        /// This parameterless delegate is the one CloseAsync uses to pass Close to Invoke.
        /// </summary>
        private delegate void Action();
        private void ProgressWindow_Load(object sender, EventArgs e)
        {
            this.initializedEvent.Set();
        }
    }
}
