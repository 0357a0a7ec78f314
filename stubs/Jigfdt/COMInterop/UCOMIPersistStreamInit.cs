// Stands in for the FDT 1.2 COM interop interface UCOMIPersistStreamInit (Jigfdt.COMInterop).
// Own code written from its callers; it holds only the members they call or implement.
using System;
using System.Runtime.InteropServices;

namespace Jigfdt.COMInterop
{
	public interface UCOMIPersistStreamInit
	{
		void GetClassID(ref Guid pClassID);
		void GetSizeMax(ref long pcbSize);
		void InitNew();
		int IsDirty();
		void Load(UCOMIStream pStm);
		void Save(UCOMIStream pStm, bool fClearDirty);
	}
}
