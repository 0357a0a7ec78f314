/*
 * Manages the task tabs of a motor-program editor and the toolbox of program items that fills
 * their grids. Adding a task clones the first tab's grid layout and its side controls into a new
 * tab page and appends a matching grid to programGridViews and a matching prgEditTaskInfo to
 * prgCommon.PrgEditTask, so these lists share the tab index; deleting removes the same index from
 * each. ProgramItemDisp builds one ToolStrip per item group, and clicking an item writes into the
 * current cell of the selected tab's grid through itemDisp. The tab's combo box then offers the
 * values for that cell. Cell and combo events keep programGridView, prgCommon.gridView and the
 * task's end-line text box in step with the selected tab.
 */
using System;
using System.Collections.Generic;

using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using Syritia.Components;
using Syritia.UIFramework;
using Syritia.ObjectStore;
using Draviria.Integration;
using Draviria.IntegrationViews;
using Draviria.IntegrationViews.Commands;
using Draviria.IntegrationUI;
using Draviria.IntegrationDomain;
using Draviria.IntegrationDomain.Domain;
using Jigfdt.Fdt100;
using Draviria.DeviceContainer;
using Draviria.MotorProgrammingCommon;
using Draviria.MotorProgrammingInfo;
using Draviria.MotorProgrammingData;
using Draviria.MotorProgrammingUI.Properties;




