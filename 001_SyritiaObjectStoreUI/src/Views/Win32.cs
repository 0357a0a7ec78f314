using System;
using System.Runtime.InteropServices;

namespace Syritia.ObjectStoreUI.Views
{
    /// <summary>
    /// The user32 paint calls behind SyritiaTreeView's double-buffered painting. Where there is no user32 (Mono on
    /// Linux), GetUpdateRect reports no update region, so the tree paints itself the usual way.
    /// </summary>
    internal static class Win32
    {
        public const int WM_PRINTCLIENT = 0x0318;

        private static bool noUser32;

        [StructLayout(LayoutKind.Sequential)]
        public struct RECT
        {
            public int left;
            public int top;
            public int right;
            public int bottom;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct PAINTSTRUCT
        {
            public IntPtr hdc;
            public int fErase;
            public RECT rcPaint;
            public int fRestore;
            public int fIncUpdate;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 32)]
            public byte[] rgbReserved;
        }

        [DllImport("user32.dll", EntryPoint = "GetUpdateRect")]
        private static extern int NativeGetUpdateRect(IntPtr hWnd, ref RECT rect, bool erase);

        [DllImport("user32.dll")]
        public static extern IntPtr BeginPaint(IntPtr hWnd, ref PAINTSTRUCT paint);

        [DllImport("user32.dll")]
        public static extern bool EndPaint(IntPtr hWnd, ref PAINTSTRUCT paint);

        public static int GetUpdateRect(IntPtr hWnd, ref RECT rect, bool erase)
        {
            if (noUser32)
                return 0;
            try
            {
                return NativeGetUpdateRect(hWnd, ref rect, erase);
            }
            catch (DllNotFoundException)
            {
                noUser32 = true;
                return 0;
            }
            catch (EntryPointNotFoundException)
            {
                noUser32 = true;
                return 0;
            }
        }
    }
}
