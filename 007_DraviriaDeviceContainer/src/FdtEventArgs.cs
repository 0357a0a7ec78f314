using System;
using System.Collections.Generic;
using Draviria.DeviceSchema;

namespace Draviria.DeviceContainer
{
    /// <summary>
    /// The argument of every event of the device container. Id is the system tag, invoke id or
    /// channel path the event is about; the other members are filled as the event needs them.
    /// </summary>
    public class FdtEventArgs : EventArgs
    {
        private string id;

        public FdtEventArgs(string id)
        {
            this.id = id;
        }

        public string Id
        {
            get { return this.id; }
        }

        public string Message { get; set; }

        public string ProgressTitle { get; set; }

        public short ProgressPercent { get; set; }

        public bool ProgressShow { get; set; }

        public IDictionary<string, Fdt_Variant> OnlineParameters { get; set; }

        public IList<ScanInfo> ScanResult { get; set; }
    }
}
