// Stand-in for WeifenLuo.WinFormsUI.Docking (see the .csproj): DockContent, the form that 017, 021,
// 029 and 030 derive their panes and tabs from. Shown in a DockPanel it becomes a tab of a pane;
// shown without one it is an ordinary window. Its members pass on to its DockContentHandler.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace WeifenLuo.WinFormsUI.Docking
{
    public class DockContent : Form, IDockContent
    {
        public DockContent()
        {
            DockHandler = new DockContentHandler(this);
        }

        [Browsable(false)]
        public DockContentHandler DockHandler { get; }

        [Browsable(false)] public DockPanel DockPanel => DockHandler.DockPanel;
        [Browsable(false)] public DockPane Pane => DockHandler.Pane;
        [Browsable(false)] public DockPane PanelPane => DockHandler.PanelPane;
        [Browsable(false)] public DockState DockState => DockHandler.DockState;

        [Browsable(false)] public bool IsHidden { get => DockHandler.IsHidden; set => DockHandler.IsHidden = value; }
        [Browsable(false)] public bool IsFloat { get => DockHandler.IsFloat; set => DockHandler.IsFloat = value; }
        public double AutoHidePortion { get => DockHandler.AutoHidePortion; set => DockHandler.AutoHidePortion = value; }
        public bool CloseButtonVisible { get => DockHandler.CloseButtonVisible; set => DockHandler.CloseButtonVisible = value; }
        public bool ShowTabIcon { get => DockHandler.ShowTabIcon; set => DockHandler.ShowTabIcon = value; }
        public bool HideCaption { get => DockHandler.HideCaption; set => DockHandler.HideCaption = value; }
        public bool HideCaptionPin { get => DockHandler.HideCaptionPin; set => DockHandler.HideCaptionPin = value; }
        public bool HideMaxRestorePin { get => DockHandler.HideMaxRestorePin; set => DockHandler.HideMaxRestorePin = value; }
        public bool HideMinRestorePin { get => DockHandler.HideMinRestorePin; set => DockHandler.HideMinRestorePin = value; }
        public bool HideRestorePin { get => DockHandler.HideRestorePin; set => DockHandler.HideRestorePin = value; }
        public bool CanFloat { get => DockHandler.CanFloat; set => DockHandler.CanFloat = value; }

        /// <summary>Raised when the content is docked, moved to another state, hidden or shown again.</summary>
        public event EventHandler DockStateChanged;

        protected virtual void OnDockStateChanged(EventArgs e) => DockStateChanged?.Invoke(this, e);

        internal void RaiseDockStateChanged() => OnDockStateChanged(EventArgs.Empty);

        public void Show(DockPanel dockPanel, DockState dockState) => DockHandler.Show(dockPanel, dockState);

        public new void Show() => DockHandler.Show();

        public new void Activate() => DockHandler.Activate();

        internal void ShowForm() => base.Show();

        internal void ActivateForm() => base.Activate();

        /// <summary>
        /// Closes the content: FormClosing (which may cancel), then it leaves its pane and the panel's
        /// Contents, FormClosed, and it is disposed. A form outside a panel closes as any form does.
        /// </summary>
        public new void Close()
        {
            if (DockHandler.DockPanel == null)
            {
                base.Close();
                return;
            }
            var closing = new FormClosingEventArgs(CloseReason.UserClosing, false);
            OnFormClosing(closing);
            if (closing.Cancel) return;
            DockHandler.Detach();
            OnFormClosed(new FormClosedEventArgs(CloseReason.UserClosing));
            Dispose();
        }
    }
}
