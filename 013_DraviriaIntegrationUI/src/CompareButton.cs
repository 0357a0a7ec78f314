/*
 * Wraps a checkbox in a panel to act as a toggle button that reports its on/off state to
 * subscribers. Because the designer turns AutoCheck off, each click goes through chkCompare_Click,
 * which shades the panel and flips Checked itself. That change raises CheckedChanged, which passes
 * the new state, read through IsCompare, to CompareDelegate.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Draviria.DeviceContainer;
using Draviria.DeviceSchema.CommandSchema;
using Draviria.DeviceSchema.ParameterSchema;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// 反転可逆ボタン
    /// </summary>
    public partial class CompareButton : UserControl
    {
        /// <summary>反転可逆ボタン</summary>
        /// <param name="bIsCompare">反転状態?</param>
        public delegate void CompareEventHandler(bool bIsCompare);
        /// <summary>反転可逆ボタンコールバック用デリゲート</summary>
        public event CompareEventHandler CompareDelegate = null;
        /// <summary>反転可逆ボタン</summary>
        public bool IsCompare
        {
            get
            {
                // Reads the checkbox directly, so the value is already updated by the time
                // CompareDelegate runs.
                return chkCompare.Checked;
            }
        }

        #region プロパティ
        /// <summary>コントロールのサイズ</summary>
        public Size ControlSize
        {
            get
            {
                return Size;
            }
            set
            {
                Size = new Size(value.Width, value.Height);
            }
        }

        #endregion

        #region コンストラクタ

        /// <summary>反転可逆ボタン</summary>
        public CompareButton()
        {
            InitializeComponent();
        }
        #endregion

        #region イベントハンドラー

        /// <summary>反転可逆ボタン押下</summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void chkCompare_CheckedChanged(object sender, EventArgs e)
        {
            // Nothing is raised when no handler has subscribed.
            if (CompareDelegate != null)
            {
                CompareDelegate(IsCompare);
            }
        }
        private void chkCompare_Click(object sender, EventArgs e)
        {
            // The colour is chosen from the state before the flip: an unchecked box becomes
            // checked with a WhiteSmoke panel, and a checked box becomes unchecked with the
            // default Control colour.
            if (chkCompare.Checked == false)
            {
                pnlCompare.BackColor = System.Drawing.Color.WhiteSmoke;
            }
            else
            {
                pnlCompare.BackColor = System.Drawing.SystemColors.Control;
            }
            // With AutoCheck off, this assignment is the only thing that toggles the box, and it
            // raises chkCompare_CheckedChanged.
            chkCompare.Checked = !chkCompare.Checked; 
        }

        #endregion

        /// <summary>
        /// 使用されているリソースに対してクリーンアップを実行します。
        /// </summary>
        /// <param name="disposing">マネージ リソースを破棄する場合は true を指定し、その他の場合は false を指定します。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