namespace Draviria.MotorProgrammingUI
{
  public partial class ProgrammingEditor : UserControl, IToolboxCategoryProvider,
    IProgramEditorControl,
    IEditCommand, IEditCutCommand, IEditCopyCommand, IEditPasteCommand, IEditInsertCommand, IEditDeleteCommand,
    IEditFindCommand, IEditReplaceCommand,
    IFilePrintCommand,
    IProgramCommand, IProgramCompileCommand, IProgramDownloadCommand, IProgramUploadCommand,
    IProgramPasswordSetCommand, IProgramSaveCommand, IProgramLoadCommand,
    IProgramClearCommand, IProgramRunCommand, IProgramContinueCommand, IProgramStopCommand
    , IProgramCompileDownloadCommand
    , IProgramNewCommand
    , IProgramAddCommand // v.1.2
    , IProgramDelCommand // v.1.2
    , IProgramImportCommand // v.1.2
    , IProgramExportCommand,
    IJumpableUri
  {
    /// <summary>
    /// Appends a new task tab whose grid copies the first tab's grid, with one numbered row per
    /// programTask.Line, and clears the compiled flag.
    /// </summary>
    public void programTaskAdd()
    {
      // The tab count is the task count, so with TaskMax 4 and four tabs open the message is shown
      // and nothing is added.
      if (TaskTabControl.TabCount >= prgCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax)
      {
        MessageBox.Show(Messages.ProgramCannotAdd, Strings.ProgramEditorCaption);
        return;
      }
      // The first tab's grid is the template for column names, widths, styles, size, IME mode and
      // context menu; without it nothing is built.
      DataGridView _grid = GetDataGridView(TaskTabControl.TabPages[0]);

      if (_grid == null) { MessageBox.Show("error", Strings.ProgramEditorCaption); return; }

      Point point = new Point(TaskTabControl.Left, TaskTabControl.Top);
      // The number is taken before the tab is added, so with two tabs open the new tab is titled
      // Strings.Task + "3" and named programTabPage3.
      TabPage newTab = new TabPage(Strings.Task + (TaskTabControl.TabCount + 1).ToString());
      newTab.Name = "programTabPage" + (TaskTabControl.TabCount + 1).ToString();

      ProgrammingEditorGridView tbl = new ProgrammingEditorGridView();
      tbl.Name = "programGridView" + (TaskTabControl.TabCount + 1).ToString();

      System.Windows.Forms.ComboBox comBox1;
      // Each tab gets its own combo box with the template's name, which GetComboBox later finds by
      // name; these handlers are detached again in programTaskDel.
      comBox1 = ComboCopy(this.comboBox1);
      comBox1.SelectionChangeCommitted += new EventHandler(comboBox1_SelectionChangeCommitted);
      comBox1.TextUpdate += new EventHandler(comboBox1_TextUpdate);
      tbl.Init(point, TaskTabControl, comBox1, ObjectStore, TransactionDomain);
      // Gives LineClm the same selection colours as its normal colours, so selecting a row does
      // not change how that column looks.
      LineClm.DefaultCellStyle.SelectionBackColor = LineClm.DefaultCellStyle.BackColor;
      LineClm.DefaultCellStyle.SelectionForeColor = LineClm.DefaultCellStyle.ForeColor;
      tbl.Top = _grid.Top;
      tbl.Left = _grid.Left;
      tbl.Width = _grid.Width;
      tbl.Height = _grid.Height;
      tbl.RowHeadersVisible = false;
      tbl.ImeMode = _grid.ImeMode;

      tbl.ContextMenuStrip = _grid.ContextMenuStrip;

      // Sorting is turned off on every column so rows stay in program order.
      for (int i = 0; i < _grid.Columns.Count; i++)
      {
        tbl.Columns.Add(_grid.Columns[i].Name, _grid.Columns[i].HeaderText);
        tbl.Columns[i].Width = _grid.Columns[i].Width;

        tbl.Columns[i].ReadOnly = _grid.Columns[i].ReadOnly;

        tbl.Columns[i].SortMode = DataGridViewColumnSortMode.NotSortable;
        tbl.Columns[i].DefaultCellStyle = _grid.Columns[i].DefaultCellStyle;
      }
      tbl.SelectionMode = DataGridViewSelectionMode.FullRowSelect;

      // The row count is fixed from programTask.Line further down, so users cannot add, delete or
      // resize rows.
      tbl.AllowUserToAddRows = false;
      tbl.AllowUserToDeleteRows = false;
      tbl.AllowUserToResizeRows = false;

      tbl.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;

      // These are the same handlers as the first grid's; they work on the grid of the selected
      // tab, not on the sender.
      tbl.CellValueChanged += new DataGridViewCellEventHandler(programmingEditorGridView1_CellValueChanged);
      tbl.CurrentCellChanged += new EventHandler(programmingEditorGridView1_CurrentCellChanged);
      tbl.CellBeginEdit += new DataGridViewCellCancelEventHandler(programmingEditorGridView1_CellBeginEdit);
      tbl.CellEndEdit += new DataGridViewCellEventHandler(programmingEditorGridView1_CellEndEdit);

      newTab.Controls.Add(tbl);
      // The grid is appended here and its prgEditTaskInfo further down, so both lists stay indexed
      // like the tab pages.
      programGridViews.Add(tbl);
      // Points prgCommon at the new grid so its shared routines work on this task.
      prgCommon.gridView = tbl;

      System.Windows.Forms.Label tmpLabelLbl;
      // The side labels and text boxes are copied with their names, so EndLineUpdate,
      // SetProgramStatusTxt and SetProgramCounterTxt find them by name on any tab.
      tmpLabelLbl = LabelCopy(this.ProgramNumLbl);
      newTab.Controls.Add(tmpLabelLbl);

      System.Windows.Forms.TextBox tmpTxtNum;
      tmpTxtNum = TextBoxCopy(this.ProgramNumTxt);
      newTab.Controls.Add(tmpTxtNum);

      System.Windows.Forms.Label tmpLabelNum;
      tmpLabelNum = LabelCopy(this.ProgramNumUnitLbl);
      newTab.Controls.Add(tmpLabelNum);

      System.Windows.Forms.Label tmpLabelStat;
      tmpLabelStat = LabelCopy(this.ProgramStatusLbl);
      newTab.Controls.Add(tmpLabelStat);

      System.Windows.Forms.TextBox tmpTxtStat;
      tmpTxtStat = TextBoxCopy(this.ProgramStatusTxt);
      newTab.Controls.Add(tmpTxtStat);

      System.Windows.Forms.Label tmpLabelCtr;
      tmpLabelCtr = LabelCopy(this.ProgramCounterLbl);
      newTab.Controls.Add(tmpLabelCtr);

      System.Windows.Forms.TextBox tmpTxtCtr;
      tmpTxtCtr = TextBoxCopy(this.ProgramCounterTxt);
      newTab.Controls.Add(tmpTxtCtr);

      System.Windows.Forms.Label tmpLabelCUnt;
      tmpLabelCUnt = LabelCopy(this.ProgramCounterUnitLbl);
      newTab.Controls.Add(tmpLabelCUnt);

      newTab.Controls.Add(comBox1);
      TaskTabControl.TabPages.Add(newTab);
      TaskTabControl.SelectedTab = newTab;

      // Column 0 numbers the rows from 1, and PrgEditTbl gets one empty prgEditInfo per grid row.
      tbl.RowCount = (int)prgCommon.programmingTbl.ProgramSettingTbl.programTask.Line;
      prgEditTaskInfo prgTask = new prgEditTaskInfo();
      prgTask.PrgEditTbl.Clear();

      for (int i = 0; i < tbl.RowCount; i++)
      {
        tbl[0, i].Value = (i + 1).ToString();
        prgEditInfo prgInfo = new prgEditInfo();
        prgTask.PrgEditTbl.Add(prgInfo);
      }
      prgCommon.PrgEditTask.Add(prgTask);
      // With at least two programs defined, rows 1 and 2 of column 2 start with the names of the
      // first two programs and the cursor is placed on row 2.
      if (2 <= prgCommon.programmingTbl.ProgramTbl.Count)
      {
        tbl[2, 0].Value = prgCommon.programmingTbl.ProgramTbl[0].PrgName;
        tbl[2, 1].Value = prgCommon.programmingTbl.ProgramTbl[1].PrgName;
        tbl.CurrentCell = tbl[2, 1];
      }

      // コンボボックスをデータグリッドビューの前面に置く。
      comBox1.BringToFront();

      // コンパイル済みオブジェクトのなかにタスク追加前のものが残る。
      // 混乱を防ぐために、コンパイル済みフラグを下す。
      C_Compile_OK = false;

      isProgramDirty = true;
    }

    /// <summary>
    /// Removes the task at the zero-based taskno; it refuses when only one tab is left or taskno is
    /// not below the tab count, showing the same message in both cases.
    /// </summary>
    public void programTaskDel(int taskno)
    {
      if (TaskTabControl.TabCount <= 1)
      {
        MessageBox.Show(Messages.ProgramCannotAdd, Strings.ProgramEditorCaption);
        return;
      }

      if (TaskTabControl.TabCount <= taskno)
      {
        MessageBox.Show(Messages.ProgramCannotAdd, Strings.ProgramEditorCaption);
        return;
      }
      // Detaches the handlers from the tab's combo box and grid before they are removed.
      ComboBox cmbBox = GetComboBox(TaskTabControl.TabPages[taskno], "comboBox1");
      cmbBox.SelectionChangeCommitted -= new EventHandler(comboBox1_SelectionChangeCommitted);
      cmbBox.TextUpdate -= new EventHandler(comboBox1_TextUpdate);
      programGridViews[taskno].CellValueChanged -= new DataGridViewCellEventHandler(programmingEditorGridView1_CellValueChanged);
      programGridViews[taskno].CurrentCellChanged -= new EventHandler(programmingEditorGridView1_CurrentCellChanged);
      programGridViews[taskno].CellBeginEdit -= new DataGridViewCellCancelEventHandler(programmingEditorGridView1_CellBeginEdit);
      programGridViews[taskno].CellEndEdit -= new DataGridViewCellEventHandler(programmingEditorGridView1_CellEndEdit);
      // Removing the same index from the tab pages, programGridViews and PrgEditTask keeps the
      // three lists aligned.
      TaskTabControl.TabPages.Remove(TaskTabControl.TabPages[taskno]);
      programGridViews.RemoveAt(taskno);
      prgCommon.PrgEditTask.RemoveAt(taskno);
      // Only the visible titles are renumbered: deleting task 2 of 4 leaves tabs titled Task1 to
      // Task3, while their Name values stay as they were.
      for (int i = 0; i < TaskTabControl.TabPages.Count; i++)
      {
        TaskTabControl.TabPages[i].Text = Strings.Task + (i + 1).ToString();
      }
      C_Compile_OK = false;

      isProgramDirty = true;
    }

    /// <summary>
    /// Gets the end line of the task's grid through getEndLine, which also sets Last_CNT, then
    /// stores it in the task's PrgLine and shows it in ProgramNumTxt. An index past the tab or task
    /// count is ignored.
    /// </summary>
    public void EndLineUpdate(int tskno)
    {
      if (tskno >= TaskTabControl.TabCount || tskno >= prgCommon.PrgEditTask.Count) return;
      TextBox prgNum = GetTextBox(TaskTabControl.TabPages[tskno], "ProgramNumTxt");
      int endLine = getEndLine(programGridViews[tskno]);
      prgCommon.PrgEditTask[tskno].PrgLine = endLine;
      prgNum.Text = endLine.ToString();
    }

    /// <summary>
    /// Shows str in the task's ProgramStatusTxt; an index past the tab or task count, or a tab
    /// without that box, is ignored.
    /// </summary>
    public void SetProgramStatusTxt(int tskno, string str)
    {
      if (tskno >= TaskTabControl.TabCount || tskno >= prgCommon.PrgEditTask.Count) return;
      TextBox prgStatus = GetTextBox(TaskTabControl.TabPages[tskno], "ProgramStatusTxt");
      if (prgStatus != null)
      {
        prgStatus.Text = str;
      }
    }

    /// <summary>
    /// Shows str in the task's ProgramCounterTxt, with the same guards as SetProgramStatusTxt.
    /// </summary>
    public void SetProgramCounterTxt(int tskno, string str)
    {
      if (tskno >= TaskTabControl.TabCount || tskno >= prgCommon.PrgEditTask.Count) return;
      TextBox prgCounter = GetTextBox(TaskTabControl.TabPages[tskno], "ProgramCounterTxt");
      if (prgCounter != null)
      {
        prgCounter.Text = str;
      }
    }

    #region 各コントロールコピー
    /// <summary>
    /// Copies the name, bounds, text, drop-down size, IME mode and enabled state; items and event
    /// handlers are not copied, so the caller wires the events.
    /// </summary>
    public ComboBox ComboCopy(ComboBox target)
    {
      return new ComboBox
      {
        Name = target.Name,
        Top = target.Top,
        Left = target.Left,
        Width = target.Width,
        Height = target.Height,
        Text = target.Text,
        MaxDropDownItems = target.MaxDropDownItems,
        ImeMode = target.ImeMode,
        Enabled = target.Enabled,
      };
    }

    /// <summary>
    /// Copies name, bounds, text and enabled state into a new Label.
    /// </summary>
    public Label LabelCopy(Label target)
    {
      return new Label
      {
        Name = target.Name,
        Top = target.Top,
        Left = target.Left,
        Width = target.Width,
        Height = target.Height,
        Text = target.Text,
        Enabled = target.Enabled,
      };
    }

    /// <summary>
    /// Copies name, bounds, text, enabled state, read-only state and alignment into a new TextBox.
    /// </summary>
    public TextBox TextBoxCopy(TextBox target)
    {
      return new TextBox
      {
        Name = target.Name,
        Top = target.Top,
        Left = target.Left,
        Width = target.Width,
        Height = target.Height,
        Text = target.Text,
        Enabled = target.Enabled,
        ReadOnly = target.ReadOnly,
        TextAlign = target.TextAlign,
      };
    }

    #endregion

    // tabPage内のTextBoxを返す。
    private TextBox GetTextBox(TabPage tabPage, string name)
    {
      TextBox target = null;
      // The loop stops at the first TextBox whose Name equals name.
      foreach (Control c in tabPage.Controls)
      {
        target = c as TextBox;
        if (target != null && target.Name == name)
        {
          break;
        }
      }
      return target;
    }

    //tabPage内のLabelを返す。
    private Label GetLabel(TabPage tabPage, string name)
    {
      Label target = null;
      // The loop stops at the first Label whose Name equals name.
      foreach (Control c in tabPage.Controls)
      {
        target = c as Label;
        if (target != null && target.Name == name)
        {
          break;
        }
      }
      return target;
    }

    // tabPage内のComboBoxを返す。
    private ComboBox GetComboBox(TabPage tabPage, string name)
    {
      ComboBox target = null;
      // The loop stops at the first ComboBox whose Name equals name.
      foreach (Control c in tabPage.Controls)
      {
        target = c as ComboBox;
        if (target != null && target.Name == name)
        {
          break;
        }
      }
      return target;
    }

    /// <summary>
    /// Rebuilds the toolbox from ProgramItemTbl: one category and one ToolStrip per group at the
    /// same index, with one button per item whose Tag is its prgItemInfo, read by ctlgItem_Click.
    /// </summary>
    public void ProgramItemDisp()
    {
      // The category list is reset before the checks, so a missing or empty item table leaves the
      // toolbox with no categories.
      mCategories = new List<CategoryItem>();

      if (null == prgCommon) return;
      if (null == prgCommon.programmingTbl.ProgramItemTbl) return;
      if (0 >= prgCommon.programmingTbl.ProgramItemTbl.Count) return;

      mToolStrip = new ToolStrip[prgCommon.programmingTbl.ProgramItemTbl.Count];

      int i;

      for (i = 0; i < prgCommon.programmingTbl.ProgramItemTbl.Count; i++)
      {
        CategoryItem cat = new CategoryItem();
        cat.Name = prgCommon.programmingTbl.ProgramItemTbl[i].GroupName;
        mCategories.Add(cat);

        mToolStrip[i] = new ToolStrip();

        mToolStrip[i].AutoSize = false;
        mToolStrip[i].Dock = DockStyle.None;
        mToolStrip[i].LayoutStyle = ToolStripLayoutStyle.StackWithOverflow;
        mToolStrip[i].GripStyle = ToolStripGripStyle.Hidden;
        mToolStrip[i].BackColor = SystemColors.ButtonFace;

        for (int j = 0; j < prgCommon.programmingTbl.ProgramItemTbl[i].prgItems.Count; j++)
        {
          ProgramItemToolStripButton item = new ProgramItemToolStripButton(UIFramework);
          item.Text = prgCommon.programmingTbl.ProgramItemTbl[i].prgItems[j].ItemName;
          item.ToolTipText = prgCommon.programmingTbl.ProgramItemTbl[i].prgItems[j].ItemHelp;
          item.TextAlign = ContentAlignment.MiddleLeft;
          item.Tag = prgCommon.programmingTbl.ProgramItemTbl[i].prgItems[j];
          item.Click += new EventHandler(ctlgItem_Click);

          // Zero top and bottom margins stack the buttons with no gap between them.
          Padding margin = item.Margin;
          margin.Top = 0;
          margin.Bottom = 0;
          item.Margin = margin;

          mToolStrip[i].Items.Add(item);
        }
      }
      // Notifies the toolbox that categories changed, then gives the new strips to prgCommon.
      OnCategoriesChanged();
      prgCommon.setToolStripObject(mToolStrip);
    }

    /// <summary>
    /// Writes the clicked item into the current cell of the selected tab's grid, updates the end
    /// line, then refills that tab's combo box for the current column.
    /// </summary>
    private void ctlgItem_Click(object sender, EventArgs e)
    {
      programGridView = programGridViews[TaskTabControl.SelectedIndex];

      prgCommon.gridView = programGridView;

      ComboBox comboBox1;
      int colIdx = programGridView.CurrentCell.ColumnIndex;
      int rowIdx = programGridView.CurrentCell.RowIndex;

      comboBox1 = GetComboBox(TaskTabControl.TabPages[TaskTabControl.SelectedIndex], "comboBox1");

      prgItemInfo tagTmp = (prgItemInfo)((ToolStripItem)sender).Tag;
      itemDisp(tagTmp, colIdx, rowIdx);
      EndLineUpdate(TaskTabControl.SelectedIndex);

      // An empty list leaves the combo box hidden.
      List<string> comItems = prgCommon.setCombListAndButton((int)colIdx);

      comboBox1.Visible = false;
      if (0 < comItems.Count)
      {
        comboBox1.Items.Clear();
        comboBox1.Text = comItems[0];
        int i;
        int selectPoint = 0;
        string gridStr = getGridViewToString((int)colIdx, (int)rowIdx);
        // In column 2 with CheckVarTo2Col true, a trailing "=" is removed so a cell holding "X="
        // matches the list entry "X".
        if (colIdx == 2)
        {
          bool isVarOperator = prgCommon.CheckVarTo2Col();
          if (isVarOperator)
          {
            if (null != gridStr
              && gridStr.EndsWith("="))
            {
              gridStr = gridStr.Substring(0, gridStr.Length - 1);
            }
          }
        }
        // The last matching entry wins; if none matches, entry 0 is selected.
        for (i = 0; i < comItems.Count; i++)
        {
          comboBox1.Items.Add(comItems[i]);
          if (gridStr == comItems[i])
          {
            comboBox1.Text = comItems[i];
            selectPoint = i;
          }
        }
        comboBox1.SelectedIndex = selectPoint;

        comboBox1.Visible = true;
      }

    }

    /// <summary>
    /// Writes item prgitm at column ic and row ir of programGridView; ItemType bit 0x0010 selects a
    /// program entry, bits 0x0020 and 0x0040 just write the item name, and any other item is
    /// treated as a variable.
    /// </summary>
    private void itemDisp(prgItemInfo prgitm, int ic, int ir)
    {
      // Uses programGridView, which the caller has already set to the selected tab's grid; this
      // also updates Last_CNT.
      int endLine = getEndLine();
      if ((prgitm.ItemType & 0x0010) == 0x0010)
      {
        // The program entry is looked up by PrgID; if none exists, nothing is written.
        ProgramInfo prgTbl = prgCommon.getProgramTbl(prgitm.PrgID);
        if (null == prgTbl) return;
        // The inserted block needs Disp.Count free rows after the current end line or the cursor
        // row, whichever is further down; if they do not fit, nothing is inserted or shifted.
        if (Math.Max(endLine, ir) + prgTbl.Disp.Count > programGridView.RowCount)
          return;
        // Only in column 2 are rows moved down, by Disp.Count when DispFlg is 1 and by one
        // otherwise. Rows ir to endLine-1 are copied bottom-up from column 1, so column 0 keeps
        // its numbers; with endLine 5, ir 2 and a shift of 3, rows 4, 3, 2 go to 7, 6, 5 and rows
        // 2 to 4 are cleared.
        if (ic == 2)
        {
          int i;
          int j;
          int dlycunt = 1;

          if (prgTbl.DispFlg == (short)1)
          {
            dlycunt = prgTbl.Disp.Count;
          }

          for (i = endLine - 1; i >= ir; i--)
          {
            for (j = 1; j < programGridView.ColumnCount; j++)
            {
              programGridView[j, (i + dlycunt)].Value = programGridView[j, i].Value;
              programGridView[j, i].Value = "";
            }
          }
        }
        // Disp row pg goes into grid row ir+pg and entry clm into column 2+clm, only while 2+clm
        // is below ColumnCount-1. Outside column 2 nothing is shifted, so the block overwrites the
        // rows from ir down.
        if (prgTbl.DispFlg == (short)1)
        {
          for (int pg = 0; pg < prgTbl.Disp.Count; pg++)
          {
            for (int clm = 0; clm < prgTbl.Disp[pg].Disp.Length; clm++)
            {
              if (2 + clm < programGridView.ColumnCount - 1)
              {
                string dtmp = prgTbl.Disp[pg].Disp[clm];
                // An entry starting with "#" names a program by code; it shows that program's
                // name, or the raw entry if the code is not found.
                if (prgTbl.Disp[pg].Disp[clm].StartsWith("#"))
                {
                  short tcode = 0;
                  if (prgCommon.CheckCSht(prgTbl.Disp[pg].Disp[clm].Substring(1), out tcode))
                  {
                    ProgramInfo chprg = prgCommon.getProgramTbl(tcode);
                    if (null != chprg)
                    {
                      dtmp = chprg.PrgName;
                    }
                  }
                  programGridView[2 + clm, ir + pg].Value = dtmp;
                }
                else
                {
                  bool ichk = false;
                  // Other entries equal to a FormatTbl FmtID show its FmtDisp; without a match the
                  // raw entry is written.
                  for (int i = 0; i < prgCommon.programmingTbl.FormatTbl.Count; i++)
                  {
                    if (ichk == false)
                    {
                      if (prgTbl.Disp[pg].Disp[clm] == prgCommon.programmingTbl.FormatTbl[i].FmtID)
                      {
                        programGridView[2 + clm, ir + pg].Value = prgCommon.programmingTbl.FormatTbl[i].FmtDisp;
                        ichk = true;
                        break;
                      }
                    }
                  }
                  if (!ichk)
                  {
                    programGridView[2 + clm, ir + pg].Value = prgTbl.Disp[pg].Disp[clm];
                  }
                }
              }
            }
          }
        }
        else
        {
          // Without DispFlg 1 only the item name is written, after the one-row shift when in
          // column 2.
          programGridView[ic, ir].Value = prgitm.ItemName;
        }
        return;
      }
      else if ((prgitm.ItemType & 0x0020) == 0x0020)
      {//制御命令
        programGridView[ic, ir].Value = prgitm.ItemName;
        return;
      }
      else if ((prgitm.ItemType & 0x0040) == 0x0040)
      {//トランジション
        programGridView[ic, ir].Value = prgitm.ItemName;
        return;
      }
      // For variables, column 2 inserts a line holding "name=", columns 3 to 8 write the name
      // without shifting, and other columns get nothing.
      if (ic == 2)
      {//２列目は追加
        int dlycunt = 1;
        // With the grid's last row already in use, e.g. endLine equal to RowCount, nothing is
        // inserted.
        if (endLine + dlycunt > programGridView.RowCount)
          return;

        for (int i = endLine - 1; i >= ir; i--)
        {
          for (int j = 1; j < programGridView.ColumnCount; j++)
          {
            programGridView[j, (i + dlycunt)].Value = programGridView[j, i].Value;
            programGridView[j, i].Value = "";
          }
        }
        // Without groups, VariableTbl is indexed directly by the item's code; with groups, the
        // first entry matching both group number and code is used, and if none matches nothing is
        // written.
        if (!prgCommon.programmingTbl.ProgramSettingTbl.programTask.GroupExist)
        {
          programGridView[ic, ir].Value = prgCommon.programmingTbl.VariableTbl[(int)prgitm.VariableCode].Disp + "=";
        }
        else
        {
          foreach (VariableInfo valInfo in prgCommon.programmingTbl.VariableTbl)
          {
            if (valInfo.nGroupNo == prgitm.GroupNo && valInfo.Code == prgitm.variableCode)
            {
              programGridView[ic, ir].Value = valInfo.Disp + "=";
              break;
            }
          }
        }
      }
      else if (2 < ic && ic <= 8)
      {//９列目は、コンボで設定出来る為、無条件加算。2014.06.05 回エラー回避対応
        // Same lookup as for column 2, but with no "=" added and no row shift.
        if (!prgCommon.programmingTbl.ProgramSettingTbl.programTask.GroupExist)
        {
          programGridView[ic, ir].Value = prgCommon.programmingTbl.VariableTbl[(int)prgitm.VariableCode].Disp;
        }
        else
        {
          foreach (VariableInfo valInfo in prgCommon.programmingTbl.VariableTbl)
          {
            if (valInfo.nGroupNo == prgitm.GroupNo && valInfo.Code == prgitm.variableCode)
            {
              programGridView[ic, ir].Value = valInfo.Disp;
              break;
            }
          }
        }
      }
    }

    /// <summary>
    /// Works on programGridView, the grid last selected through the handlers.
    /// </summary>
    public int getEndLine()
    {
      return getEndLine(programGridView);
    }

    /// <summary>
    /// Delegates to the grid and also stores the result in prgCommon.Last_CNT as a short, so every
    /// caller updates Last_CNT.
    /// </summary>
    public int getEndLine(ProgrammingEditorGridView prgGrid)
    {
      int endLine = 0;

      endLine = prgGrid.getEndLine();

      prgCommon.Last_CNT = (short)endLine;

      return endLine;
    }

    /// <summary>
    /// Sets the frame caption to the editor caption followed by the device name in parentheses,
    /// e.g. "Caption(Name)", and uses the device icon or null.
    /// </summary>
    private void UpdateFrameTitle()
    {
      if (mEditorFrame == null) {
        return;
      }
      var name = mDevice != null ? mDevice.DisplayName : null;
      var icon = mDevice != null && mDevice.Information != null ?
        mDevice.Information.DeviceIcon : null;
      var title = Strings.ProgramEditorCaption;
      if (!String.IsNullOrEmpty(name)) {
        title = String.Concat(title, "(", name, ")");
      }
      mEditorFrame.Caption = title;
      mEditorFrame.Icon = icon;
    }

#region "IToolboxCategoryProvider"

    public IList<CategoryItem> Categories
    {
      get { return mCategories; }
    }

    public Control HeaderControl
    {
      get { return null; }
    }

    public Control FooterControl
    {
      get { return null; }
    }

    public int InitialCategoryIndex
    {
      get { return 0; }
    }

    /// <summary>
    /// Strips share the index of Categories; an index outside the array gives null.
    /// </summary>
    public Control GetCategoryControl(int index)
    {
      return (0 <= index && index < mToolStrip.Length) ? mToolStrip[index] : null;
    }

#endregion

#region "IToolboxCategoryProvider"
    #region "View"
      private void programmingEditorGridView1_CurrentCellChanged(object sender, EventArgs e)
      {
        currentCellChanged();
      }

      /// <summary>
      /// Runs when the current cell moves: it points programGridView and prgCommon.gridView at the
      /// selected tab's grid, hides and clears its combo box, then prepares the combo box or the
      /// read-only state for the new cell.
      /// </summary>
      private void currentCellChanged()
      {
        // Any exception in this body is caught and ignored, so the display stays as it was.
        try
        {
          programGridView = programGridViews[TaskTabControl.SelectedIndex];
          prgCommon.gridView = programGridView;
          ComboBox comBxTmp = GetComboBox(TaskTabControl.TabPages[TaskTabControl.SelectedIndex], "comboBox1");

          short _colIdx = (short)programGridView.CurrentCell.ColumnIndex;
          short _rowIdx = (short)programGridView.CurrentCell.RowIndex;
          comBxTmp.Visible = false;
          comBxTmp.Items.Clear();

          // In column 1, if getLineToPrgID does not return 1 for this row, the rows below are
          // checked until one returns 1 with a display type other than 0 or 1 and a label number
          // other than 2 or 4.
          if (_colIdx == 1)
          {
            short labelno;
            short cursornum;
            byte tmpdisptyp;
            bool bGoSub;
            short rtn = prgCommon.getLineToPrgID(_rowIdx, out labelno, out cursornum, out tmpdisptyp, 0, -1, out bGoSub, true);
            if (rtn != 1)
            {
              for (int i = _rowIdx + 1; i < programGridView.RowCount; i++)
              {
                rtn = prgCommon.getLineToPrgID((short)i, out labelno, out cursornum, out tmpdisptyp, 0, -1, out bGoSub, true);
                if (1 == rtn)
                {
                  if (0 != tmpdisptyp && 1 != tmpdisptyp && 2 != labelno && 4 != labelno)
                  {
                    break;
                  }
                }
              }
            }
          }
          else
          {
            string str = getGridViewToString((short)_colIdx, (short)_rowIdx);
            if (_colIdx == 2)
            {
              bool isVarOperator = prgCommon.CheckVarTo2Col();
              if (isVarOperator)
              {
                if (null != str
                  && str.EndsWith("="))
                {
                  str = str.Substring(0, str.Length - 1);
                }
              }
            }
            // If the column has a value list, the combo box is filled and the entry equal to the
            // cell's text is selected, after removing the trailing "=" in column 2 as in
            // ctlgItem_Click.
            List<string> comItems = prgCommon.setCombListAndButton((int)_colIdx);
            if (0 < comItems.Count)
            {
              comBxTmp.Items.Clear();
              comBxTmp.Text = comItems[0];
              int i;
              int selectPoint = 0;
              for (i = 0; i < comItems.Count; i++)
              {
                comBxTmp.Items.Add(comItems[i]);
                if (str == comItems[i])
                {
                  comBxTmp.Text = comItems[i];
                  selectPoint = i;
                }
              }

              comBxTmp.SelectedIndex = selectPoint;
              programGridView.DisplayComboBox();
            }
            else
            {
              // Without a list, a null value makes the cell read-only, an empty value is editable
              // only in column 9, and any other value is editable in columns above 0.
              string str2 = getGridViewToString((short)_colIdx, (short)_rowIdx);
              if (str2 == null)
              {
                programGridView.CurrentCell.ReadOnly = true;
              }
              else if (str2.Equals(""))
              {
                if (_colIdx == 9)
                {
                  programGridView.CurrentCell.ReadOnly = false;
                }
                else
                {
                  programGridView.CurrentCell.ReadOnly = true;
                }
              }
              else
              {
                if (_colIdx > 0)
                {
                  programGridView.CurrentCell.ReadOnly = false;
                }
              }
            }
          }


        }
        catch (Exception)
        {
        }
      }

      /// <summary>
      /// Reads the cell through the grid's getValue and returns its ToString.
      /// </summary>
      public string getGridViewToString(int ic, int ir)
      {
        return programGridView.getValue(ic, ir).ToString();
      }

    #endregion
#endregion

#region "IToolboxCategoryProvider"
    #region "ComboBox"

    /// <summary>
    /// Writes the committed combo entry into the current cell of programGridView, the grid set by
    /// the last cell change or toolbox click.
    /// </summary>
    private void comboBox1_SelectionChangeCommitted(object sender, EventArgs e)
      {
        ComboBox cb = (ComboBox)sender;

        short _colIdx = (short)programGridView.CurrentCell.ColumnIndex;
        short _rowIdx = (short)programGridView.CurrentCell.RowIndex;

        string cbstr = cb.SelectedItem.ToString();
        if (string.IsNullOrEmpty(cbstr) || cbstr.StartsWith("<") && cbstr.EndsWith(">") && cbstr.Length >= 3)
        {
          programGridView[_colIdx, _rowIdx].Value = null;
          return;
        }

        programGridView[_colIdx, _rowIdx].Value = cb.SelectedItem;

        // In column 2 a name found in any runListNames entry is written as is; otherwise a name
        // found in any ListNames entry gets "=" appended, so "A" becomes "A=".
        bool grpListchk = false;
        bool goroutnechk = false;
        if (_colIdx == 2)
        {
          for (int i = 0; i < prgCommon.ListTbl.Count; i++)
          {
            for (int j = 0; j < prgCommon.ListTbl[i].runListNames.Count; j++)
            {
              if (prgCommon.ListTbl[i].runListNames[j] == cb.SelectedItem.ToString())
              {
                grpListchk = true;
                break;
              }
            }
            if (grpListchk)
            {
              break;
            }
          }
          if (!grpListchk)
          {
            for (int i = 0; i < prgCommon.ListTbl.Count; i++)
            {
              for (int j = 0; j < prgCommon.ListTbl[i].ListNames.Count; j++)
              {
                if (prgCommon.ListTbl[i].ListNames[j] == cb.SelectedItem.ToString())
                {
                  goroutnechk = true;
                  break;
                }
              }
              if (goroutnechk)
              {
                break;
              }
            }
          }
        }
        if (goroutnechk)
        {
          programGridView[_colIdx, _rowIdx].Value = cb.SelectedItem + "=";
        }
        else
        {
          programGridView[_colIdx, _rowIdx].Value = cb.SelectedItem;
        }
        EndLineUpdate(TaskTabControl.SelectedIndex);
      }

      /// <summary>
      /// Copies the typed text into the current cell on every change; in column 3 it also calls
      /// setSubName, then updates the end line.
      /// </summary>
      private void comboBox1_TextUpdate(object sender, EventArgs e)
      {
        short _colIdx = (short)programGridView.CurrentCell.ColumnIndex;
        short _rowIdx = (short)programGridView.CurrentCell.RowIndex;

        programGridView[_colIdx, _rowIdx].Value = ((ComboBox)sender).Text;

        //短縮名取得
        if (_colIdx == 3)
        {
          prgCommon.setSubName();
        }
        EndLineUpdate(TaskTabControl.SelectedIndex);
      }

      /// <summary>
      /// EditStatus is true from the start of a cell edit until CellEndEdit clears it.
      /// </summary>
      private void programmingEditorGridView1_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
      {
        programGridView.EditStatus = true;
      }

      /// <summary>
      /// Acts on the grid's current cell rather than on the event's cell.
      /// </summary>
      private void programmingEditorGridView1_CellEndEdit(object sender, DataGridViewCellEventArgs e)
      {
        short _colIdx = (short)programGridView.CurrentCell.ColumnIndex;
        short _rowIdx = (short)programGridView.CurrentCell.RowIndex;

        // In column 1, a value starting with ";" after trimming colours the whole row green from
        // column 1 onwards; otherwise the value is stored trimmed and the row takes column 0's
        // colour. Either way setLabelName is then called.
        if (_colIdx == 1)
        {
          if (programGridView.getValue(_colIdx, _rowIdx).ToString().Trim().StartsWith(";"))
          {
            for (int i = 1; i < programGridView.ColumnCount; i++)
            {
              programGridView[i, (int)_rowIdx].Style.ForeColor = Color.ForestGreen;
            }
          }
          else
          {
            programGridView[_colIdx, _rowIdx].Value = programGridView.getValue(_colIdx, _rowIdx).ToString().Trim();
            for (int i = 1; i < programGridView.ColumnCount; i++)
            {
              programGridView[i, (int)_rowIdx].Style.ForeColor = programGridView[0, (int)_rowIdx].Style.ForeColor;
            }
          }

          prgCommon.setLabelName();
        }
        else if (_colIdx == 3)
        {
          //短縮名取得
          prgCommon.setSubName();
        }
        EndLineUpdate(TaskTabControl.SelectedIndex);

        programGridView.EditStatus = false;
      }
    #endregion
    #region "Setting"
      private void CalculationBtn_Click(object sender, EventArgs e)
      {
        CalculationRun();
      }
    #endregion
#endregion


  } // end class ProgrammingEditor
} // end namespace Draviria.MotorProgrammingUI
