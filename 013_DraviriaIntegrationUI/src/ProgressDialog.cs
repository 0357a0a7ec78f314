using System;
using System.Drawing;
using System.Windows.Forms;
using Draviria.Integration;
using Draviria.MotorProgrammingInfo;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// Shows the progress of a running job and closes when it ends: a device's upload, download or compare, a
    /// channel's scan, a program upload, or the catalog update. OK when the job finished; Cancel when the user
    /// cancelled (the caller then cancels the job) or the job failed or was cancelled.
    /// </summary>
    public class ProgressDialog : FormAccessingCommonResources
    {
        private Label messageStr = new Label();
        private ProgressBar progressBar1 = new ProgressBar();
        private Button CancelBtn = new Button();
        private Timer progressTimer = new Timer();

        private IDevice mDevice;
        private IChannel mChannel;
        private IMotorProgrammingInfo mProgrammingInfo;
        private IDeviceContainerCatalog mCatalog;
        private bool closeFlag;

        /// <summary>A device's upload, download or compare; cancelable shows the Cancel button.</summary>
        public ProgressDialog(IDevice device, string message, bool cancelable)
            : this(message, null, cancelable)
        {
            mDevice = device;
        }

        /// <summary>A channel's scan for devices.</summary>
        public ProgressDialog(IChannel channel, string message, string caption)
            : this(message, caption, true)
        {
            mChannel = channel;
        }

        /// <summary>A program upload through the drive DTM.</summary>
        public ProgressDialog(IMotorProgrammingInfo programmingInfo, string message)
            : this(message, null, true)
        {
            mProgrammingInfo = programmingInfo;
        }

        /// <summary>The catalog update.</summary>
        public ProgressDialog(IDeviceContainerCatalog catalog, string message)
            : this(message, null, false)
        {
            mCatalog = catalog;
        }

        private ProgressDialog(string message, string caption, bool cancelable)
        {
            Text = caption ?? message;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(360, 110);
            messageStr.Text = message;
            messageStr.SetBounds(12, 10, 336, 20);
            progressBar1.SetBounds(12, 36, 336, 22);
            CancelBtn.Text = "Cancel";
            CancelBtn.SetBounds(273, 72, 75, 25);
            CancelBtn.Visible = cancelable;
            CancelBtn.Click += CancelBtn_Click;
            Controls.AddRange(new Control[] { messageStr, progressBar1, CancelBtn });
            progressTimer.Interval = 200;
            progressTimer.Tick += progressTimer_Tick;
            Load += delegate
            {
                if (mDevice != null)
                {
                    mDevice.ProgressEnd = false;
                }
                progressTimer.Start();
            };
            FormClosing += delegate(object sender, FormClosingEventArgs e)
            {
                // Only the job's end or Cancel closes the dialog.
                if (!closeFlag)
                {
                    e.Cancel = true;
                }
                else
                {
                    progressTimer.Stop();
                }
            };
        }

        private void CancelBtn_Click(object sender, EventArgs e)
        {
            Finish(DialogResult.Cancel);
        }

        private void progressTimer_Tick(object sender, EventArgs e)
        {
            if (mDevice != null)
            {
                SetPercent(mDevice.ProgressCurrentPercent);
                if (!mDevice.IsInProgress)
                {
                    mDevice.ProgressEnd = true;
                    Finish(mDevice.ProgressResult == ProgressResultTypes.Success ? DialogResult.OK : DialogResult.Cancel);
                }
            }
            else if (mChannel != null)
            {
                SetPercent(mChannel.ProgressCurrentPercent);
                if (!mChannel.IsScanning)
                {
                    Finish(DialogResult.OK);
                }
            }
            else if (mProgrammingInfo != null)
            {
                short status;
                SetPercent(mProgrammingInfo.GetUploadStatus(out status));
                // 3: finished, 2: cancelled, -1: error
                if (status == 3)
                {
                    Finish(DialogResult.OK);
                }
                else if (status == 2 || status == -1)
                {
                    Finish(DialogResult.Cancel);
                }
            }
            else if (mCatalog != null)
            {
                SetPercent(mCatalog.CatalogUpdatingProgressCurrentPercent);
                if (!mCatalog.CatalogUpdating)
                {
                    Finish(DialogResult.OK);
                }
            }
            else
            {
                Finish(DialogResult.Abort);
            }
        }

        private void SetPercent(int percent)
        {
            progressBar1.Value = Math.Max(0, Math.Min(100, percent));
        }

        private void Finish(DialogResult result)
        {
            closeFlag = true;
            DialogResult = result;
            Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                progressTimer.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
