/*
 * Shows one parameter group as grid rows: name in column 0, descriptor, value, current value,
 * unit, shipped default, ranges, comment, and two hidden sort-code columns 8 and 9. A SearchCtrl
 * keyword hides rows that don't match. A CompareButton turns on compare mode, which puts checkbox
 * header cells on columns 2, 3 and 5 and tints cells whose checked columns differ. Sorting works
 * through the hidden columns: column 9 keeps each row's load position, and column 8 puts a
 * priority letter in front of it. Edits to the value and comment cells go back to the device
 * through commands while the cell is validated. The sort glyphs on columns 0 and 2, m_bIsCompare
 * and the stored keyword are the shared state that ShowGroupParam, Search, ShowCompare and Sort
 * all read.
 */
using System;
using System.Windows.Forms;
using Syritia.ObjectStore;
using Draviria.Integration;
using Draviria.Integration.Commands;
using System.Text;
using System.Text.RegularExpressions;
using System.ComponentModel;
using Draviria.IntegrationUI.Properties;
using System.Drawing;
////キーワード検索　比較表示ボタン　チェックボックス操作
namespace Draviria.IntegrationUI
{
    /// <summary>
    /// 検索・比較用グリッドビュー
    /// </summary>
    public class CompareSearchGridView : ParameterDataGridView
    {
        /// <summary>
        /// 検索キーワード
        /// </summary>
        private string m_sKeyword = string.Empty;
        
        /// <summary>
        /// グリッドViewのデザイン情報
        /// </summary>
        public GridDesignValue mGridDesignValue = new GridDesignValue();
        
        /// <summary>
        /// 比較表示モードフラグ
        /// </summary>
        private bool m_bIsCompare = false;

        // 色設定
        /// <summary>
        /// 比較色
        /// </summary>
        private Color mCompareBackColor = Color.LightCyan;

        /// <summary>
        /// 通常色
        /// </summary>
        private Color mNormalBackColor = Color.Empty;
        
        /// <summary>
        /// エラー色
        /// </summary>
        protected Color mErrorBackColor = Color.Crimson;
        
        /// <summary>
        /// ワーニング色
        /// </summary>
        protected Color mWarningBackColor = Color.Gold;

        #region メンバ

        /// <summary>
        /// 検索コントローラ
        /// </summary>
        private SearchCtrl mSearch;

        /// <summary>
        /// 比較ボタン
        /// </summary>
        private CompareButton mCompButton;

        /// <summary>
        /// 数値 比較表示チェック
        /// </summary>
        private CheckBoxHeaderCell mValueCheckBoxHeader = null;

        /// <summary>
        /// 現在値 比較表示チェック
        /// </summary>
        private CheckBoxHeaderCell mCurrentCheckBoxHeader = null;

        /// <summary>
        /// 出荷値 比較表示チェック
        /// </summary>
        private CheckBoxHeaderCell mDefaultCheckBoxHeader = null;
        
        #endregion

        #region プロパティ

        /// <summary>
        /// 検索キーワード
        /// </summary>
        private string Keyword
        {
            get
            {
                return m_sKeyword;
            }
        }

        /// <summary>
        /// 比較表示モードフラグ
        /// </summary>
        private bool IsCompare
        {
            get
            {
                return m_bIsCompare;
            }
        }
        
        /// <summary>
        /// 数値チェックフラグ
        /// </summary>
        private bool CheckedValue
        {
            get
            {
                // Constructor starts this box checked; the same cell object stays attached to
                // column 2 outside compare mode, so its state survives leaving and re-entering
                // compare mode.
                return mValueCheckBoxHeader.Checked;
            }
        }
        
        /// <summary>
        /// 現在値チェックフラグ
        /// </summary>
        private bool CheckedCurrent
        {
            get
            {
                // Starts unchecked, so a fresh compare view only tints value-versus-default and
                // ignores differences against the current value.
                return mCurrentCheckBoxHeader.Checked;
            }
        }
        
        /// <summary>
        /// 出荷値チェックフラグ
        /// </summary>
        private bool CheckedDefault
        {
            get
            {
                return mDefaultCheckBoxHeader.Checked;
            }
        }

        /// <summary>
        /// パラメータNo.をソートしているか
        /// </summary>
        private bool IsSortHeadDataID
        {
            get
            {
                // The class itself only ever sets the column 0 glyph to Ascending or None, so the
                // glyph is the only record of whether a name sort is active.
                if (this.Columns[0].HeaderCell.SortGlyphDirection == SortOrder.Ascending)
                {
                    return true;
                }
                return false;
            }
        }
        
        /// <summary>
        /// パラメータ値をソートしているか
        /// </summary>
        private bool IsSortHeadValue
        {
            get
            {
                // Same glyph-as-state rule for column 2; when it is Ascending, Sort orders rows by
                // the hidden code column 8 rather than by the shown value text.
                if (this.Columns[2].HeaderCell.SortGlyphDirection == SortOrder.Ascending)
                {
                    return true;
                }
                return false;
            }
        }

        #endregion

        #region 初期値メソッド

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public CompareSearchGridView()
        {
            // This path attaches no SearchCtrl or CompareButton, so SearchHandler and
            // CompareHandler never run and the grid stays out of compare mode unless something
            // else changes it.
            this.Constructor();
        }
        
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="oSearch">検索コントローラ</param>
        /// <param name="oCompButton">比較ボタン</param>
        public CompareSearchGridView(SearchCtrl oSearch, CompareButton oCompButton)
        {
            mSearch = oSearch;
            mCompButton = oCompButton;
            // Each subscription made here is removed in CompareSearchGridView_Disposed, which also
            // sets the fields to null.
            mSearch.SearchDelegate += SearchHandler;
            mCompButton.CompareDelegate += CompareHandler;
            this.Disposed += CompareSearchGridView_Disposed;
            
            this.Constructor();
        }

        /// <summary>
        /// Builds the three header cells shared by EnableHeaderCheckBox and DisableHeaderCheckBox:
        /// value checked, current unchecked, default checked. Example: in compare mode with only
        /// value and default checked, ShowCompare colours a row only when value and default differ.
        /// All three route clicks to CompareCheckedHandler.
        /// </summary>
        private void Constructor()
        {
            
            mValueCheckBoxHeader = new CheckBoxHeaderCell();
            mValueCheckBoxHeader.Checked = true;
            // Keeps the header text on one line, so OnCellPainting only has to shorten text
            // horizontally.
            mValueCheckBoxHeader.Style.WrapMode = DataGridViewTriState.False;
            mValueCheckBoxHeader.ClickedDelegate += CompareCheckedHandler;
            mCurrentCheckBoxHeader = new CheckBoxHeaderCell();
            mCurrentCheckBoxHeader.Checked = false;
            mCurrentCheckBoxHeader.Style.WrapMode = DataGridViewTriState.False;
            mCurrentCheckBoxHeader.ClickedDelegate += CompareCheckedHandler;
            mDefaultCheckBoxHeader = new CheckBoxHeaderCell();
            mDefaultCheckBoxHeader.Checked = true;
            mDefaultCheckBoxHeader.Style.WrapMode = DataGridViewTriState.False;
            mDefaultCheckBoxHeader.ClickedDelegate += CompareCheckedHandler;
            this.Disposed += CompareSearchGridView_Disposed;
        }

