/*
 * Table layout panel that reduces flicker by drawing composited and double-buffered, with
 * BeginUpdate and EndUpdate to suspend and resume window redraws around bulk changes.
 */
using System.Windows.Forms;

namespace LanraFen
{
    internal class MessageLayoutPanel : TableLayoutPanel
    {
        protected override void OnCreateControl()
        {
            base.OnCreateControl();

            this.SetStyle(ControlStyles.OptimizedDoubleBuffer |
                          ControlStyles.CacheText, true);
        }

        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams createParams = base.CreateParams;
                // The composited extended style makes Windows paint the panel and its children
                // bottom-to-top in one pass.
                createParams.ExStyle |= NativeMethods.WS_EX_COMPOSITED;
                return createParams;
            }
        }

        public void BeginUpdate()
        {
            NativeMethods.SendMessage(this.Handle, NativeMethods.WM_SETREDRAW, System.IntPtr.Zero, System.IntPtr.Zero);
        }
        public void EndUpdate()
        {
            // Redraw is turned back on with a wParam of 1, and the parent is then invalidated with
            // its children so changes made while suspended get painted. Each call should follow a
            // BeginUpdate.
            NativeMethods.SendMessage(this.Handle, NativeMethods.WM_SETREDRAW, new System.IntPtr(1), System.IntPtr.Zero);
            this.Parent.Invalidate(true);
        }
    }
}
