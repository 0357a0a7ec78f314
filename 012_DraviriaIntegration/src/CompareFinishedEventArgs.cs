/*
 * Carries the compare results of a finished operation along with its id and success flag, keeping
 * the caller's array reference as it is.
 */
using Draviria.DeviceContainer;

namespace Draviria.Integration
{
    class CompareFinishedEventArgs : UploadDownloadFinishedEventArgs
    {
        private CompareResult[] mCompareResults;

        public CompareFinishedEventArgs(string id, bool success, CompareResult[] compareResults)
            : base(id, success)
        {
            mCompareResults = compareResults;
        }

        public CompareResult[] CompareResults
        {
            get { return mCompareResults; }
        }
    }
}
