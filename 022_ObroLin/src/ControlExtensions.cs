using System;
using System.Windows.Forms;

namespace ObroLin
{
    public static class ControlExtensions
    {
        /// <summary>
        /// Runs the action on the control's own thread: directly when already there, otherwise
        /// posted there with BeginInvoke. The caller does not wait: the S3 SDK raises every
        /// transfer's progress events on one thread and drops events once 100 are queued, so
        /// waiting on the window there loses the last events of a busy upload.
        /// </summary>
        public static void SafeInvoke<T>(this T control, Action<T> action) where T : Control
        {
            if (control.InvokeRequired)
                control.BeginInvoke(new Action(() => action(control)));
            else
                action(control);
        }
    }
}
