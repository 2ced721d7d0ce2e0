/*
 * Exposes the Win32 SendMessage call with the WM_SETREDRAW and WS_EX_COMPOSITED constants, used to
 * suspend redraw or composite window painting.
 */
using System;
using System.Runtime.InteropServices;
using System.Security.Permissions;

public static class NativeMethods
{
    [DllImport("user32.dll", CharSet = CharSet.Auto)]
    public static extern IntPtr SendMessage(IntPtr hWnd, int Msg, IntPtr wParam, IntPtr lParam);
    public static int WM_SETREDRAW = 0xB;
    public static int WS_EX_COMPOSITED = 0x02000000;
}
