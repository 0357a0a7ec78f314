/*
 * Finds and replaces text across the editor's nested tabs. A top-level programTabControl has a
 * program page (index 0) and a data page (index 1), and each holds a task TabControl of
 * DataGridViews. The search dialog callbacks compare the incoming dialog state with the stored
 * mFindReplaceDialogVO; when anything differs, or a grid in scope shows user activity, they
 * rebuild the match lists by scanning cells. Otherwise they step to the next unvisited match.
 * Matches live per function tab in mFindResultInfoList with an IsStayed flag per cell, while
 * mLastFindedPositionDictionary and mIsUserOperationDictionary record the last hit and edits since
 * then.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Jigfdt.Fdt100;
using Draviria.DeviceContainer;
using Syritia.Components;
using Syritia.UIFramework;
using Draviria.Integration;
using Draviria.IntegrationDomain;
using Draviria.IntegrationDomain.Event;
using Draviria.IntegrationUI;
using Draviria.IntegrationViews;
using Draviria.IntegrationViews.Commands;
using Draviria.Programming.Message;
using Draviria.MotorProgrammingCommon;
using Draviria.MotorProgrammingData;
using Draviria.MotorProgrammingInfo;
using Draviria.MotorProgrammingUI.Properties;
using Microsoft.VisualBasic.CompilerServices;
using Draviria.MotorProgrammingUI.FindReplace;
using Syritia.UIFramework.Navigation;
namespace Draviria.MotorProgrammingUI;

public partial class ProgrammingEditor : UserControl, IToolboxCategoryProvider, IProgramEditorControl, IEditorControl, ITransactionProvider, IEditCommand, IEditCutCommand, IEditCopyCommand, IEditPasteCommand, IEditInsertCommand, IEditDeleteCommand, IEditFindCommand, IEditReplaceCommand, IFilePrintCommand, IProgramCommand, IProgramCompileCommand, IProgramDownloadCommand, IProgramUploadCommand, IProgramCompileDownloadCommand, IProgramPasswordSetCommand, IProgramSaveCommand, IProgramLoadCommand, IProgramClearCommand, IProgramRunCommand, IProgramContinueCommand, IProgramStopCommand, IProgramNewCommand, IProgramAddCommand, IProgramDelCommand, IProgramImportCommand, IProgramExportCommand, IJumpableUri
{
	/// <summary>
	/// Builds the dialog's startup state: name/caption pairs for both function pages, the current
	/// target, which dialog tab opens first, and the selected grid's current cell text as the
	/// default search string when that cell holds a value.
	/// </summary>
	private SearchDialogCreateInfo CreateSearchDialogCreateInfo(bool isSearch)
	{
		SearchDialogCreateInfo result = new SearchDialogCreateInfo();
		result.Callbacks = mFindReplaceCallbackList;
		result.ProgramTabNameList = GetTaskTabName(programTabControl.TabPages[0]);
		result.DataTabNameList = GetTaskTabName(programTabControl.TabPages[1]);
		result.Target = GetTarget();
		result.IsSearchTabSelected = isSearch;
		TabControl tabControl = GetTabControl(programTabControl.SelectedTab);
		DataGridView dataGridView = GetDataGridView(tabControl.SelectedTab);
		DataGridViewCell currentCell = dataGridView.CurrentCell;
		if (currentCell.Value != null)
		{
			result.SearchStirng = currentCell.Value.ToString();
		}
		return result;
	}

	/// <summary>
	/// Starts from "AllPrograms" for page 0 or "AllDatas" for any other page, then narrows to the
	/// selected task tab's Name when the page has more than one task; e.g. page 1 with one task
	/// gives "AllDatas", with three tasks gives the selected tab's Name.
	/// </summary>
	private string GetTarget()
	{
		string text = "";
		int selectedIndex = programTabControl.SelectedIndex;
		if (selectedIndex == 0)
		{
			text = "AllPrograms";
		}
		else
		{
			text = "AllDatas";
		}
		TabPage tabPage = programTabControl.TabPages[selectedIndex];
		TabControl tabControl = GetTabControl(tabPage);
		if (tabControl.TabCount > 1)
		{
			text = tabControl.SelectedTab.Name;
		}
		return text;
	}

	/// <summary>
	/// Keeps the visible tabs in step with the dialog's target; a single-task target also selects
	/// that task tab inside its function page.
	/// </summary>
	private void CheckedChangedCallback(FindReplaceDialogVO findReplaceDialogVO)
	{
		string findTarget = findReplaceDialogVO.GetFindTarget();
		int belongFunctionTabIndex = GetBelongFunctionTabIndex(findTarget);
		programTabControl.SelectedIndex = belongFunctionTabIndex;
		if (findTarget != "AllPrograms" && findTarget != "AllDatas")
		{
			TabControl tabControl = GetTabControl(programTabControl.TabPages[belongFunctionTabIndex]);
			int belongTaskTabIndex = GetBelongTaskTabIndex(findTarget, tabControl);
			tabControl.SelectedIndex = belongTaskTabIndex;
		}
	}

	/// <summary>
	/// Name is the identifier used as a find target and as a dictionary key, while Text is the
	/// caption shown to the user.
	/// </summary>
	private List<KeyValuePair<string, string>> GetTaskTabName(TabPage tabPage)
	{
		List<KeyValuePair<string, string>> list = new List<KeyValuePair<string, string>>();
		TabControl tabControl = GetTabControl(tabPage);
		foreach (TabPage tabPage2 in tabControl.TabPages)
		{
			list.Add(new KeyValuePair<string, string>(tabPage2.Name, tabPage2.Text));
		}
		return list;
	}

	/// <summary>
	/// Evaluates IsNewFind before overwriting mFindReplaceDialogVO, because the comparison needs
	/// the previous state; a rescan also drops any pending replace target, since its indices no
	/// longer apply.
	/// </summary>
	private void QuickFindExcuteCallback(FindReplaceDialogVO findReplaceDialogVO)
	{
		bool flag = IsNewFind(mFindReplaceDialogVO, findReplaceDialogVO);
		mFindReplaceDialogVO = new FindReplaceDialogVO(findReplaceDialogVO);
		if (flag)
		{
			ReadyFind(findReplaceDialogVO);
			FindExecute(findReplaceDialogVO);
			mReplaceTargetCell = default(KeyValuePair<string, FindedPositionCellInfo>);
		}
		// The hit is recorded under its task tab name so the next call can tell whether the user
		// moved away from it or changed its text.
		mReplaceTargetCell = DisplayQuickFindResults(findReplaceDialogVO, mFindPrivateCallbackList);
		if (!string.IsNullOrEmpty(mReplaceTargetCell.Key))
		{
			mLastFindedPositionDictionary[mReplaceTargetCell.Key] = new FindedPositionCellInfo(mReplaceTargetCell.Value);
		}
	}

	/// <summary>
	/// Returns true when there was no earlier search, when any search string, replace string or
	/// target differs, or when a grid in scope shows user activity; a whole-page target checks
	/// every task grid on that page, and a task target checks only its own grid.
	/// </summary>
	private bool IsNewFind(FindReplaceDialogVO oldVO, FindReplaceDialogVO newVO)
	{
		bool result = false;
		if (oldVO == null)
		{
			result = true;
		}
		else
		{
			if (oldVO.FindDialogVO.SearchStirng != newVO.FindDialogVO.SearchStirng)
			{
				return true;
			}
			if (oldVO.FindDialogVO.SearchTarget != newVO.FindDialogVO.SearchTarget)
			{
				return true;
			}
			if (oldVO.ReplaceDialogVO.SearchStirng != newVO.ReplaceDialogVO.SearchStirng)
			{
				return true;
			}
			if (oldVO.ReplaceDialogVO.ReplaceStirng != newVO.ReplaceDialogVO.ReplaceStirng)
			{
				return true;
			}
			if (oldVO.ReplaceDialogVO.SearchTarget != newVO.ReplaceDialogVO.SearchTarget)
			{
				return true;
			}
			string findTarget = newVO.GetFindTarget();
			if (findTarget == "AllPrograms" || findTarget == "AllDatas")
			{
				int belongFunctionTabIndex = GetBelongFunctionTabIndex(findTarget);
				TabControl tabControl = GetTabControl(programTabControl.TabPages[belongFunctionTabIndex]);
				foreach (TabPage tabPage in tabControl.TabPages)
				{
					bool flag = IsUserOperationPerformedOnDataGridView(tabPage);
					if (flag)
					{
						result = true;
						break;
					}
				}
			}
			else
			{
				int belongFunctionTabIndex2 = GetBelongFunctionTabIndex(findTarget);
				TabControl tabControl2 = GetTabControl(programTabControl.TabPages[belongFunctionTabIndex2]);
				int belongTaskTabIndex = GetBelongTaskTabIndex(findTarget, tabControl2);
				TabPage tabPage2 = tabControl2.TabPages[belongTaskTabIndex];
				bool flag2 = IsUserOperationPerformedOnDataGridView(tabPage2);
				if (flag2)
				{
					result = true;
				}
			}
		}
		return result;
	}

	/// <summary>
	/// Reports activity when the grid's edit flag is set, or when a hit was recorded and the
	/// current cell differs from it in column, row or text; e.g. last hit (2,5) "MOVA 10" now
	/// reading "MOVA 20" gives true. Both dictionaries must already hold this grid's Name and tab's
	/// Name, since the indexer throws KeyNotFoundException otherwise.
	/// </summary>
	private bool IsUserOperationPerformedOnDataGridView(TabPage tabPage)
	{
		bool result = false;
		DataGridView dataGridView = GetDataGridView(tabPage);
		DataGridViewCell currentCell = dataGridView.CurrentCell;
		if (mIsUserOperationDictionary[dataGridView.Name])
		{
			result = true;
		}
		else
		{
			FindedPositionCellInfo findedPositionCellInfo = mLastFindedPositionDictionary[tabPage.Name];
			Point cellPoint = findedPositionCellInfo.CellPoint;
			// Negative coordinates mean no hit has been recorded for this tab, so only the edit
			// flag counts.
			if (cellPoint.X >= 0 && cellPoint.Y >= 0)
			{
				Point currentCellAddress = dataGridView.CurrentCellAddress;
				if (currentCellAddress.X != cellPoint.X)
				{
					result = true;
					return result;
				}
				if (currentCellAddress.Y != cellPoint.Y)
				{
					result = true;
					return result;
				}
				string text = "";
				if (currentCell.Value != null)
				{
					text = currentCell.Value.ToString();
				}
				if (text != findedPositionCellInfo.Text)
				{
					result = true;
					return result;
				}
			}
		}
		return result;
	}

	/// <summary>
	/// Runs the initializers for the shared find state before any scan; FindExecute indexes
	/// mFindResultInfoList and appends to its cell lists, so it must follow this. Clearing
	/// mIsAllQuickFinded makes the next display start a fresh cycle.
	/// </summary>
	private void ReadyFind(FindReplaceDialogVO findReplaceDialogVO)
	{
		InitializeFindResultInfoList();
		InitializeLastFindedPositionDictionary();
		InitializeIsUserOperationDictionary();
		mIsAllQuickFinded = false;
	}

	/// <summary>
	/// An empty or null find string scans nothing and returns false; otherwise it scans every task
	/// grid of one function page, or just the named task grid. InfoList entries are taken in the
	/// same order as the task tabs.
	/// </summary>
	private bool FindExecute(FindReplaceDialogVO findReplaceDialogVO)
	{
		bool result = false;
		string findString = findReplaceDialogVO.GetFindString();
		if (!string.IsNullOrEmpty(findString))
		{
			string findTarget = findReplaceDialogVO.GetFindTarget();
			if (findTarget == "AllPrograms" || findTarget == "AllDatas")
			{
				int belongFunctionTabIndex = GetBelongFunctionTabIndex(findTarget);
				TabControl tabControl = GetTabControl(programTabControl.TabPages[belongFunctionTabIndex]);
				FindResultInfo findResultInfo = mFindResultInfoList[belongFunctionTabIndex];
				for (int i = 0; i < tabControl.TabPages.Count; i++)
				{
					TabPage tabPage = tabControl.TabPages[i];
					DataGridView dataGridView = GetDataGridView(tabPage);
					TaskFindResultInfo taskFindResultInfo = findResultInfo.InfoList[i];
					result = FindProcessing(taskFindResultInfo, findString, dataGridView);
				}
			}
			else
			{
				int belongFunctionTabIndex2 = GetBelongFunctionTabIndex(findTarget);
				TabControl tabControl2 = GetTabControl(programTabControl.TabPages[belongFunctionTabIndex2]);
				int belongTaskTabIndex = GetBelongTaskTabIndex(findTarget, tabControl2);
				TabPage tabPage2 = tabControl2.TabPages[belongTaskTabIndex];
				DataGridView dataGridView2 = GetDataGridView(tabPage2);
				TaskFindResultInfo taskFindResultInfo2 = mFindResultInfoList[belongFunctionTabIndex2].InfoList[belongTaskTabIndex];
				result = FindProcessing(taskFindResultInfo2, findString, dataGridView2);
			}
		}
		return result;
	}

	/// <summary>
	/// Scans row-major, skipping column 0, and adds an unvisited entry (X = column, Y = row) for
	/// each cell whose text contains findString as a case-sensitive, culture-sensitive substring.
	/// For example, "AB" at column 1 row 0 and column 2 row 1 yields [(1,0),(2,1)]. The return
	/// counts every entry in the list, including ones already present.
	/// </summary>
	private bool FindProcessing(TaskFindResultInfo taskFindResultInfo, string findString, DataGridView gridView)
	{
		for (int i = 0; i < gridView.Rows.Count; i++)
		{
			for (int j = 1; j < gridView.Columns.Count; j++)
			{
				DataGridViewCell dataGridViewCell = gridView[j, i];
				if (dataGridViewCell.Value == null)
				{
					continue;
				}
				string text = dataGridViewCell.Value.ToString();
				if (!string.IsNullOrEmpty(text) && text.IndexOf(findString) >= 0)
				{
					taskFindResultInfo.CellList.Add(new CellFindResultInfo(isStayed: false, new Point(j, i)));
				}
			}
		}
		bool result = false;
		if (0 < taskFindResultInfo.CellList.Count)
		{
			result = true;
		}
		return result;
	}

	/// <summary>
	/// Switches to the target's function page and reports "not found" when no task on that page has
	/// a match; it returns a default pair (null Key) in that case. Otherwise whole-page targets use
	/// the cycling display and single-task targets the once display.
	/// </summary>
	private KeyValuePair<string, FindedPositionCellInfo> DisplayQuickFindResults(FindReplaceDialogVO findReplaceDialogVO, List<FindReplacePrivateCallback> callBacks)
	{
		KeyValuePair<string, FindedPositionCellInfo> result = default(KeyValuePair<string, FindedPositionCellInfo>);
		string findTarget = findReplaceDialogVO.GetFindTarget();
		int belongFunctionTabIndex = GetBelongFunctionTabIndex(findTarget);
		programTabControl.SelectedIndex = belongFunctionTabIndex;
		FindResultInfo findResultInfo = mFindResultInfoList[belongFunctionTabIndex];
		if (!findResultInfo.IsFind())
		{
			MessageBox.Show(Messages.IMsg_NotFondString, findReplaceDialogVO.FormName, MessageBoxButtons.OK);
		}
		else
		{
			TabControl taskTabControl = GetTabControl(programTabControl.TabPages[belongFunctionTabIndex]);
			result = ((!(findTarget == "AllPrograms") && !(findTarget == "AllDatas")) ? QuickFindResultsTaskOnceDisplay(findReplaceDialogVO, taskTabControl, findResultInfo, callBacks) : QuickFindResultsTaskRepeatDisplay(findReplaceDialogVO, taskTabControl, findResultInfo, callBacks));
		}
		return result;
	}

	/// <summary>
	/// Visits task tabs starting at the selected one and wrapping to 0 after the last. In each tab
	/// it locates an unvisited match from the current cell, moves to it, opens it for editing,
	/// marks it visited and returns its tab name, text and cell. Once every match on the page is
	/// visited, it shows "finished", hands the result info and task control to callBacks[0], and
	/// sets mIsAllQuickFinded.
	/// </summary>
	private KeyValuePair<string, FindedPositionCellInfo> QuickFindResultsTaskRepeatDisplay(FindReplaceDialogVO findReplaceDialogVO, TabControl taskTabControl, FindResultInfo findResultInfo, List<FindReplacePrivateCallback> callBacks)
	{
		KeyValuePair<string, FindedPositionCellInfo> result = default(KeyValuePair<string, FindedPositionCellInfo>);
		int num = taskTabControl.SelectedIndex;
		bool flag = true;
		bool flag2 = false;
		while (flag)
		{
			if (findResultInfo.IsAllStayed())
			{
				MessageBox.Show(Messages.IMsg_FindFinished, findReplaceDialogVO.FormName, MessageBoxButtons.OK);
				List<object> list = new List<object>();
				list.Add(findResultInfo);
				list.Add(taskTabControl);
				callBacks[0].Invoke(findReplaceDialogVO, list);
				mIsAllQuickFinded = true;
				break;
			}
			TabPage tabPage = taskTabControl.TabPages[num];
			DataGridView dataGridView = GetDataGridView(tabPage);
			Point point;
			if (flag2)
			{
				// After switching tabs the search restarts from column 1, row 0, the first cell
				// FindProcessing examines.
				point = new Point(1, 0);
				flag2 = false;
			}
			else
			{
				point = dataGridView.CurrentCellAddress;
			}
			TaskFindResultInfo taskFindResultInfo = findResultInfo.InfoList[num];
			int notStayPosition = taskFindResultInfo.GetNotStayPosition(point, taskRepeatFlag: true);
			// When the previous call completed a cycle, the position is advanced once more so the
			// match the cursor already sits on is not shown again.
			if (notStayPosition >= 0 && mIsAllQuickFinded)
			{
				notStayPosition = taskFindResultInfo.GetNextNotStayPositionOneDirection(notStayPosition);
			}
			// No usable match in this task: move to the next tab, wrapping to the first, and
			// search it from its top.
			if (notStayPosition < 0)
			{
				if (num < taskTabControl.TabPages.Count - 1)
				{
					num++;
				}
				else
				{
					num = 0;
				}
				flag2 = true;
				mIsAllQuickFinded = false;
				continue;
			}
			bool flag3 = true;
			// Walks the cell list circularly from the start index until an unvisited entry is
			// found; if the task has none left, it moves on to the next tab.
			while (flag3)
			{
				if (taskFindResultInfo.IsAllStayed())
				{
					if (num < taskTabControl.TabPages.Count - 1)
					{
						num++;
					}
					else
					{
						num = 0;
					}
					flag3 = false;
					flag2 = true;
					mIsAllQuickFinded = false;
					break;
				}
				CellFindResultInfo cellFindResultInfo = taskFindResultInfo.CellList[notStayPosition];
				if (!cellFindResultInfo.IsStayed)
				{
					Point cell = cellFindResultInfo.Cell;
					dataGridView.CurrentCell = dataGridView[cell.X, cell.Y];
					dataGridView.BeginEdit(selectAll: false);
					// The task tab is selected after the cell is set so the user sees the grid
					// that holds the hit.
					taskTabControl.SelectedIndex = num;
					taskFindResultInfo.CellList[notStayPosition].IsStayed = true;
					string text = dataGridView.CurrentCell.Value.ToString();
					result = new KeyValuePair<string, FindedPositionCellInfo>(tabPage.Name, new FindedPositionCellInfo(text, cell));
					flag = false;
					mIsAllQuickFinded = false;
					break;
				}
				if (notStayPosition < taskFindResultInfo.CellList.Count - 1)
				{
					notStayPosition++;
				}
				else
				{
					notStayPosition = 0;
				}
			}
			// Clears the grid's edit flag after the find moved its selection, so later IsNewFind
			// checks rely on the recorded hit position.
			mIsUserOperationDictionary[dataGridView.Name] = false;
		}
		return result;
	}

	/// <summary>
	/// Single-task form of the cycling display: it stays on the target's task tab and uses a
	/// two-way search for the next unvisited entry after a completed cycle. A negative start, or a
	/// task whose matches are all visited, shows "finished" and invokes callBacks[0] with the
	/// result info and task control.
	/// </summary>
	private KeyValuePair<string, FindedPositionCellInfo> QuickFindResultsTaskOnceDisplay(FindReplaceDialogVO findReplaceDialogVO, TabControl taskTabControl, FindResultInfo findResultInfo, List<FindReplacePrivateCallback> callBacks)
	{
		KeyValuePair<string, FindedPositionCellInfo> result = default(KeyValuePair<string, FindedPositionCellInfo>);
		string findTarget = findReplaceDialogVO.GetFindTarget();
		int belongTaskTabIndex = GetBelongTaskTabIndex(findTarget, taskTabControl);
		taskTabControl.SelectedIndex = belongTaskTabIndex;
		TabPage tabPage = taskTabControl.TabPages[belongTaskTabIndex];
		DataGridView dataGridView = GetDataGridView(tabPage);
		Point currentCellAddress = dataGridView.CurrentCellAddress;
		TaskFindResultInfo taskFindResultInfo = findResultInfo.InfoList[belongTaskTabIndex];
		int notStayPosition = taskFindResultInfo.GetNotStayPosition(currentCellAddress, taskRepeatFlag: false);
		if (notStayPosition >= 0 && mIsAllQuickFinded)
		{
			notStayPosition = taskFindResultInfo.GetNextNotStayPositionBothDirection(notStayPosition, true);
		}
		if (notStayPosition < 0)
		{
			MessageBox.Show(Messages.IMsg_FindFinished, findReplaceDialogVO.FormName, MessageBoxButtons.OK);
			List<object> list = new List<object>();
			list.Add(findResultInfo);
			list.Add(taskTabControl);
			callBacks[0].Invoke(findReplaceDialogVO, list);
			mIsAllQuickFinded = true;
		}
		else
		{
			bool flag = true;
			while (flag)
			{
				if (taskFindResultInfo.IsAllStayed())
				{
					MessageBox.Show(Messages.IMsg_FindFinished, findReplaceDialogVO.FormName, MessageBoxButtons.OK);
					flag = false;
					List<object> list2 = new List<object>();
					list2.Add(findResultInfo);
					list2.Add(taskTabControl);
					callBacks[0].Invoke(findReplaceDialogVO, list2);
					mIsAllQuickFinded = true;
					// With flag cleared, continue ends the loop, leaving result as the default
					// pair.
					continue;
				}
				CellFindResultInfo cellFindResultInfo = taskFindResultInfo.CellList[notStayPosition];
				if (!cellFindResultInfo.IsStayed)
				{
					Point cell = cellFindResultInfo.Cell;
					dataGridView.CurrentCell = dataGridView[cell.X, cell.Y];
					dataGridView.CurrentCell.DataGridView.BeginEdit(selectAll: false);
					taskFindResultInfo.CellList[notStayPosition].IsStayed = true;
					string text = dataGridView.CurrentCell.Value.ToString();
					result = new KeyValuePair<string, FindedPositionCellInfo>(tabPage.Name, new FindedPositionCellInfo(text, cell));
					mIsAllQuickFinded = false;
					break;
				}
				// Circular step over the cell list: after the last index the search wraps to 0.
				if (notStayPosition < taskFindResultInfo.CellList.Count - 1)
				{
					notStayPosition++;
				}
				else
				{
					notStayPosition = 0;
				}
			}
		}
		mIsUserOperationDictionary[dataGridView.Name] = false;
		return result;
	}

	/// <summary>
	/// The two reserved names map directly to pages 0 and 1; any other name is matched against the
	/// task tab Names of each page in order, e.g. a task named "Task3" on the data page gives 1. It
	/// returns -1 when no task tab carries that name.
	/// </summary>
	private int GetBelongFunctionTabIndex(string target)
	{
		int result = -1;
		if (target == "AllPrograms")
		{
			result = 0;
		}
		else if (target == "AllDatas")
		{
			result = 1;
		}
		else
		{
			bool flag = false;
			int num = 0;
			while (true)
			{
				if (num < programTabControl.TabPages.Count)
				{
					TabPage tabPage = programTabControl.TabPages[num];
					TabControl tabControl = GetTabControl(tabPage);
					foreach (TabPage tabPage2 in tabControl.TabPages)
					{
						if (tabPage2.Name == target)
						{
							result = num;
							flag = true;
							break;
						}
					}
					if (!flag)
					{
						num++;
						continue;
					}
				}
				break;
			}
		}
		return result;
	}

	/// <summary>
	/// Returns the index of the first task tab whose Name equals target, or -1 when none does.
	/// </summary>
	private int GetBelongTaskTabIndex(string target, TabControl tabControl)
	{
		int result = -1;
		int num = 0;
		while (true)
		{
			if (num < tabControl.TabPages.Count)
			{
				TabPage tabPage = tabControl.TabPages[num];
				if (tabPage.Name == target)
				{
					result = num;
					break;
				}
				num++;
				continue;
			}
			break;
		}
		return result;
	}

	/// <summary>
	/// Callback run when a cycle finishes: it clears every visited flag so the next quick find can
	/// show the matches again; the current cell address it reads is discarded.
	/// </summary>
	private void FindAllStayedExcute(FindReplaceDialogVO findReplaceDialogVO, List<object> parameters)
	{
		FindResultInfo findResultInfo = (FindResultInfo)parameters[0];
		UpdateFindResultInfoAllFalse(findResultInfo);
		TabControl tabControl = (TabControl)parameters[1];
		_ = GetDataGridView(tabControl.SelectedTab).CurrentCellAddress;
	}

	private void UpdateFindResultInfoAllFalse(FindResultInfo findResultInfo)
	{
		findResultInfo.UpdateAllFalse();
	}

	private void SetStayedResultInfo(FindResultInfo findResultInfo, int index, Point point)
	{
		findResultInfo.SetStayed(index, point);
	}

	/// <summary>
	/// Any value change marks the grid as user-edited, which forces a rescan on the next find; it
	/// also clears the compile-success state and marks the program dirty.
	/// </summary>
	private void DataGridView_CellValueChanged(object sender, DataGridViewCellEventArgs e)
	{
		DataGridView dataGridView = (DataGridView)sender;
		mIsUserOperationDictionary[dataGridView.Name] = true;
		C_Compile_OK = false;
		isProgramDirty = true;
	}

	void IEditReplaceCommand.Execute()
	{
		editReplaceCommand();
	}

	/// <summary>
	/// Clears the recorded hit positions, then opens the dialog modelessly on its replace tab as a
	/// form owned by the editor's form.
	/// </summary>
	private void editReplaceCommand()
	{
		InitializeLastFindedPositionDictionary();
		SearchDialogCreateInfo creaetInfo = CreateSearchDialogCreateInfo(isSearch: false);
		searchDlg = SearchDialog.Create(creaetInfo);
		mMyControl.FindForm().AddOwnedForm(searchDlg);
		searchDlg.Show();
	}

	/// <summary>
	/// Replace is offered only while the selected task's grid has focus.
	/// </summary>
	CommandStates IEditReplaceCommand.GetCommandState()
	{
		TabControl tabControl = GetTabControl(programTabControl.SelectedTab);
		DataGridView dataGridView = GetDataGridView(tabControl.SelectedTab);
		CommandStates result = (((!dataGridView.Focused)) ? CommandStates.Disabled : CommandStates.Enabled);
		return result;
	}

	/// <summary>
	/// The first call after a rescan only finds and selects a match, storing it in
	/// mReplaceTargetCell; the next call replaces in that cell and then moves to the following
	/// match. The replace path runs only when some match on the target's page has been visited;
	/// otherwise it falls back to a plain find.
	/// </summary>
	private void IndividualReplaceExcuteCallback(FindReplaceDialogVO findReplaceDialogVO)
	{
		bool flag = IsNewFind(mFindReplaceDialogVO, findReplaceDialogVO);
		mFindReplaceDialogVO = new FindReplaceDialogVO(findReplaceDialogVO);
		if (flag)
		{
			ReadyFind(findReplaceDialogVO);
			FindExecute(findReplaceDialogVO);
			mReplaceTargetCell = default(KeyValuePair<string, FindedPositionCellInfo>);
		}
		if (string.IsNullOrEmpty(mReplaceTargetCell.Key))
		{
			mReplaceTargetCell = DisplayQuickFindResults(findReplaceDialogVO, mFindPrivateCallbackList);
		}
		else
		{
			int belongFunctionTabIndex = GetBelongFunctionTabIndex(mReplaceTargetCell.Key);
			FindResultInfo findResultInfo = mFindResultInfoList[belongFunctionTabIndex];
			if (findResultInfo.IsEvenOneStayed())
			{
				TabControl tabControl = GetTabControl(programTabControl.TabPages[belongFunctionTabIndex]);
				int belongTaskTabIndex = GetBelongTaskTabIndex(mReplaceTargetCell.Key, tabControl);
				TabPage tabPage = tabControl.TabPages[belongTaskTabIndex];
				DataGridView dataGridView = GetDataGridView(tabPage);
				string findString = findReplaceDialogVO.GetFindString();
				string replaceStirng = findReplaceDialogVO.GetReplaceStirng();
				// The handler is detached during the programmatic replace, so this change does not
				// set the edit flag that would make IsNewFind rebuild the lists.
				dataGridView.CellValueChanged -= DataGridView_CellValueChanged;
				string text = ExcuteReplaceOnTargetCell(findString, replaceStirng, dataGridView, mReplaceTargetCell.Value.CellPoint);
				dataGridView.CellValueChanged += DataGridView_CellValueChanged;
				mLastFindedPositionDictionary[tabPage.Name] = new FindedPositionCellInfo(text, dataGridView.CurrentCellAddress);
				// A match stays in the list if the new text still contains the search string; e.g.
				// replacing "1" with "11" in "MOV 1" keeps it, while replacing "10" with "20" in
				// "MOV 10" removes it.
				DeleteTaskFindResultInfo(findString, text, findResultInfo, belongTaskTabIndex, dataGridView.CurrentCellAddress);
				mReplaceTargetCell = DisplayQuickFindResults(findReplaceDialogVO, mReplacePrivateCallbackList);
			}
			else
			{
				mReplaceTargetCell = DisplayQuickFindResults(findReplaceDialogVO, mFindPrivateCallbackList);
			}
		}
		if (!string.IsNullOrEmpty(mReplaceTargetCell.Key))
		{
			mLastFindedPositionDictionary[mReplaceTargetCell.Key] = new FindedPositionCellInfo(mReplaceTargetCell.Value);
		}
	}

	/// <summary>
	/// Replaces every occurrence in the current cell with string.Replace, writes the result back
	/// and returns it; the cell value must be non-null.
	/// </summary>
	private string ExcuteReplaceOnCurrentCell(string findString, string replaceString, DataGridView dataGridView)
	{
		string text = dataGridView.CurrentCell.Value.ToString();
		string text2 = text.Replace(findString, replaceString);
		dataGridView.CurrentCell.Value = text2;
		return text2;
	}

	/// <summary>
	/// Removes the cell's entry from the given task's match list once the replaced text no longer
	/// contains findString.
	/// </summary>
	private void DeleteTaskFindResultInfo(string findString, string replacedString, FindResultInfo findResultInfo, int taskTabIndex, Point cellPoint)
	{
		if (replacedString.IndexOf(findString) < 0)
		{
			TaskFindResultInfo taskFindResultInfo = findResultInfo.InfoList[taskTabIndex];
			taskFindResultInfo.Remove(cellPoint);
		}
	}

	/// <summary>
	/// Same rule as the overload above, applied to a task result already in hand.
	/// </summary>
	private void DeleteTaskFindResultInfo(string findString, string replacedString, TaskFindResultInfo taskFindResultInfo, Point cellPoint)
	{
		if (replacedString.IndexOf(findString) < 0)
		{
			taskFindResultInfo.Remove(cellPoint);
		}
	}

	/// <summary>
	/// Replace callback: the cast of parameters[0] throws InvalidCastException unless it is a
	/// FindResultInfo; it then rebuilds all match lists from the current dialog state, so visited
	/// flags start over.
	/// </summary>
	private void ReplaceAllStayedExcute(FindReplaceDialogVO findReplaceDialogVO, List<object> parameters)
	{
		_ = (FindResultInfo)parameters[0];
		ReadyFind(findReplaceDialogVO);
		FindExecute(findReplaceDialogVO);
	}

	/// <summary>
	/// Find-all always rescans, replaces the message log with the new results and clears the
	/// pending replace target, so the next individual replace begins with a find.
	/// </summary>
	private void AllFindExcuteCallback(FindReplaceDialogVO findReplaceDialogVO)
	{
		ReadyFind(findReplaceDialogVO);
		FindExecute(findReplaceDialogVO);
		ClearMessageLog();
		OutputFindResuts(findReplaceDialogVO);
		mReplaceTargetCell = default(KeyValuePair<string, FindedPositionCellInfo>);
	}

	private void OutputFindResuts(FindReplaceDialogVO findReplaceDialogVO)
	{
		string findTarget = findReplaceDialogVO.GetFindTarget();
		if (findTarget == "AllPrograms" || findTarget == "AllDatas")
		{
			AllTaskOutputFindResuts(findReplaceDialogVO, findTarget);
		}
		else
		{
			IndividualTaskOutputFindResuts(findReplaceDialogVO, findTarget);
		}
	}

	/// <summary>
	/// Writes the device name and search string, then builds a path prefix from URI, the program's
	/// display name and the page caption. It extends the prefix with each task caption and passes
	/// it to the per-task line writer, whose returned counts are summed; e.g. tasks with 2 and 3
	/// hits report 5.
	/// </summary>
	private void AllTaskOutputFindResuts(FindReplaceDialogVO findReplaceDialogVO, string target)
	{
		string text = string.Format(Strings.DeviceName, DeviceNameLbl.Text);
		string text2 = string.Format(Strings.FindString, findReplaceDialogVO.GetFindString());
		Message(text);
		Message(text2);
		int belongFunctionTabIndex = GetBelongFunctionTabIndex(target);
		TabControl tabControl = GetTabControl(programTabControl.TabPages[belongFunctionTabIndex]);
		FindResultInfo findResultInfo = mFindResultInfoList[belongFunctionTabIndex];
		StringBuilder stringBuilder = new StringBuilder(URI);
		stringBuilder.Append("/");
		stringBuilder.Append(ProgramData.DisplayName);
		stringBuilder.Append("/");
		stringBuilder.Append(programTabControl.TabPages[belongFunctionTabIndex].Text);
		stringBuilder.Append("/");
		int num = 0;
		for (int i = 0; i < tabControl.TabPages.Count; i++)
		{
			TaskFindResultInfo taskFindResultInfo = findResultInfo.InfoList[i];
			TabPage tabPage = tabControl.TabPages[i];
			DataGridView dataGridView = GetDataGridView(tabPage);
			StringBuilder stringBuilder2 = new StringBuilder(stringBuilder.ToString());
			stringBuilder2.Append(tabControl.TabPages[i].Text);
			stringBuilder2.Append("/");
			num += OutputFindResutsOneLineStringList(dataGridView, belongFunctionTabIndex, stringBuilder2.ToString(), taskFindResultInfo);
		}
		string text3 = string.Format(Strings.AllFindCount, num.ToString());
		Message(text3);
	}
}
