using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using Microsoft.VisualBasic;
using Microsoft.Win32;

namespace Draviria.DeviceContainer
{
	/// <summary>
	/// Win32 and OLE entry points, all using the stdcall convention.
	/// </summary>
	internal static class UnsafeNativeMethods
	{
		/// <summary>
		/// The int return is an HRESULT, so the out Guid holds a meaningful value only when the
		/// call succeeds. There is no ole32 here: the CLSID is read from HKCR\ProgID\CLSID, which
		/// the DTM setup writes.
		/// </summary>
		internal static int CLSIDFromProgID(string lpszProgID, out Guid pclsid)
		{
			pclsid = Guid.Empty;
			using (RegistryKey key = Registry.ClassesRoot.OpenSubKey(lpszProgID + "\\CLSID"))
			{
				if (key == null) { return unchecked((int)0x800401F3); } // CO_E_CLASSSTRING
				pclsid = new Guid((string)key.GetValue(""));
			}
			return 0;
		}

		/// <summary>
		/// Makes the class of a CLSID. There is no COM here: VB's CreateObject makes it by the
		/// ProgID that the DTM setup wrote under HKCR\CLSID\{clsid}.
		/// </summary>
		internal static object CreateObject(Guid clsid)
		{
			using (RegistryKey key = Registry.ClassesRoot.OpenSubKey("CLSID\\{" + clsid.ToString() + "}\\ProgID"))
			{
				return Interaction.CreateObject((string)key.GetValue(""), "");
			}
		}

		/// <summary>
		/// When fDeleteOnRelease is true, releasing the stream also frees the HGLOBAL. With false,
		/// the caller stays the owner of that memory.
		/// </summary>
		[System.Runtime.InteropServices.DllImport("ole32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
		internal static extern int CreateStreamOnHGlobal(IntPtr hGlobal, bool fDeleteOnRelease, out IStream ppstm);

		[System.Runtime.InteropServices.DllImport("ole32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
		internal static extern int GetHGlobalFromStream(IStream pstm, out IntPtr phglobal);

		/// <summary>
		/// The returned pointer stays valid only until the matching GlobalUnlock. Every lock must
		/// be balanced by an unlock on the same handle.
		/// </summary>
		[System.Runtime.InteropServices.DllImport("kernel32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
		internal static extern IntPtr GlobalLock(IntPtr handle);

		[System.Runtime.InteropServices.DllImport("kernel32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
		internal static extern IntPtr GlobalUnlock(IntPtr handle);
	}
}
