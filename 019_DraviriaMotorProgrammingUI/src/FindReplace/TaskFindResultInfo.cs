/*
 * Holds the matched cells of one task as points (X is the column, Y the row), each with a visited
 * flag, and chooses which unvisited match a find step moves to. GetNotStayPosition looks for an
 * unvisited match at or after the current cell and, when asked, wraps to matches before it. The
 * two GetNextNotStayPosition methods step forward from a list index, and only one of them wraps to
 * the start. Each scan returns the first index in list order that passes, which is the nearest
 * match only when CellList is in row-then-column order.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

namespace Draviria.MotorProgrammingUI.FindReplace
{
    public class TaskFindResultInfo
    {
        public bool IsStayed;
        public List<CellFindResultInfo> CellList;

        public TaskFindResultInfo()
        {
            IsStayed = false;
            CellList = new List<CellFindResultInfo>();
        }

        public TaskFindResultInfo(bool isStayed, List<CellFindResultInfo> cellList)
        {
            this.IsStayed = isStayed;
            CellList = cellList;
        }

        /// <summary>
        /// Collects the cells still unvisited, so an empty CellList gives true.
        /// </summary>
        public bool IsAllStayed()
        {
            bool retFlag = true;

            List<CellFindResultInfo> cellList;
            cellList = CellList.FindAll(list => list.IsStayed == false);
            if (cellList.Count > 0)
            {
                retFlag = false;
            }
            return retFlag;
        }

        /// <summary>
        /// The first pass accepts an unvisited cell on the current row at or right of
        /// currnetCell.X, or on any later row. For example, with the current cell at (X 3, Y 2), a
        /// cell at (5, 2) passes the first pass, while one at (1, 2) can only be chosen by the
        /// second pass.
        /// </summary>
        public int GetNotStayPosition(Point currnetCell, bool taskRepeatFlag)
        {
            int notStayPositon = -1;

            for (int cellIndex = 0; cellIndex < CellList.Count; cellIndex++)
            {
                CellFindResultInfo info = CellList[cellIndex];
                if (!info.IsStayed)
                {
                    Point findPoint = info.Cell;
                    if ((currnetCell.Y == findPoint.Y  //カレントセルより右側にある
                        && currnetCell.X <= findPoint.X)  
                    || (currnetCell.Y < findPoint.Y))  //カレントセルより下側の行にある
                    {
                        notStayPositon = cellIndex;
                        break;
                    }
                }
            }

            // The wrap-around pass runs only when nothing lies ahead and taskRepeatFlag is false.
            // It takes cells above the current row or left of it on the same row, and otherwise -1
            // is returned.
            if ((notStayPositon == -1) && (!taskRepeatFlag))
            {//かつ検索を開始したタスクの場合

                for (int cellIndex = 0; cellIndex < CellList.Count; cellIndex++)
                {
                    CellFindResultInfo info = CellList[cellIndex];
                    if (!info.IsStayed)
                    {
                        Point findPoint = info.Cell;
                        if ((currnetCell.Y > findPoint.Y)    //現在のセルより上側にある
                        || ((currnetCell.Y == findPoint.Y)   //現在のセルより左側にある
                        && (currnetCell.X > findPoint.X)))
                        {
                            notStayPositon = cellIndex;
                            break;
                        }
                    }
                }

            }

            return notStayPositon;
        }

        /// <summary>
        /// Looks forward from cellIndex + 1 to the end of the list, then wraps to index 0. The wrap
        /// goes up to cellIndex itself, or only up to cellIndex - 1 when isIncludeStart is false,
        /// so the starting cell is not chosen again. Example: with four cells, cellIndex 2 and only
        /// cell 0 unvisited, the forward scan over index 3 finds nothing and the wrap returns 0.
        /// </summary>
        public int GetNextNotStayPositionBothDirection(int cellIndex, bool isIncludeStart)
        {
            int notStayPositon = -1;

            for (int listIndex = (cellIndex + 1); listIndex < CellList.Count; listIndex++)
            {
                CellFindResultInfo info = CellList[listIndex];
                if (!info.IsStayed)
                {
                    notStayPositon = listIndex;
                    break;
                }
            }

            //なかったら逆方向
            if (notStayPositon == -1)
            {
                int maxCount = cellIndex;

                //開始列が検索結果に含まれていない場合の処理
                if (!isIncludeStart)
                {
                    maxCount--;
                }

                for (int reverseIndex = 0; reverseIndex <= maxCount; reverseIndex++)
                {
                    CellFindResultInfo info = CellList[reverseIndex];
                    if (!info.IsStayed)
                    {
                        notStayPositon = reverseIndex;
                        break;
                    }
                }
            }

            return notStayPositon;
        }

        /// <summary>
        /// Same forward scan without the wrap, so -1 means there is no unvisited cell after
        /// cellIndex.
        /// </summary>
        public int GetNextNotStayPositionOneDirection(int cellIndex)
        {
            int notStayPositon = -1;

            for (int listIndex = (cellIndex + 1); listIndex < CellList.Count; listIndex++)
            {
                CellFindResultInfo info = CellList[listIndex];
                if (!info.IsStayed)
                {
                    notStayPositon = listIndex;
                    break;
                }
            }
            return notStayPositon;
        }

        public bool IsFind()
        {
            bool retFlag = false;
            if (CellList.Count > 0)
            {
                retFlag = true;
            }
            return retFlag;
        }

        public void UpdateAllFalse()
        {
            this.IsStayed = false;
            foreach (CellFindResultInfo info in CellList)
            {
                info.IsStayed = false;
            }
        }

        /// <summary>
        /// Marks every cell whose coordinates equal point, so duplicate entries are all marked; a
        /// point with no match changes nothing.
        /// </summary>
        public void SetStayed(Point point)
        {

            foreach (CellFindResultInfo info in CellList)
            {
                Point tmp = info.Cell;
                if ((tmp.X == point.X) && (tmp.Y == point.Y))
                {
                    info.IsStayed = true;
                }
            }
        }

        /// <summary>
        /// Returns row numbers (Y) in first-seen order without repeats; for example, cells on rows
        /// 4, 2, 4 give [4, 2].
        /// </summary>
        public List<int> GetDistinctRowList()
        {
            List<int> retList = new List<int>();

            foreach (CellFindResultInfo info in CellList)
            {
                Point point = info.Cell;
                if (!(retList.Contains(point.Y)))
                {
                    retList.Add(point.Y);
                }
            }

            return retList;
        }

        //最後のセル上から抜けた際に、何行目の何列目のセルだったかを検索
        //結果情報から探し、場所を保持しておく。
        public Point GetLastFindResultCell()
        {
            // Returns (-1, -1) for an empty list, and otherwise the cell of the last element.
            Point retObj = new Point(-1, -1);

            if (CellList.Count > 0)
            {
                retObj = CellList[CellList.Count - 1].Cell;
            }

            return retObj;
        }

        public bool IsExistFindResult()
        {
            bool retFlag = false;
            if (CellList.Count > 0)
            {
                retFlag = true;
            }
            return retFlag;
        }

        /// <summary>
        /// Removes only the first cell at cellPoint, and returns true only if one was found and
        /// removed.
        /// </summary>
        public bool Remove(Point cellPoint)
        {
            bool retFlag = false;

            CellFindResultInfo info = CellList.Find(cell => ((cellPoint.X == cell.Cell.X) && (cellPoint.Y == cell.Cell.Y)));
            if (info != null)
            {
                retFlag = CellList.Remove(info);
            }
            return retFlag;
        }

        public bool IsEvenOneStayed()
        {
            bool retFlag = false;

            foreach (CellFindResultInfo list in CellList)
            {
                if (list.IsStayed)
                {
                    retFlag = true;
                    break;
                }
            }
            return retFlag;
        }
    }
}