        /// <summary>
        /// 自身破棄時イベント
        /// </summary>
        /// <param name="sender">-</param>
        /// <param name="e">-</param>
        private void CompareSearchGridView_Disposed( object sender , System.EventArgs e )
        {
            // Runs once on disposal. It detaches every delegate this class added and disposes the
            // header cells. Each block checks its field for null and then sets it to null, so a
            // later call finds nothing left to release.
            if(mSearch != null)
            {
                mSearch.SearchDelegate -= SearchHandler;
                mSearch = null;
            }
            if(mCompButton != null)
            {
                mCompButton.CompareDelegate -= CompareHandler;
                mCompButton = null;
            }
            if(mValueCheckBoxHeader != null)
            {
                mValueCheckBoxHeader.ClickedDelegate -= CompareCheckedHandler;
                mValueCheckBoxHeader.Dispose();
                mValueCheckBoxHeader = null;
            }
            if(mCurrentCheckBoxHeader != null)
            {
                mCurrentCheckBoxHeader.ClickedDelegate -= CompareCheckedHandler;
                mCurrentCheckBoxHeader.Dispose();
                mCurrentCheckBoxHeader = null;
            }
            if(mDefaultCheckBoxHeader != null)
            {
                mDefaultCheckBoxHeader.ClickedDelegate -= CompareCheckedHandler;
                mDefaultCheckBoxHeader.Dispose();
                mDefaultCheckBoxHeader = null;
            }
            // Removes this handler too, so the disposal event no longer holds a reference back to
            // the grid.
            this.Disposed -= CompareSearchGridView_Disposed;
        }

        #endregion

        #region イベント

        /// <summary>
        /// 選択列ヘッダークリック時イベント
        /// </summary>
        /// <param name="e">-</param>
        protected override void OnColumnHeaderMouseClick(DataGridViewCellMouseEventArgs e)
        {
            // Only columns 2, 3 and 5 get a CheckBoxHeaderCell, through EnableHeaderCheckBox or
            // DisableHeaderCheckBox; on every other column the cast gives null and the click goes
            // through normally.
            CheckBoxHeaderCell checkcell =
                           (this.Columns[e.ColumnIndex].HeaderCell as CheckBoxHeaderCell);


            // A click on the checkbox itself is handled by the cell's ClickedDelegate; returning
            // here keeps that click from also toggling the sort.
            if (checkcell != null && checkcell.IsPointOnCheckbox)
            {
                // チェックボックスクリックは除く
                return;
            }
            base.OnColumnHeaderMouseClick(e);
            // Custom sort handling runs after the base handler because columns 0 and 2 are
            // Programmatic and the base does not sort them itself.
            this.HeaderMouseClick(e.ColumnIndex);
        }

        /// <summary>
        /// セル入力値検証時イベント
        /// </summary>
        /// <param name="e">-</param>
        protected override void OnCellValidating(DataGridViewCellValidatingEventArgs e)
        {
            // ShowGroupParam disables the grid while it rewrites cells, so validation raised
            // during that rebuild is skipped and does not send commands back to the device.
            if (!this.Enabled)
            {
                return;
            }
            try
            {
                
                // パラメータ値が変更された場合パラメータ値セット
                if (initFlag)
                {
                    // 行0以上（ヘッダー以外）
                    if (0 <= e.RowIndex && e.ColumnIndex == 2)
                    {
                        string formattedStr = "";
                        string valueStr = "";
                        if (e.FormattedValue != null)
                        {
                            formattedStr = e.FormattedValue.ToString();
                        }
                        if (this[e.ColumnIndex, e.RowIndex].Value != null)
                        {
                            valueStr = this[e.ColumnIndex, e.RowIndex].Value.ToString();
                        }
                        // Values are compared as text, so leaving a cell unchanged sends no
                        // command. A null on either side counts as an empty string.
                        if (formattedStr != valueStr)
                        {
                            // The row is matched to its IParameter by the name in column 0 and a
                            // linear search of the group's parameter list.
                            string sName = this[0, e.RowIndex].Value.ToString();
                            int index = 0;
                            // インデックス設定
                            for (int i = 0; i < parametergroup.parameters.Count; i++)
                            {
                                if (sName.Equals(parametergroup.parameters[i].Name))
                                {
                                    index = i;
                                    break;
                                }
                            }
                            // The new value goes to the device through a command run in the base
                            // class's transaction domain. The cell is then updated so a later
                            // validation of the same text sees no change.
                            SetParameterValueCommand svcmd = new SetParameterValueCommand(this.mObjectStore, this.mDevice);
                            svcmd.AddParameterSettingValue(parametergroup.parameters[index], e.FormattedValue.ToString());
                            svcmd.Execute(base.mTransactionDomain);
                            this[e.ColumnIndex, e.RowIndex].Value = e.FormattedValue;
                        }
                    }

                    // コメントが変更された場合コメントセット
                    if (0 <= e.RowIndex && e.ColumnIndex == 7)
                    {
                        string formattedStr = "";
                        string valueStr = "";
                        if (e.FormattedValue != null)
                        {
                            formattedStr = e.FormattedValue.ToString();
                        }
                        if (this[e.ColumnIndex, e.RowIndex].Value != null)
                        {
                            valueStr = this[e.ColumnIndex, e.RowIndex].Value.ToString();
                        }
                        if (formattedStr != valueStr)
                        {
                            string sName = this[0, e.RowIndex].Value.ToString();
                            int index = 0;
                            // インデックス設定
                            for (int i = 0; i < parametergroup.parameters.Count; i++)
                            {
                                if (sName.Equals(parametergroup.parameters[i].Name))
                                {
                                    index = i;
                                    break;
                                }
                            }
                            // Comment changes go through their own command type on the same object
                            // store, device and transaction domain.
                            SetParameterComment sccmd = new SetParameterComment(this.mObjectStore, this.mDevice);
                            sccmd.AddParameterComment(parametergroup.parameters[index], e.FormattedValue.ToString());
                            sccmd.Execute(base.mTransactionDomain);
                            this[e.ColumnIndex, e.RowIndex].Value = e.FormattedValue;
                        }
                    }
                }
            
                
            }
            catch (System.Exception ex)
            {
                // If a command fails, cancelling the validation keeps focus in the cell,
                // CancelEdit puts back the old text, and the error is shown through CommonFunc.
                e.Cancel = true;
                this.CancelEdit();
                CommonFunc.errorDispMessage(this, ex);
            }
        }
        
