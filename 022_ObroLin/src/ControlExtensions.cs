using System;
using System.Windows.Forms;

namespace ObroLin
{
    public static class ControlExtensions
    {
        /// <summary>
        /// Runs the action on the control's own thread: directly when already there, otherwise
        /// through Invoke.
        /// </summary>
        public static void SafeInvoke<T>(this T control, Action<T> action) where T : Control
        {
            if (control.InvokeRequired)
                control.Invoke(new Action(() => action(control)));
            else
                action(control);
        }
    }
}
