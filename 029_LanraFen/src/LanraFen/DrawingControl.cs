using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace LanraFen
{
    /// <summary>
    /// Contains methods used for suspending and resuming a windows forms control.
    /// </summary>
    public class DrawingControl
    {
        /// <summary>
        /// Used with SendMessage to stop drawing a control.
        /// </summary>
        private const int WM_SETREDRAW = 0x000B;

        /// <summary>
        /// Used only to send WM_SETREDRAW to a control's window handle.
        /// </summary>
        [DllImport("user32.dll")]
        public static extern int SendMessage(System.IntPtr hWnd, int wMsg, bool wParam, int lParam);

        /// <summary>
        /// Stops the specified control from being redrawn.
        /// </summary>
        /// <param name="parent">Control to suspend.</param>
        public static void SuspendDrawing(Control parent)
        {
            // While redraw is off the control does not paint, so every call must be paired with
            // ResumeDrawing.
            SendMessage(parent.Handle, WM_SETREDRAW, false, 0);
        }
        /// <summary>
        /// Begins to draw the specified control.
        /// </summary>
        /// <param name="parent">Control to resume.</param>
        public static void ResumeDrawing(Control parent)
        {
            SendMessage(parent.Handle, WM_SETREDRAW, true, 0);
            // Turning redraw back on does not repaint by itself, so Refresh forces the update.
            parent.Refresh();
        }
    }
}
