using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace Draviria.DeviceContainer
{
	/// <summary>
	/// Win32 and OLE entry points, all using the stdcall convention.
	/// </summary>
	internal static class UnsafeNativeMethods
	{
		/// <summary>
		/// The int return is an HRESULT, so the out Guid holds a meaningful value only when the
		/// call succeeds.
		/// </summary>
		[System.Runtime.InteropServices.DllImport("ole32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
		internal static extern int CLSIDFromProgID([MarshalAs(UnmanagedType.LPWStr)] string lpszProgID, out Guid pclsid);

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