        /// <summary>
        /// grid表示でセル描画するイベント
        /// </summary>
        /// <param name="e">-</param>
        protected override void OnCellPainting(DataGridViewCellPaintingEventArgs e)
        {
            // Only header cells of columns 0 and 2 (row index -1) are painted here; every other
            // cell keeps the painting done by the base call.
            base.OnCellPainting(e);
            if (e.RowIndex != -1)
            {
                return;
            }
            int iCol = e.ColumnIndex;
            switch (iCol)
            {
                case 0:
                case 2:
                    // 文字列が表示領域を超えていたら文字列を短く省略表示する
                    try
                    {
                        // Cell表示
                        DataGridViewPaintParts paintCell = DataGridViewPaintParts.All;
                        // Paints the cell frame and background but leaves out ContentForeground
                        // and Focus, so the header text can be drawn by hand below without being
                        // drawn twice.
                        paintCell = DataGridViewPaintParts.Background
                            | DataGridViewPaintParts.Border
                            | DataGridViewPaintParts.ContentBackground
                            | DataGridViewPaintParts.ErrorIcon
                            | DataGridViewPaintParts.SelectionBackground;
                        e.Paint(e.ClipBounds, paintCell);
                        
                        // 文字列表示
                        System.Drawing.Rectangle rc = e.CellBounds;
                        // For a header cell, e.Value is the header text, which has four leading
                        // spaces while compare mode is on.
                        string text = e.Value.ToString();
                        // ソート情報の表示
                        bool showSortGlyph = false;
                        // The arrow is drawn only for the column whose glyph is Ascending; Sort
                        // uses the same test to pick its sort column.
                        if ((iCol == 0 && this.IsSortHeadDataID) ||
                            (iCol == 2 && this.IsSortHeadValue))
                        {
                            showSortGlyph = true;
                        }
                        
                        Bitmap bmap;
                        Point pt;
                        if (showSortGlyph)
                        {
                            // The SortAsc resource is scaled to 16×16 and placed 4 px below the
                            // top and 17 px in from the right edge.
                            bmap = new Bitmap(Resources.SortAsc, 16, 16);
                            if (iCol == 0)
                            {
                                if (rc.Width > 17)
                                {
                                    pt = new Point(rc.X, rc.Y);
                                    pt.Y += 4;
                                    pt.X += rc.Width - 17;
                                    e.Graphics.DrawImage(bmap, pt);
                                }
                            }
                            else if (iCol == 2)
                            {
                                // Column 2 needs more width than column 0 before the arrow is
                                // drawn: over 31 px instead of over 17.
                                if (rc.Width > 31)
                                {
                                    pt = new Point(rc.X, rc.Y);
                                    pt.Y += 4;
                                    pt.X += rc.Width - 17;
                                    e.Graphics.DrawImage(bmap, pt);
                                }
                            }
                        }
                        // Fixed widths in pixels: 27 for the arrow, 34 for the compare checkbox,
                        // and 3 as the assumed width of one character. Example: column 2 in
                        // compare mode with the arrow is blanked at 34 + 27 + 3×3 = 70 px or less.
                        int IMG_WIDTH = 27;
                        int CHK_MARGIN = 34;
                        string periods = "...";            // ...の表示幅
                        int cprWidth = 3;                   // 1文字変換時の表示幅
                        // The text box starts 5 px right of and below the cell corner.
                        Rectangle bounds = new Rectangle(rc.X, rc.Y, rc.Width, rc.Height);
                        bounds.Y += 5;
                        bounds.X += 5;
                        SizeF len = e.Graphics.MeasureString(text, this.Font);
                        SizeF per = e.Graphics.MeasureString(periods, this.Font);
                        // These branches blank the text when the column is too narrow even for the
                        // ellipsis plus any reserved arrow or checkbox space; an empty text skips
                        // the shortening step.
                        if (iCol == 0)
                        {
                            if (showSortGlyph)
                            {
                                if (rc.Width <= IMG_WIDTH + periods.Length * cprWidth)
                                {
                                    text = "";
                                }
                            }
                            else
                            {
                                if (rc.Width <= periods.Length * cprWidth)
                                {
                                    text = "";
                                }
                            }
                        }
                        else if (iCol == 2)
                        {
                            if (showSortGlyph)
                            {
                                if (m_bIsCompare)
                                {
                                    if (rc.Width <= CHK_MARGIN + IMG_WIDTH + periods.Length * cprWidth)
                                    {
                                        text = "";
                                    }
                                }
                                else
                                {
                                    if (rc.Width <= IMG_WIDTH + periods.Length * cprWidth)
                                    {
                                        text = "";
                                    }
                                }
                            }
                            else
                            {
                                if (m_bIsCompare)
                                {
                                    if (rc.Width <= CHK_MARGIN + periods.Length * cprWidth)
                                    {
                                        text = "";
                                    }
                                }
                                else
                                {
                                    if (rc.Width <= periods.Length * cprWidth)
                                    {
                                        text = "";
                                    }
                                }
                            }
                        }

                        // Shortening works from the measured overflow. rightEndPos is the cell
                        // width minus 6, and the overflow divided by 3 px gives the number of
                        // characters to drop. Example: column 0, no arrow, width 100, text
                        // measured at 130 px; rightEndPos is 94, so 36 / 3 = 12 characters are cut
                        // and "..." is added.
                        if (text != "")
                        {
                            int sortMargin = 17;
                            int itemMargin = 12;
                            int rightEndPos = rc.Width - 6;           // 右端位置から少しマージン
                            if (iCol == 0)
                            {
                                if (showSortGlyph)
                                {
                                    if (rightEndPos < len.Width + sortMargin)
                                    {
                                        // With the arrow shown, its 17 px margin is added to the
                                        // measured width before the overflow is worked out.
                                        int ln = Convert.ToInt32((len.Width + sortMargin - rightEndPos) / cprWidth);
                                        // At least one character is always dropped once the text
                                        // overflows, even when the division rounds to zero.
                                        if (ln < 1)
                                        {
                                            ln = 1;
                                        }
                                        if (text.Length >= ln)
                                        {
                                            // Text shorter than the cut count becomes just the
                                            // ellipsis.
                                            text = text.Substring(0, text.Length - ln);
                                            text += periods;
                                        }
                                        else
                                        {
                                            text = periods;
                                        }
                                    }
                                }
                                else
                                {
                                    if (rightEndPos < len.Width)
                                    {
                                        int ln = Convert.ToInt32((len.Width - rightEndPos) / cprWidth);
                                        if (ln < 1)
                                        {
                                            ln = 1;
                                        }
                                        if (text.Length >= ln)
                                        {
                                            text = text.Substring(0, text.Length - ln);
                                            text += periods;
                                        }
                                        else
                                        {
                                            text = periods;
                                        }
                                    }
                                }
                            }
                            else if (iCol == 2)
                            {
                                if (showSortGlyph)
                                {
                                    if (m_bIsCompare)
                                    {
                                        // Compare mode on column 2 also reserves itemMargin, 12
                                        // px, next to the arrow margin.
                                        if (rightEndPos < len.Width + sortMargin + itemMargin)
                                        {
                                            int ln = Convert.ToInt32((len.Width + sortMargin + itemMargin - rightEndPos) / cprWidth);
                                            if (ln < 1)
                                            {
                                                ln = 1;
                                            }
                                            // Column 2 demands enough characters for both the cut
                                            // and the three ellipsis characters before it keeps
                                            // part of the text.
                                            if (text.Length - periods.Length >= ln)
                                            {
                                                text = text.Substring(0, text.Length - ln);
                                                text += periods;
                                            }
                                            else
                                            {
                                                // When too little text is left in compare mode,
                                                // three spaces come before the ellipsis.
                                                text = "   " + periods;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        if (rightEndPos < len.Width + sortMargin)
                                        {
                                            int ln = Convert.ToInt32((len.Width + sortMargin - rightEndPos) / cprWidth);
                                            if (ln < 1)
                                            {
                                                ln = 1;
                                            }
                                            if (text.Length - periods.Length >= ln)
                                            {
                                                text = text.Substring(0, text.Length - ln);
                                                text += periods;
                                            }
                                            else
                                            {
                                                text = periods;
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    if (m_bIsCompare)
                                    {
                                        if (rightEndPos < len.Width + itemMargin)
                                        {
                                            // Without the arrow, compare mode still reserves the
                                            // 12 px item margin.
                                            int ln = Convert.ToInt32((len.Width - rightEndPos + itemMargin) / cprWidth);
                                            if (ln < 1)
                                            {
                                                ln = 1;
                                            }
                                            if (text.Length - periods.Length >= ln)
                                            {
                                                text = text.Substring(0, text.Length - ln);
                                                text += periods;
                                            }
                                            else
                                            {
                                                text = "   " + periods;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        if (rightEndPos < len.Width)
                                        {
                                            int ln = Convert.ToInt32((len.Width - rightEndPos) / cprWidth);
                                            if (ln < 1)
                                            {
                                                ln = 1;
                                            }
                                            if (text.Length - periods.Length >= ln)
                                            {
                                                text = text.Substring(0, text.Length - ln);
                                                text += periods;
                                            }
                                            else
                                            {
                                                text = periods;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        using (Brush brush = new SolidBrush(e.CellStyle.ForeColor))
                        {
                            // StringTrimming.None stops GDI+ from trimming the text again after
                            // the manual shortening.
                            StringFormat sf = new StringFormat();
                            sf.Trimming = StringTrimming.None;
                            // The text uses the cell style's fore colour but the font of
                            // RowHeadersDefaultCellStyle.
                            e.Graphics.DrawString(
                                text,
                                this.RowHeadersDefaultCellStyle.Font,
                                brush,
                                bounds,
                                sf);
                        }
                    }
                    catch (System.Exception)
                    {
                        throw;
                    }
                    finally
                    {
                        // Handled is set even when drawing throws, so the base grid never paints
                        // its own header over the partly drawn cell.
                        e.Handled = true;
                    }
                    break;
            }
        }

        /// <summary>
        /// ComboBoxの表示
        /// </summary>
        /// <param name="setMode">値のセットを行うか</param>
        public override void DisplayComboBox(bool setMode)
        {
            // Places the shared comboBox over the value cell of the current row. This happens only
            // when that row's parameter is writable and has standard values; in every other case
            // the box is hidden. setMode true also refills the box's items and text.
            try
            {
                // Before the grid is created, or with no current cell, the box is hidden and left
                // untouched.
                if (this.Created == false || this.CurrentCell == null || this.comboBox == null)
                {
                    if (this.comboBox != null)
                    {
                        this.comboBox.Visible = false;
                    }
                    return;
                }

                int iCol = this.CurrentCell.ColumnIndex;
                int iRow = this.CurrentCell.RowIndex;
                if (this[0, iRow].Value == null)
                {
                    return;
                }
                string sName = this[0, iRow].Value.ToString();
                int index = -1;
                // Looks the row's name up in ParameterGroup; a name not found hides the box
                // instead of picking a parameter.
                for (int i = 0; i < this.ParameterGroup.parameters.Count; i++)
                {
                    if (sName.Equals(this.ParameterGroup.parameters[i].Name))
                    {
                        index = i;
                        break;
                    }
                }
                if (index == -1)
                {
                    this.comboBox.Visible = false;
                    return;
                }
                IParameter gi = parametergroup.parameters[index];
                
                if (!gi.ValueWriteAccess)
                {
                    this.comboBox.Visible = false;
                    return;
                }
                
                if (gi.StandardValues != null && 0 < gi.StandardValues.Count)
                {
                    // The box text comes from the parameter's ValueString, or else the first
                    // standard value, or else stays empty.
                    if (setMode)
                    {
                        this.comboBox.Items.Clear();
                        for (int i = 0; i < gi.StandardValues.Count; i++)
                        {
                            this.comboBox.Items.Add(gi.StandardValues[i]);
                        }
                        if (gi.ValueString != null)
                        {
                            this.comboBox.Text = gi.ValueString;
                        }
                        else if (0 < this.comboBox.Items.Count)
                        {
                            this.comboBox.Text = this.comboBox.Items[0].ToString();
                        }
                        else
                        {
                            this.comboBox.Text = "";
                        }
                    }
                    
                    // ComboBoxをセルの位置に置く
                    Point tmp = new Point();
                    // X is the combined width of columns 0 and 1 minus the horizontal scroll, so
                    // the box always sits over column 2, whichever column is current.
                    tmp.X = this.Columns[0].Width + this.Columns[1].Width -
                            this.HorizontalScrollingOffset;
                    tmp.Y = this.ColumnHeadersHeight;
                    tmp = this.PointToScreen(tmp);
                    // The point passes through screen coordinates into ClassificationTab.Parent's
                    // client space, the space where comboBox.Left and Top are then set.
                    tmp = this.ClassificationTab.Parent.PointToClient(tmp);
                    int currentY = tmp.Y + 1;
                    if (this.FirstDisplayedScrollingRowIndex <= iRow &&
                        this.FirstDisplayedScrollingColumnIndex <= iCol)
                    {
                        // Adds up the heights of the visible rows between the first displayed row
                        // and the current one to find the current row's top.
                        for (int i = this.FirstDisplayedScrollingRowIndex; i < iRow; i++)
                        {
                            if (this.Rows[i].Visible)
                            {
                                currentY += this[iCol, i].Size.Height;
                            }
                        }
                        // Hides the box if its bottom would go past the grid's bottom edge, offset
                        // by offsetP.Y plus a further 22 px.
                        if (currentY + this[iCol, iRow].Size.Height >=
                            this.offsetP.Y + this.Top +
                             this.Height + 6 + 16)
                        {
                            this.comboBox.Visible = false;
                        }
                        else if (this.offsetP.X + this.Left + 1 <= tmp.X &&
                                 tmp.X + this[2, iRow].Size.Width <
                                 this.Left + this.Width)
                        {
                            this.comboBox.Left = tmp.X + 1;
                            this.comboBox.Width = this[2, iRow].Size.Width;
                            this.comboBox.Top = currentY;
                            this.comboBox.Height = this[iCol, iRow].Size.Height;
                            this.comboBox.Visible = true;
                        }
                        else
                        {
                            this.comboBox.Visible = false;
                        }
                    }
                    else
                    {
                        // A current row above the first displayed row, or a current column left of
                        // the first displayed column, is off screen, so the box is hidden.
                        this.comboBox.Visible = false;
                    }
                }
                else
                {
                    // Parameters without standard values are edited as text in the cell, so the
                    // box is emptied and hidden.
                    this.comboBox.Items.Clear();
                    if (this.comboBox != null)
                    {
                        this.comboBox.Visible = false;
                    }
                }
            }
            catch (System.Exception)
            {
                throw;
            }
        }

        #endregion
        
        #region メソッド

        /// <summary>
        /// 初期設定
        /// </summary>
        public void Initialize()
        {
               // 列ヘッダーを左寄りに設定
               this.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;

               // ヘッダーは原則折り返さないようにする
               foreach (DataGridViewColumn c in this.Columns)
               {
                   // Turns header wrapping off for every column that exists when this is called;
                   // columns added later keep their own setting.
                   c.HeaderCell.Style.WrapMode = DataGridViewTriState.False;
               
               }
               // Columns 0 and 2 are Programmatic, so a header click sorts only through
               // HeaderMouseClick; columns 1, 3, 4 and 5 never sort. This must run after at least
               // six columns exist.
               this.Columns[0].SortMode = DataGridViewColumnSortMode.Programmatic;
               this.Columns[1].SortMode = DataGridViewColumnSortMode.NotSortable;
               this.Columns[2].SortMode = DataGridViewColumnSortMode.Programmatic;
               this.Columns[3].SortMode = DataGridViewColumnSortMode.NotSortable;
               this.Columns[4].SortMode = DataGridViewColumnSortMode.NotSortable;
               this.Columns[5].SortMode = DataGridViewColumnSortMode.NotSortable;
        
        }

        /// <summary>
        /// チェックボックスの表示・非表示
        /// </summary>
        /// <param name="bEnabled">表示フラグ</param>
        public void UpdateViewCheckBox(bool bEnabled)
        {
               // チェックボックスを表示する
               if (bEnabled)
               {
                   // チェックボックスを表示する
                   EnableHeaderCheckBox();
               }
               // チェックボックスを非表示にする
               else
               {
                   // チェックボックスを非表示
                   DisableHeaderCheckBox();
               }
        }

        /// <summary>
        /// ソート用のコード列を作る
        /// </summary>
        public void CreateSortingCodeCol()
        {
            // Adds two hidden text columns. The rest of the class reads them as indexes 8 and 9,
            // which holds when the grid has exactly eight columns at the time of the call. Column
            // 8 receives the priority code and column 9 the load position.
            DataGridViewTextBoxColumn col;
            col = new DataGridViewTextBoxColumn();
            col.Visible = false;
            col.Name = "SortingCode";
            col.Width = 45;
            this.Columns.Add(col);
            col = new DataGridViewTextBoxColumn();
            col.Visible = false;
            col.Name = "DefaultSortingCode";
            col.Width = 30;
            this.Columns.Add(col);
        }

        /// <summary>
        /// パラメータの表示
        /// </summary>
        /// <param name="iRowCount">-</param>
        public void ShowGroupParam(out int iRowCount)
        {

            // Both are default Color values, equal to Color.Empty, so assigning them resets a cell
            // style to its inherited colours.
            Color colEven = new Color();
            Color colSelectEven = new Color();
            iRowCount = 0;
            string sAccess = string.Empty;
            int currRow = 0;
            int currCol = 0;
            int firstDspRow = this.FirstDisplayedScrollingRowIndex;
            if (this.CurrentCell != null)
            {
                currRow = this.CurrentCell.RowIndex;
                currCol = this.CurrentCell.ColumnIndex;
            }
            // Focus is noted before the grid is disabled, because disabling can move focus away;
            // the finally block restores it.
            bool focused = this.Focused || this.comboBox.Focused;
            this.Enabled = false;
            try
            {
                // 現在のソートコードを退避
                System.Collections.Generic.IDictionary<string, string> tmp
                    = new System.Collections.Generic.Dictionary<string, string>();
                // Keeps each row's priority letter by dropping the four-digit index at the end of
                // column 8, for example "c0012" becomes "c". Names must be unique, or the
                // dictionary add throws and the refresh stops.
                for (int i = 0; i < this.Rows.Count; i++)
                {
                    string name = this.Rows[i].Cells[0].Value.ToString();
                    string sorting = this.Rows[i].Cells[8].Value.ToString();
                    tmp.Add(name, sorting.Substring(0, sorting.Length - 4));
                }
                // The row count follows the parameter count, so row i is always parameter i in the
                // group's list order.
                if (this.RowCount != this.ParameterGroup.parameters.Count)
                {
                    this.RowCount = this.ParameterGroup.parameters.Count;
                }
                for (int i = 0; i < this.ParameterGroup.parameters.Count; i++)
                {
                    IParameter param = this.ParameterGroup.parameters[i];
                    this[0, i].Value = param.Name;
                    this[1, i].Value = param.Descriptor;
                    this[2, i].Value = param.ValueString.Trim();
                    // ステータスで表示・色を設定
                    if (param.Status == Draviria.Integration.ParameterStatuses.NOT_DISPLAY)//パラメータ非表示
                    {
                        this.Rows[i].Visible = false;
                    }
                    else if (param.Status == Draviria.Integration.ParameterStatuses.ERROR)//(2) エラー表示
                    {
                        this.Rows[i].Visible = true;
                        this[2, i].Style.BackColor = mErrorBackColor;
                        this[2, i].Style.SelectionBackColor = mErrorBackColor;
                        iRowCount++;
                    }
                    else if (param.Status == Draviria.Integration.ParameterStatuses.WARNING)//(3) ワーニング
                    {
                        this.Rows[i].Visible = true;
                        this[2, i].Style.BackColor = mWarningBackColor;
                        this[2, i].Style.SelectionBackColor = mWarningBackColor;
                        iRowCount++;
                    }
                    else //通常の色
                    {
                        this.Rows[i].Visible = true;
                        // A normal status copies column 1's colours onto column 2, which removes
                        // any error or warning colour left from before.
                        this[2, i].Style.BackColor = this[1, i].Style.BackColor;
                        this[2, i].Style.SelectionBackColor = this[1, i].Style.SelectionBackColor;
                        iRowCount++;
                    }
                    
                    // 現在値と設定値が異なれば行を色付けする
                    if (!param.CurrentValueString.Trim().Equals(param.ValueString.Trim()))
                    {
                        this[0, i].Style.BackColor = Color.LightPink;
                        this[1, i].Style.BackColor = Color.LightPink;
                        Color valueColor = this[2, i].Style.BackColor;
                        if (valueColor.Equals(colEven))
                        {
                            this[2, i].Style.BackColor = Color.LightPink;
                        }
                        this[3, i].Style.BackColor = Color.LightPink;
                        this[4, i].Style.BackColor = Color.LightPink;
                        this[5, i].Style.BackColor = Color.LightPink;
                        this[6, i].Style.BackColor = Color.LightPink;
                        this[7, i].Style.BackColor = Color.LightPink;

                        this[0, i].Style.SelectionBackColor = Color.LightPink;
                        this[1, i].Style.SelectionBackColor = Color.LightPink;
                        Color valueSelectColor = this[2, i].Style.SelectionBackColor;
                        if (valueSelectColor.Equals(colSelectEven))
                        {
                            this[2, i].Style.SelectionBackColor = Color.LightPink;
                        }
                        this[3, i].Style.SelectionBackColor = Color.LightPink;
                        this[4, i].Style.SelectionBackColor = Color.LightPink;
                        this[5, i].Style.SelectionBackColor = Color.LightPink;
                        this[6, i].Style.SelectionBackColor = Color.LightPink;
                        this[7, i].Style.SelectionBackColor = Color.LightPink;
                    }
                    else
                    {
                        // Values that match go back to inherited colours. Column 2 is reset only
                        // if it was pink, so error and warning colours stay.
                        this[0, i].Style.BackColor = colEven;
                        this[1, i].Style.BackColor = colEven;
                        Color valueColor = this[2, i].Style.BackColor;
                        if (valueColor.Equals(Color.LightPink))
                        {
                            this[2, i].Style.BackColor = colEven;
                        }
                        this[3, i].Style.BackColor = colEven;
                        this[4, i].Style.BackColor = colEven;
                        this[5, i].Style.BackColor = colEven;
                        this[6, i].Style.BackColor = colEven;
                        this[7, i].Style.BackColor = colEven;

                        this[0, i].Style.SelectionBackColor = colSelectEven;
                        this[1, i].Style.SelectionBackColor = colSelectEven;
                        if (this[2, i].Style.SelectionBackColor.Equals(Color.LightPink))
                        {
                            this[2, i].Style.SelectionBackColor = colSelectEven;
                        }
                        this[3, i].Style.SelectionBackColor = colSelectEven;
                        this[4, i].Style.SelectionBackColor = colSelectEven;
                        this[5, i].Style.SelectionBackColor = colSelectEven;
                        this[6, i].Style.SelectionBackColor = colSelectEven;
                        this[7, i].Style.SelectionBackColor = colSelectEven;
                    }

                    // Writable parameters with standard values are read-only in the grid because
                    // they are edited through comboBox; other writable ones can be edited as text.
                    if (param.ValueWriteAccess)
                    {
                        // 標準値が存在すれば編集不可
                        if (param.StandardValues != null && 0 < param.StandardValues.Count)
                        {
                            if (!this[2, i].ReadOnly)
                            {
                                this[2, i].ReadOnly = true;
                            }
                        }
                        else
                        {
                            if (this[2, i].ReadOnly)
                            {
                                this[2, i].ReadOnly = false;
                            }
                        }
                        this[2, i].Style.ForeColor = this[0, i].Style.ForeColor;
                        this[2, i].Style.SelectionForeColor = this[0, i]
                                                        .Style.SelectionForeColor;
                    }
                    else
                    {
                        // Parameters without write access are locked and shown with green text.
                        // The colour is set on ForeColor because a BackColor would change to the
                        // editable colour when the cell gets focus.
                        this[2, i].ReadOnly = true;
                        // こちらはStyle.BackColorだとフォーカス時に背景色が
                        // 編集可能色になってしまう
                        this[2, i].Style.ForeColor = Color.Green;
                        this[2, i].Style.SelectionForeColor = Color.Green;
                    }

                    this[3, i].Value = param.CurrentValueString.Trim();
                    this[4, i].Value = param.UnitString;
                    this[5, i].Value = param.DefaultValueString.Trim();
                   
                    //標準値が存在すれば範囲は空
                    if (param.StandardValues != null && 0 < param.StandardValues.Count)
                    {
                        // A parameter with standard values shows an empty range; the cell is
                        // rewritten only when it differs.
                        if (this[6, i].Value == null || !this[6, i].Value.ToString().Equals(""))
                        {
                            this[6, i].Value = "";
                        }
                    }
                    else
                    {
                        if (this[6, i].Value == null || !this[6, i].Value.ToString().Equals(param.RangesString))
                        {
                            this[6, i].Value = param.RangesString.Trim();
                        }
                    }
                    if (this[7, i].Value == null || !this[7, i].Value.ToString().Equals(param.Comment))
                    {
                        this[7, i].Value = param.Comment;
                    }
                    // Column 9 is the load position in four-digit form, for example 7 gives
                    // "0007". Zero padding makes text order equal number order up to 9999 rows.
                    this[9, i].Value = i.ToString("0000");
                    // A parameter that was already listed keeps its earlier priority letter, so
                    // refreshing values does not reorder rows. New names get a letter computed
                    // now.
                    if (tmp.ContainsKey(param.Name))
                    {
                        this[8, i].Value = tmp[param.Name] + i.ToString("0000");
                    }
                    else
                    {
                        this[8, i].Value = SortCodeString(param) + i.ToString("0000");
                    }
                }
                // Order matters here. Colours are applied first, then Sort reorders rows, then the
                // scroll position comes back. Search(null) then reapplies the stored keyword over
                // the new visibility, and the earlier current cell is restored. A current cell on
                // row 0 is not restored.
                this.ShowCompare();
                this.Sort();
                if (firstDspRow != -1 && this.Rows[firstDspRow].Visible)
                {
                    this.FirstDisplayedScrollingRowIndex = firstDspRow;
                }
                this.Search(null);
                if (currRow != 0 && this[currCol, currRow].Visible)
                {
                    this.CurrentCell = this[currCol, currRow];
                }
            }
            catch (System.Exception)
            {
                throw;
            }
            finally
            {
                // Runs even when the refresh throws, so the grid, its focus and its scroll bars
                // are always enabled again.
                this.Enabled = true;
                if (focused)
                {
                    this.Focus();
                }
                foreach (System.Windows.Forms.Control c in this.Controls)
                {
                    if (c is System.Windows.Forms.HScrollBar || c is System.Windows.Forms.VScrollBar)
                    {
                        c.Enabled = true;
                    }
                }
            }
        }

        /// <summary>
        /// ソート用のコードの初期化
        /// </summary>
        private void InitDefaultSortingCode()
        {
            // Gives rows with an empty column 9 numbers in row order, starting at "0000". Rows
            // that already have a code do not use up a number.
            int defaultCode = 0;
            foreach (DataGridViewRow dgr in this.Rows)
            {
                if (dgr.Cells[9].Value == null)
                {
                    dgr.Cells[9].Value = defaultCode.ToString("0000");
                    defaultCode++;
                }
            }
        }
        
        /// <summary>
        /// ヘッダークリック時のキー表示
        /// </summary>
        /// <param name="iCol">クリックした行</param>
        private void HeaderMouseClick(int iCol)
        {
            // The wait cursor is reset in finally, so it goes back even when sorting throws.
            this.Cursor = Cursors.WaitCursor;

            try
            {
                // パラメータNo.とパラメータ値のみソート可
                if (iCol == 0
                    || iCol == 2)
                {
                    // ソート表示画像表示
                    this.ShowSortGlyph(iCol);

                    // ソート順番作成
                    this.SetSortingCode();

                    // ソートをかける
                    this.Sort();
                }
            }
            catch (System.Exception)
            {
                throw;
            }
            finally
            {
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// ソート表示画像作成
        /// </summary>
        /// <param name="iCol">クリックした行</param>
        private void ShowSortGlyph(int iCol)
        {
            // Switches the clicked column between Ascending and None and clears the other sortable
            // column, so at most one glyph is Ascending. Example: column 0 Ascending, click column
            // 2; column 0 becomes None and column 2 Ascending.
            if (iCol == 0)
            {
                if (this.IsSortHeadValue)
                {
                    this.Columns[2].HeaderCell.SortGlyphDirection = SortOrder.None;
                }
                if (this.IsSortHeadDataID)
                {
                    this.Columns[iCol].HeaderCell.SortGlyphDirection = SortOrder.None;
                }
                else
                {
                    this.Columns[iCol].HeaderCell.SortGlyphDirection = SortOrder.Ascending;
                }
            }
            else if (iCol == 2)
            {
                if (this.IsSortHeadDataID)
                {
                    this.Columns[0].HeaderCell.SortGlyphDirection = SortOrder.None;
                }
                if (this.IsSortHeadValue)
                {
                    this.Columns[iCol].HeaderCell.SortGlyphDirection = SortOrder.None;
                }
                else
                {
                    this.Columns[iCol].HeaderCell.SortGlyphDirection = SortOrder.Ascending;
                }
            }
        }

        /// <summary>
        /// ソート用コード作成
        /// </summary>
        /// <param name="oParam">パラメータ</param>
        /// <returns>ソート用の文字</returns>
        private string SortCodeString(IParameter oParam)
        {
            // ソート順番（a, b, c, d, e）
            string valueStr = oParam.ValueString.Trim();
            // The default value is compared untrimmed, while the set and current values are
            // trimmed, as ShowCompare also does.
            string currentValueStr = oParam.CurrentValueString.Trim();
            string defaultStr = oParam.DefaultValueString;
            string sSortingCode = "";

            // WARNING
            if (oParam.Status == ParameterStatuses.WARNING)
            {
                sSortingCode = "a";
            }
            // ERROR
            else if (oParam.Status == ParameterStatuses.ERROR)
            {
                sSortingCode = "b";
            }
            // 設定値と現在値が異なる
            else if (!valueStr.Equals(currentValueStr)
                && ((this.CheckedValue && this.CheckedCurrent && this.m_bIsCompare)
                    || !this.m_bIsCompare))
            {
                sSortingCode = "c";
            }
            // 設定値と出荷値が異なる
            else if (!valueStr.Equals(defaultStr) && this.CheckedValue
                     && this.CheckedDefault && this.m_bIsCompare)
            {
                sSortingCode = "d";
            }
            // 現在値と出荷値が異なる
            else if (!currentValueStr.Equals(defaultStr) && this.CheckedCurrent
                     && this.CheckedDefault && this.m_bIsCompare)
            {
                sSortingCode = "e";
            }
            else
            {
                sSortingCode = "n";
            }

            return sSortingCode;
        }

        /// <summary>
        /// ソート用コード列の設定
        /// </summary>
        private void SetSortingCode()
        {
            // Rebuilds column 8 for every row from the live parameter list, letter plus column 9
            // index. A row whose name is no longer found keeps its old code.
            foreach (DataGridViewRow dgr in this.Rows)
            {
                string sName = dgr.Cells[0].Value.ToString();
                IParameter oParam = mDevice.ParameterList.GetParameter(sName);
                if (oParam != null)
                {
                    dgr.Cells[8].Value = SortCodeString(oParam) + dgr.Cells[9].Value.ToString();
                }
            }
        }
        
        /// <summary>
        /// 検索ハンドラ
        /// </summary>
        /// <param name="sKeyword">キーワード</param>
        private void SearchHandler(string sKeyword)   // searchCtrl経由で実行
        {
            // 検索
            this.Search(sKeyword);
            // After filtering, the combo box is hidden or repositioned, because the current row
            // may have moved or been hidden.
            if (this.CurrentCell == null)
            {
                comboBox.Visible = false;
            }
            else
            {
                this.DisplayComboBox(false);
            }
        }

        /// <summary>
        /// 検索用キーワードを生成
        /// </summary>
        /// <param name="sKeyword">検索キーワード</param>
        /// <returns>正規表現に変換した文字列</returns>
        private string ReplaceSearchKeyword(string sKeyword)
        {
            // Turns a wildcard keyword into an unanchored regex. "?" becomes any single character,
            // "*" becomes any run, the listed metacharacters and backslash are escaped, and all
            // other characters pass through. Example: "a*b?.c" becomes "a.*b.\.c", which matches
            // anywhere in the cell text.
            if (string.IsNullOrEmpty(sKeyword))
            {
                return string.Empty;
            }
            StringBuilder sKey = new StringBuilder();
            // 1文字づつに分解して正規表現検索用の「\」の追加、「【任意の文字】」の置換を行う
            foreach (char moji in sKeyword)
            {
                if (moji == '\\')           // 「\」のとき
                {
                    sKey.Append(System.Text.RegularExpressions.Regex.Escape(moji.ToString()));
                }
                else if (moji == '$' || moji == '^' || moji == '{'
                    || moji == '}' || moji == '[' || moji == ']'
                    || moji == '(' || moji == ')' || moji == '|'
                    || moji == '+' || moji == '.')
                {
                    sKey.Append(System.Text.RegularExpressions.Regex.Escape(moji.ToString()));
                }
                else if (moji == '?')       // 1文字の任意の文字
                {
                    sKey.Append('.');
                }
                else if (moji == '*')       // 任意の文字の0回以上の繰り返し
                {
                    sKey.Append(".*");
                }
                else
                {
                    sKey.Append(moji.ToString());
                }
            }
            return sKey.ToString();
        }

        /// <summary>
        /// 検索条件に合うものを探す
        /// </summary>
        /// <param name="findWords">検索キーワード</param>
        /// <returns>実行成否</returns>
        private bool Search(string findWords)
        {


            // 検索キーワードを退避しておく
            if (string.IsNullOrEmpty(findWords) && string.IsNullOrEmpty(this.m_sKeyword))
            {
                // With no new keyword and none stored, nothing is filtered and the rows keep their
                // visibility.
                return true;
            }
            if (this.Enabled)
            {
                this.Cursor = Cursors.WaitCursor;
            }
            // A null argument keeps the stored keyword; this is how ShowGroupParam reapplies the
            // last search. An empty string clears it, and the empty pattern then matches every
            // row.
            if (findWords != null)
            {
                this.m_sKeyword = findWords;
            }
            string sKey = "";
            // 検索時アスタリスクをワイルドカード化

            sKey = this.ReplaceSearchKeyword(Keyword);

            // Each row is matched, ignoring case, against column 0, then column 1, then column 4,
            // and stops at the first hit.
            foreach (DataGridViewRow dgr in this.Rows)
            {
                bool bHit = false;
                // 親グリッドのパラメータを非表示にしていることが原因でnull参照になる可能性アリ
                // パラメータNo
                try
                {
                    if(dgr.Cells[0].Value != null)
                    {
                        if (Regex.Match(dgr.Cells[0].Value.ToString(), sKey,
                            RegexOptions.IgnoreCase).Success)
                        {
                            bHit = true;
                        }
                    }

                    // パラメータ名称
                    if (!bHit && dgr.Cells[1].Value != null)
                    {
                        if (Regex.Match(dgr.Cells[1].Value.ToString(), sKey,
                            RegexOptions.IgnoreCase).Success)
                        {
                            bHit = true;
                        }
                    }
                    // 単位
                    if (!bHit && dgr.Cells[4].Value != null)
                    {
                        if (Regex.Match(dgr.Cells[4].Value.ToString(), sKey,
                            RegexOptions.IgnoreCase).Success)
                        {
                            bHit = true;
                        }
                    }
                }
                catch (System.ArgumentException ex)
                {
                    // A regex or other error logs a trace, resets the cursor and returns false;
                    // rows already handled keep their new visibility.
                    this.Cursor = Cursors.Default;
                    Tracing.TraceEventError( 0, ex.Message);
                    return false;
                }
                catch (System.Exception ex)
                {
                    this.Cursor = Cursors.Default;
                    Tracing.TraceEventError( 0, ex.Message);
                    return false;
                }
                // A match shows the row only if its parameter exists and is not NOT_DISPLAY,
                // otherwise the row's visibility is left as it was. A row with no match is always
                // hidden.
                if (bHit)
                {
                    string name = dgr.Cells[0].Value.ToString();
                    IParameter param = this.mDevice.ParameterList.GetParameter(name);
                    // パラメータステータスが非表示なら非表示
                    if (param != null && param.Status != Draviria.Integration.ParameterStatuses.NOT_DISPLAY)
                    {
                        dgr.Visible = true;
                    }
                }
                else
                {
                    dgr.Visible = false;
                }
            }
            if (this.Enabled)
            {
                this.Cursor = Cursors.Default;
            }
            return true;
        }

        /// <summary>
        /// チェックボックス変更時
        /// </summary>
        /// <param name="sendor">CheckBoxHeaderCell</param>
        /// <param name="checkon">チェック状態</param>
        public virtual void CompareCheckedHandler(object sendor , bool checkon)
        {
            //表示色調整
            CheckBoxHeaderCell o = sendor as CheckBoxHeaderCell;
            if (o == null)
            {
                return;
            }
            // Reacts only to the value, current and default header boxes: it recolours rows,
            // rebuilds the priority codes and sorts again.
            switch (o.ColumnIndex)
            {
                case 2:
                case 3:
                case 5:
                                this.ShowCompare();
                                this.SetSortingCode();
                                this.Sort();
                                break;
            }
        }

        /// <summary>
        /// 比較ボタンハンドラ
        /// </summary>
        /// <param name="bIsCompare">比較表示の可否</param>
        private void CompareHandler(bool bIsCompare)
        {

            // On entering compare mode, both glyphs are cleared and ShowSortGlyph runs for column
            // 0 and then column 2. The second call clears column 0 again, so column 2 ends
            // Ascending and Sort orders rows by the priority codes.
            if (!m_bIsCompare)
            {
                if (bIsCompare)
                {
                    this.Columns[0].HeaderCell.SortGlyphDirection = SortOrder.None;
                    this.Columns[2].HeaderCell.SortGlyphDirection = SortOrder.None;
                    this.ShowSortGlyph(0);
                    this.ShowSortGlyph(2);
                }
            }

            
            // Set before the calls below, because UpdateViewCheckBox, ShowCompare, SetSortingCode
            // and Sort all read compare mode.
            this.m_bIsCompare = bIsCompare;

            this.UpdateViewCheckBox( bIsCompare);
            this.Cursor = Cursors.WaitCursor;

            try
            {

                this.ShowCompare();
                this.SetSortingCode();
                this.Sort();
                // After entering compare mode, the grid scrolls to the first visible row, which
                // after sorting is the highest-priority difference.
                if (bIsCompare)
                {
                    for (int i = 0; i < this.RowCount; i++)
                    {
                        if (this.Rows[i].Visible)
                        {
                            this.FirstDisplayedScrollingRowIndex = i;
                            break;
                        }
                    }
                }
            }
            catch (System.Exception)
            {
                throw;
            }
            finally
            {
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// チェックボックス有効化
        /// </summary>
        private void EnableHeaderCheckBox()
        {
            //全て表示
            mValueCheckBoxHeader.VisibleCheckBox = true;
            // Header text gets four leading spaces from the design values while the checkbox is
            // visible; the header cell object stays the same in both modes.
            this.Columns[2].HeaderCell = mValueCheckBoxHeader;
            this.Columns[2].HeaderText = "    " + this.mGridDesignValue.ColItemList[2].HeaderText;
            mCurrentCheckBoxHeader.VisibleCheckBox = true;
            this.Columns[3].HeaderCell = mCurrentCheckBoxHeader;
            this.Columns[3].HeaderText = "    " + this.mGridDesignValue.ColItemList[3].HeaderText;
            mDefaultCheckBoxHeader.VisibleCheckBox = true;
            this.Columns[5].HeaderCell = mDefaultCheckBoxHeader;
            this.Columns[5].HeaderText = "    " + this.mGridDesignValue.ColItemList[5].HeaderText;
        }
        
        /// <summary>
        /// チェックボックス非表示化
        /// </summary>
        private void DisableHeaderCheckBox()
        {
            //全て非表示
               this.mValueCheckBoxHeader.VisibleCheckBox = false;
               // The same cell objects stay attached with their checkboxes hidden, so their
               // checked state is kept and the plain design header text is restored.
               this.Columns[2].HeaderCell = this.mValueCheckBoxHeader;
               this.Columns[2].HeaderText = this.mGridDesignValue.ColItemList[2].HeaderText;
               this.mCurrentCheckBoxHeader.VisibleCheckBox = false;
               this.Columns[3].HeaderCell = this.mCurrentCheckBoxHeader;
               this.Columns[3].HeaderText = this.mGridDesignValue.ColItemList[3].HeaderText;
               this.mDefaultCheckBoxHeader.VisibleCheckBox = false;
               this.Columns[5].HeaderCell = this.mDefaultCheckBoxHeader;
               this.Columns[5].HeaderText = this.mGridDesignValue.ColItemList[5].HeaderText;
        }

        /// <summary>
        /// 行単位で色つけ
        /// </summary>
        /// <returns>-</returns>
        private bool ShowCompare()
        {
            // Sets colours for the value, current and default cells of each shown row. A value
            // differing from current first turns all three LightPink. In compare mode each checked
            // pair that differs then turns LightCyan. Example: value "5", current "5", default
            // "3", with value and default checked, turns value and default LightCyan and leaves
            // current normal.
            string sName;
            IParameter item;
            // チェック状態を取っておく(処理中に状態が変わった場合の処置)
            bool chkV = this.CheckedValue;
            bool chkC = this.CheckedCurrent;
            bool chkD = this.CheckedDefault;
            try
            {
                string sV;
                string sC;
                string sD;
                Color backColV;
                Color recolV;
                Color recolC;
                Color recolD;
                
                foreach (DataGridViewRow dgr in this.Rows)
                {
                    // Parameters are looked up in the device's parameter list by name; a row with
                    // no match keeps its colours.
                    sName = dgr.Cells[0].Value.ToString();
                    item = this.mDevice.ParameterList.GetParameter(sName);
                    if (item != null)
                    {
                        sV = item.ValueString.Trim();
                        sC = item.CurrentValueString.Trim();
                        sD = item.DefaultValueString;
                        backColV = dgr.Cells[2].Style.BackColor;

                        //非表示にするパラメータは比較対象から外す
                        if (item.Status != Draviria.Integration.ParameterStatuses.NOT_DISPLAY)
                        {
                            recolV = mNormalBackColor;
                            recolC = mNormalBackColor;
                            recolD = mNormalBackColor;
                            
                            if (!sV.Equals(sC))
                            {
                                recolV = Color.LightPink;
                                recolC = Color.LightPink;
                                recolD = Color.LightPink;
                            }
                            if (m_bIsCompare)
                            {
                                if (chkV)
                                {
                                    if (chkC && !sV.Equals(sC))
                                    {
                                        recolV = mCompareBackColor;
                                        recolC = mCompareBackColor;
                                    }
                                }
                            }
                            if (m_bIsCompare)
                            {
                                if (chkV)
                                {
                                    if (chkD && !sV.Equals(sD))
                                    {
                                        recolV = mCompareBackColor;
                                        recolD = mCompareBackColor;
                                    }
                                }
                            }
                            if (m_bIsCompare)
                            {
                                if (chkC)
                                {
                                    if (chkD && !sC.Equals(sD))
                                    {
                                        recolC = mCompareBackColor;
                                        recolD = mCompareBackColor;
                                    }
                                }
                            }

                            // An error or warning colour on the value cell takes priority over
                            // compare colouring; only the current and default cells are recoloured
                            // then.
                            if (backColV != this.mWarningBackColor && backColV
                                != this.mErrorBackColor)
                            {
                                dgr.Cells[2].Style.BackColor = recolV;
                            }
                            dgr.Cells[3].Style.BackColor = recolC;
                            dgr.Cells[5].Style.BackColor = recolD;

                        }
                    }
                }
            }
            catch (System.Exception)
            {
                throw;
            }
            return true;
        }

        /// <summary>
        /// ソート実施
        /// </summary>
        public void Sort()
        {
            // Picks one sort key. A column 0 glyph sorts by name. A column 2 glyph sorts by the
            // priority codes in column 8 and scrolls to the first visible row. Compare mode with
            // no glyph also uses column 8, and otherwise column 9 gives load order. Every choice
            // sorts ascending on the cell text.
            if (this.IsSortHeadDataID)
            {
                this.Sort(this.Columns[0], ListSortDirection.Ascending);
            }
            else if (this.IsSortHeadValue)
            {
                this.Sort(this.Columns[8], ListSortDirection.Ascending);  // 非表示列に取ってソート
                for (int i = 0; i < this.RowCount; i++)
                {
                    if (this.Rows[i].Visible)
                    {
                        this.FirstDisplayedScrollingRowIndex = i;
                        break;
                    }
                }
            }
            else if (this.m_bIsCompare)
            {
                this.Sort(this.Columns[8], ListSortDirection.Ascending);
            }
            else
            {
                this.Sort(this.Columns[9], ListSortDirection.Ascending);
            }
        }
        
        #endregion

    }

    
}
