// Stand-in for the signature-pad hardware: which pad is plugged in, and the Windows device
// notifications (WM_DEVICECHANGE) sent when one is plugged in or removed.
// The setting is the environment variable STANDIN_SIGNATURE_PAD:
//   Topaz        a Topaz pad on USB
//   TopazCOM<n>  a Topaz pad on a USB serial (FTDI) adapter at COM port n, e.g. TopazCOM3
//   Scriptel     a Scriptel pad (USB)
//   anything else, or unset: no pad.
// A test's own call may set Attached; Plug and Unplug also tell the program's open windows.
using System;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace SignaturePads
{
  public static class PadStandIn
  {
    public const int WM_DEVICECHANGE = 0x0219;
    public const int DBT_DEVICEARRIVAL = 0x8000;
    public const int DBT_DEVICEREMOVECOMPLETE = 0x8004;
    public const int DBT_DEVTYP_DEVICEINTERFACE = 5;

    public static string Attached { get; set; } = Environment.GetEnvironmentVariable("STANDIN_SIGNATURE_PAD") ?? "";

    public static bool TopazUsb => string.Equals(Attached, "Topaz", StringComparison.OrdinalIgnoreCase);

    public static int TopazComPort =>
      Attached.StartsWith("TopazCOM", StringComparison.OrdinalIgnoreCase) && int.TryParse(Attached.Substring(8), out int port) ? port : 0;

    public static bool Scriptel => string.Equals(Attached, "Scriptel", StringComparison.OrdinalIgnoreCase);

    /// <summary>Raised after a pad is removed, before the windows are told.</summary>
    public static event EventHandler Removed;

    public static void Plug(string pad)
    {
      Attached = pad;
      Broadcast(DBT_DEVICEARRIVAL);
    }

    /// <summary>Plugs the last removed pad back in.</summary>
    public static void Replug()
    {
      if (lastRemoved != "")
        Plug(lastRemoved);
    }

    private static string lastRemoved = "";

    public static void Unplug()
    {
      if (Attached != "")
        lastRemoved = Attached;
      Attached = "";
      Removed?.Invoke(null, EventArgs.Empty);
      Broadcast(DBT_DEVICEREMOVECOMPLETE);
    }

    /// <summary>
    /// Sends WM_DEVICECHANGE with a device-interface header to every open window of the program,
    /// as Windows does for a registered window.
    /// </summary>
    private static void Broadcast(int change)
    {
      MethodInfo wndProc = typeof(Control).GetMethod("WndProc", BindingFlags.Instance | BindingFlags.NonPublic);
      foreach (Form form in new System.Collections.ArrayList(Application.OpenForms))
      {
        Action send = () =>
        {
          if (form.IsDisposed)
            return; // closed by an earlier form's handling of this change
          IntPtr header = Marshal.AllocHGlobal(12);
          try
          {
            Marshal.WriteInt32(header, 0, 12);
            Marshal.WriteInt32(header, 4, DBT_DEVTYP_DEVICEINTERFACE);
            Marshal.WriteInt32(header, 8, 0);
            var message = Message.Create(form.Handle, WM_DEVICECHANGE, (IntPtr)change, header);
            wndProc.Invoke(form, new object[] { message });
          }
          finally
          {
            Marshal.FreeHGlobal(header);
          }
        };
        if (form.InvokeRequired)
          form.BeginInvoke(send);
        else
          send();
      }
    }
  }
}
