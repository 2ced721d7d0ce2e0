// Stand-in for WeifenLuo.WinFormsUI.Docking (see the .csproj): StudioDockPanel, the DockPanel that
// 021, 029 and 030 build, with its DockTopResized event (raised when the top-docked pane changes height).
using System;

namespace WeifenLuo.WinFormsUI.Docking
{
    public class StudioDockPanel : DockPanel
    {
        public event EventHandler DockTopResized;

        protected virtual void OnDockTopResized(EventArgs e) => DockTopResized?.Invoke(this, e);

        protected override void OnPaneResized(DockPane pane)
        {
            base.OnPaneResized(pane);
            if (pane.DockState == DockState.DockTop) OnDockTopResized(EventArgs.Empty);
        }
    }
}
