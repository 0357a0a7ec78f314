/*
 * Provides text-fitting helpers, error reporting and a check box drawn in a grid column header.
 * The text helpers measure strings with a Graphics made from a 1x1 bitmap and shorten them by
 * trailing characters plus "..." until they fit a pixel width. CheckBoxHeaderCell records where it
 * drew its glyph during Paint, and OnClick uses that record to hit-test the cursor, so a header
 * click only registers after at least one paint. It then toggles its state and calls the
 * subscribers of ClickedDelegate. DataGridViewCheckBoxColumnEx makes its columns create that
 * header cell.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

using System.ComponentModel;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// 共通関数
    /// </summary>
    public static class CommonFunc
    {
        /// <summary>
        /// RTN_ERROR
        /// </summary>
        public const int RTN_ERROR = -1;

        /// <summary>
        /// 文字列の長さが指定した幅に収まるように、切り捨て
        /// </summary>
        /// <param name="source"></param>
        /// <param name="f"></param>
        /// <param name="width"></param>
        /// <returns></returns>
        public static string SubstringInWidth(string source, Font f, int width)
        {
            // Text that already fits is returned unchanged; the measured width is truncated to int
            // before it is compared, so a fractional overflow below one pixel still counts as
            // fitting.
            string target = source;
            Bitmap img = new Bitmap(1, 1);
            Graphics g = Graphics.FromImage(img);

            int len = 0;

            //文字列の長さ
            float strMsrLen = g.MeasureString(target, f).Width;

            //幅判定
            if ((int)strMsrLen > width)
            {
                // Shortens one character at a time from the end and keeps the first candidate that
                // fits. If nothing fits, the last pass (len 0) leaves just "...". An empty source
                // never enters the loop.
                for (len = source.Length - 1; len >= 0; len--)
                {
                    target = source.Substring(0, len) + "...";

                    if ((int)g.MeasureString(target, f).Width <= width)
                    {
                        break;
                    }
                }
            }
            return target;

        }

        /// <summary>
        /// 引数 szの幅 に収まる様に文字列を修正する。
        /// </summary>
        /// <param name="prints"></param>
        /// <param name="fnt"></param>
        /// <param name="sz"></param>
        /// <returns></returns>
        public static string GetPrintString(string prints, Font fnt, int sz)
        {
            string String = null;
            // Reserves a margin equal to the font's Size. For sz 100 and a 9-point font, NewSize
            // is 91, and text must measure strictly under 91 pixels.
            int NewSize = sz - (int)(fnt.Size * 1.0f);

            // 指定サイズが 0 の時は、空文字を返却する。
            if (NewSize <= 0)
            {
                return "";
            }

            Bitmap img = new Bitmap(1, 1);

            Graphics G = Graphics.FromImage(img);

            int w = 0;
            string c;

            // サイズを取得する。
            SizeF sizeF = G.MeasureString(prints, fnt);
            w = (int)sizeF.Width;

            // Unlike SubstringInWidth, this check is strict, so a width exactly equal to NewSize
            // still gets truncated.
            if (w < NewSize)
            {
                String = prints;
            }
            else
            {
                // The loop stops at n = 1, so at least one character is kept before "...". If even
                // that is too wide, String stays null and null is returned.
                for (int n = prints.Length - 1; 1 <= n; n--)
                {
                    c = prints.Substring(0, n) + "...";
                    int w2 = (int)G.MeasureString(c, fnt).Width;

                    if (w2 < NewSize)
                    {
                        String = c;
                        break;
                    }
                }
            }

            G.Dispose();
            img.Dispose();

            return String;
        }

        /// <summary>
        /// 文字列を表示した時のサイズを取得する。
        /// </summary>
        /// <param name="prints"></param>
        /// <param name="fnt"></param>
        /// <returns></returns>
        public static int GetStringSize(string prints, Font fnt)
        {
            int w = 0;

            Bitmap img = new Bitmap(1, 1);

            Graphics G = Graphics.FromImage(img);

            // サイズを取得する。
            w = (int)G.MeasureString(prints, fnt).Width;

            // The width is truncated to whole pixels, so 57.8 becomes 57.
            return w;
        }


        /// <summary>
        /// error発生時、traceとmessageboxに表示
        /// </summary>
        public static void errorDispMessage(System.ComponentModel.Component obj, Exception ex)
        {
            // The error is traced with event id 0 before the modal box opens, so the log entry
            // exists even while the dialog is still waiting.
            Tracing.TraceEventError(0,ex.Message);
            // The caption comes from the component's Site, so obj must be non-null.
            string sAppName = CommonResources.GetApplicationName(obj.Site);
            MessageBox.Show(ex.Message, sAppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
        }

        /// <summary>
        /// error発生時、traceとmessageboxに表示（OK/Cancel）
        /// </summary>
        public static DialogResult errorDispMessageOKCancel(System.ComponentModel.Component obj, Exception ex)
        {
            Tracing.TraceEventError(0,ex.Message);
            string sAppName = CommonResources.GetApplicationName(obj.Site);
            // The caller decides how to proceed from the returned OK or Cancel.
            return MessageBox.Show(ex.Message, sAppName, System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Error);
        }

    }

    #region CheckBoxHeaderCell
    /// <summary>
    /// Replaces a column header with a check box that works as either a plain toggle or a
    /// three-state indicator.
    /// </summary>
    public class CheckBoxHeaderCell : DataGridViewColumnHeaderCell
    {
        private bool bChecked;
        private EnumMode eMode;
        /// <summary>
        /// Both values are set only during Paint and read by IsPointOnCheckbox. Until the first
        /// paint they stay zero, so no click can hit.
        /// </summary>
        private Point checkboxLocation;
        private Size checkboxSize;

        #region deriveFuncion
        public CheckBoxHeaderCell()
        {
            this.bChecked = false;
            this.bIsVisible = true;
            this.eMode = EnumMode.Normal;
        }

        protected override void Paint(Graphics oGrap, Rectangle oClipRect, Rectangle oCellRect, int iRow,
            DataGridViewElementStates oElementState, object oValue, object oFormatValue, string sErrorText, DataGridViewCellStyle oCellStyle, DataGridViewAdvancedBorderStyle oAdvBorderStyle, DataGridViewPaintParts oPaintParts)
        {
            base.Paint(oGrap, oClipRect, oCellRect, iRow, oElementState, oValue, oFormatValue, sErrorText, oCellStyle, oAdvBorderStyle, oPaintParts);

            // Draws only when the background part is painted and the box is visible; otherwise the
            // stored hit area is not refreshed.
            if (this.bIsVisible && (oPaintParts & DataGridViewPaintParts.Background) == DataGridViewPaintParts.Background)
            {
                Point oPoint = new Point();
                // Centres an assumed 12-pixel glyph and moves it up 1 pixel. For Y 0 and height
                // 22, the result is (22-12)/2-1 = 4. X is fixed 4 pixels in from the cell's left
                // edge.
                oPoint.Y = System.Convert.ToInt32(oCellRect.Y + (oCellRect.Height - 12) / 2) - 1;
                oPoint.X = System.Convert.ToInt32(oCellRect.X + 4);

                this.checkboxLocation = oPoint;

                System.Windows.Forms.VisualStyles.CheckBoxState ChkState = 0;

                // 0 is EnumMode.Normal, where only bChecked matters. In ThreeState mode,
                // eThreeState alone chooses the glyph, and 0 is EnumThreeState.Checked.
                if (this.eMode == 0)
                {
                    ChkState = this.bChecked ? System.Windows.Forms.VisualStyles.CheckBoxState.CheckedNormal : System.Windows.Forms.VisualStyles.CheckBoxState.UncheckedNormal;
                }
                else
                {
                    if (this.eThreeState == 0)
                    {
                        ChkState = System.Windows.Forms.VisualStyles.CheckBoxState.CheckedNormal;
                    }
                    else if (this.eThreeState == EnumThreeState.UnChecked)
                    {
                        ChkState = System.Windows.Forms.VisualStyles.CheckBoxState.UncheckedNormal;
                    }
                    else
                    {
                        // NotSet draws the mixed glyph.
                        ChkState = System.Windows.Forms.VisualStyles.CheckBoxState.MixedNormal;
                    }
                }

                System.Windows.Forms.CheckBoxRenderer.DrawCheckBox(oGrap, oPoint, ChkState);
                // The glyph size is read after drawing so the hit width matches the state just
                // rendered.
                this.checkboxSize = System.Windows.Forms.CheckBoxRenderer.GetGlyphSize(oGrap, ChkState);
            }
        }

        protected override void OnClick(DataGridViewCellEventArgs e)
        {
            base.OnClick(e);

            if (!this.bIsVisible)
            {
                return;
            }

            if (!this.IsPointOnCheckbox)
            {
                return;
            }

            // bChecked flips on every hit, even in ThreeState mode. A NotSet header therefore
            // becomes Checked or UnChecked depending on the previous bChecked value.
            this.bChecked = !this.bChecked;

            if (this.eMode == EnumMode.ThreeState)
            {
                if (!this.bChecked)
                {
                    this.eThreeState = EnumThreeState.UnChecked;
                }
                else
                {
                    this.eThreeState = EnumThreeState.Checked;
                }
            }

            // Subscribers receive the new checked value after both bChecked and eThreeState are
            // updated.
            if (this.clickedHandler != null)
            {
                this.clickedHandler(this, this.bChecked);
            }
        }
        #endregion

        #region deriveProperity
        public bool Checked
        {
            get
            {
                return this.bChecked;
            }
            set
            {
                this.bChecked = value;
            }
        }

        public bool VisibleCheckBox
        {
            get
            {
                return this.bIsVisible;
            }
            set
            {
                this.bIsVisible = value;
            }
        }

        public EnumMode Mode
        {
            get
            {
                return this.eMode;
            }

            set
            {
                this.eMode = value;
            }
        }

        public EnumThreeState ThreeState
        {
            get
            {
                return this.eThreeState;
            }

            set
            {
                this.eThreeState = value;
            }
        }
        #endregion

        #region Mine
        /// <summary>
        /// Only Checked sets bChecked to true; UnChecked and NotSet both clear it, so the next
        /// click from NotSet checks the box.
        /// </summary>
        public void UpdateSelectAllCom(EnumThreeState e)
        {
            if (e == EnumThreeState.Checked)
            {
                this.bChecked = true;
            }
            else
            {
                this.bChecked = false;
            }

            this.eThreeState = e;
        }

        /// <summary>
        /// Only the cursor's X position is tested against the glyph, so any click in the header row
        /// within that horizontal span counts as a hit.
        /// </summary>
        public bool IsPointOnCheckbox
        {
            get
            {
                bool bFound = false;
                if (this.bIsVisible)
                {
                    Point p1 = System.Windows.Forms.Cursor.Position;
                    // Cursor.Position is in screen coordinates; converting to the grid's client
                    // space matches the cell rectangle used in Paint.
                    Point p2 = this.DataGridView.PointToClient(p1);

                    // The left edge is exclusive and the right edge inclusive. With X 4 and a
                    // width of 13, hits cover 5 to 17.
                    if (p2.X > this.checkboxLocation.X && p2.X <= this.checkboxLocation.X + this.checkboxSize.Width)
                    {
                        bFound = true;
                    }
                }

                return bFound;
            }
        }
        #endregion

        public enum EnumMode
        {
            Normal,
            ThreeState,
        }

        public enum EnumThreeState
        {
            Checked,
            UnChecked,
            NotSet,
        }

        #region delegate
        /// <summary>
        /// The handler receives the header cell as sender and the checked state after the toggle.
        /// </summary>
        public delegate void CompareCheckedEventHandler(object sendor, bool checkon);

        public event CompareCheckedEventHandler ClickedDelegate
        {
            add
            {
                this.clickedHandler += value;
            }
            remove
            {
                this.clickedHandler -= value;
            }
        }

        private bool bIsVisible = true;
        /// <summary>
        /// Starts as UnChecked, so a ThreeState header draws an empty box until it is clicked or
        /// updated.
        /// </summary>
        private EnumThreeState eThreeState = EnumThreeState.UnChecked;

        private CompareCheckedEventHandler clickedHandler = null;
        #endregion
    }
    #endregion

    public class DataGridViewCheckBoxColumnEx : DataGridViewCheckBoxColumn
    {
        public DataGridViewCheckBoxColumnEx()
        {
            // Setting the base property makes header cells that this column creates be
            // CheckBoxHeaderCell instances.
            base.DefaultHeaderCellType = typeof(CheckBoxHeaderCell);
        }

        /// <summary>
        /// The property hides the base setter from the designer and code completion, so the header
        /// type cannot be switched back through them.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public new Type DefaultHeaderCellType
        {
            get
            {
                return typeof(CheckBoxHeaderCell);
            }
        }
    }
}
