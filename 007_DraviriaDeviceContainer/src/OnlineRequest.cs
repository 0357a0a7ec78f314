using System;
using System.Collections.Generic;
using Draviria.DeviceSchema;

namespace Draviria.DeviceContainer
{
    /// <summary>
    /// One queued online read (readList) or write (writeList) request of a DTM.
    /// </summary>
    class OnlineRequest
    {
        public string invokeId;
        public bool isWrite;
        public ICollection<string> readList;
        public IDictionary<string, Fdt_Variant> writeList;
        public DateTime timeStamp;
    }
}
