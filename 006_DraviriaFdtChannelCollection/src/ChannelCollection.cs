/*
 * Holds FDT channels in a list and exposes them through the FDT collection interface, with a
 * non-generic enumerator and a getter that takes a boxed index.
 */
using System;
using System.Collections.Generic;

using FDT = Jigfdt.Fdt100;

namespace Draviria.FdtChannelCollection
{
	public class ChannelCollection : List<FDT.IFdtChannel>, FDT.IFdtChannelCollection, System.Collections.IEnumerable
    {
		public ChannelCollection() : base() { }

        public new System.Collections.IEnumerator GetEnumerator()
        {
            return base.GetEnumerator();
        }

        public FDT.IFdtChannel get_Item(ref object pvarIndex)
        {
            FDT.IFdtChannel item = null;

            // Only a boxed Int32 is looked up, as a one-based index, so 1 reads element 0; any
            // other type returns null.
            switch (pvarIndex.GetType().Name)
            {
                case "Int32":
                    item = base[Convert.ToInt32(pvarIndex) - 1];
                    break;
            }

            return (item);
        }

	}
}
