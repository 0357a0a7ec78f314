/*
 * Collects search results for several tasks, one TaskFindResultInfo for each index of InfoList,
 * and answers questions across all of them by passing each one to every entry in list order. A
 * cell counts as visited once its IsStayed flag is set. SetStayed marks cells in one task, and
 * UpdateAllFalse clears every flag so the results can be walked again. The all and any queries
 * stop at the first entry that settles the answer.
 */
using System.Collections.Generic;

namespace Draviria.MotorProgrammingUI.FindReplace
{
    public class FindResultInfo
    {
        public List<TaskFindResultInfo> InfoList;

        public FindResultInfo()
        {
            InfoList = new List<TaskFindResultInfo>();
        }

        /// <summary>
        /// Keeps the caller's list reference itself, so changes the caller makes to that list later
        /// show up here.
        /// </summary>
        public FindResultInfo(List<TaskFindResultInfo> infoList)
        {
            InfoList = infoList;
        }

        /// <summary>
        /// Returns true for an empty InfoList, because no task then has an unvisited cell.
        /// </summary>
        public bool IsAllStayed()
        {
            bool retFlag = true;

            bool isAllStayed;
            foreach (TaskFindResultInfo list in InfoList)
            {
                isAllStayed = list.IsAllStayed();
                if (!isAllStayed)
                {
                    retFlag = false;
                    break;
                }
            }
            return retFlag;
        }

        public bool IsFind()
        {
            bool retFlag = false;
            foreach (TaskFindResultInfo info in InfoList)
            {
                if (info.IsFind())
                {
                    retFlag = true;
                    break;
                }
            }
            return retFlag;
        }

        public void UpdateAllFalse()
        {
            foreach (TaskFindResultInfo info in InfoList)
            {
                info.UpdateAllFalse();
            }
        }

        /// <summary>
        /// index must be a valid position in InfoList, or the list indexer throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        public void SetStayed(int index, System.Drawing.Point point)
        {
            TaskFindResultInfo taskInfo = InfoList[index];
            taskInfo.SetStayed(point);
        }

        public List<List<int>> GetDistinctRowList()
        {
            List<List<int>> retObj = new List<List<int>>();

            foreach (TaskFindResultInfo list in InfoList)
            {
                retObj.Add(new List<int>(list.GetDistinctRowList()));
            }

            return retObj;
        }

        /// <summary>
        /// Scans from the end so the first hit is the highest index. For example, with tasks
        /// [results, none, results, none] it returns 2, and it returns -1 when no task has results.
        /// </summary>
        public int GetLastFindResultTaskIndex()
        {
            int lastFindResultTaskIndex = -1;
            if (InfoList.Count > 0)
            {
                for (int i = InfoList.Count - 1; i >= 0; i--)
                {
                    TaskFindResultInfo info = InfoList[i];
                    if (info.IsExistFindResult())
                    {
                        lastFindResultTaskIndex = i;
                        break;
                    }
                }
            }
            return lastFindResultTaskIndex;
        }

        public bool IsEvenOneStayed()
        {
            bool retFlag = false;

            bool isEvenOneStayed;
            foreach (TaskFindResultInfo list in InfoList)
            {
                isEvenOneStayed = list.IsEvenOneStayed();
                if (isEvenOneStayed)
                {
                    retFlag = true;
                    break;
                }
            }
            return retFlag;
        }
    }
}
