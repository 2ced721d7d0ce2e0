// Stand-in for WeifenLuo.WinFormsUI.Docking (see the .csproj): the state of one content (its panel,
// pane, dock state, tab text and display switches) and the show, activate, hide and close logic.
using System;
using System.Windows.Forms;

namespace WeifenLuo.WinFormsUI.Docking
{
    public class DockContentHandler
    {
        private readonly DockContent content;
        private string tabText;
        private bool isHidden;
        private bool showTabIcon = true;
        private bool closeButtonVisible = true;
        private bool hideCaption;
        private DockState visibleState = DockState.Unknown;

        internal DockContentHandler(DockContent content)
        {
            this.content = content;
            content.TextChanged += (s, e) => Pane?.RefreshView();
            // A content disposed by any path leaves its panel, so Contents never holds a dead form.
            content.Disposed += (s, e) => Detach();
        }

        public Form Form => content;
        public IDockContent Content => content;
        public DockPanel DockPanel { get; private set; }

        /// <summary>The pane the content sits in while docked (not floating).</summary>
        public DockPane PanelPane { get; private set; }
        /// <summary>The pane the content sits in while floating.</summary>
        public DockPane FloatPane { get; private set; }
        public DockPane Pane => IsFloat ? FloatPane : PanelPane;

        public DockState DockState => DockPanel == null ? DockState.Unknown : isHidden ? DockState.Hidden : visibleState;

        /// <summary>The tab caption; the form's Text unless set.</summary>
        public string TabText
        {
            get => string.IsNullOrEmpty(tabText) ? content.Text : tabText;
            set { tabText = value; Pane?.RefreshView(); }
        }

        /// <summary>A hidden content stays in the panel's Contents but has no tab and is not shown.</summary>
        public bool IsHidden
        {
            get => isHidden;
            set
            {
                if (isHidden == value) return;
                isHidden = value;
                Pane?.ContentVisibilityChanged(this);
                if (DockPanel != null) content.RaiseDockStateChanged();
            }
        }

        public bool IsFloat
        {
            get => visibleState == DockState.Float;
            set
            {
                if (value == IsFloat || DockPanel == null) return;
                Show(DockPanel, value ? DockState.Float : (PanelPane?.DockState ?? DockState.Document));
            }
        }

        public double AutoHidePortion { get; set; } = 0.25;

        /// <summary>Draws the form's Icon in the tab (document tabs also need DockPanel.ShowDocumentIcon).</summary>
        public bool ShowTabIcon
        {
            get => showTabIcon;
            set { showTabIcon = value; Pane?.RefreshView(); }
        }

        /// <summary>Shows the close glyph on the tab strip while this content is active.</summary>
        public bool CloseButtonVisible
        {
            get => closeButtonVisible;
            set { closeButtonVisible = value; Pane?.RefreshView(); }
        }

        /// <summary>Hides the caption bar of a pane docked to an edge while this content is active.</summary>
        public bool HideCaption
        {
            get => hideCaption;
            set { hideCaption = value; Pane?.RefreshView(); }
        }

        // The caption buttons these switch (auto-hide pin, maximise/minimise/restore) are not drawn by
        // this stand-in, which has no auto-hide or window-state buttons; the values are kept as set.
        public bool HideCaptionPin { get; set; }
        public bool HideMaxRestorePin { get; set; }
        public bool HideMinRestorePin { get; set; }
        public bool HideRestorePin { get; set; }

        /// <summary>Whether the content may be shown in the Float state.</summary>
        public bool CanFloat { get; set; } = true;

        /// <summary>Docks the content in the panel in the given state, moving it from where it was, and activates it.</summary>
        public void Show(DockPanel dockPanel, DockState dockState)
        {
            if (dockPanel == null) throw new ArgumentNullException(nameof(dockPanel));
            if (dockState == DockState.Unknown || dockState == DockState.Hidden)
                throw new ArgumentException("Invalid DockState: " + dockState, nameof(dockState));
            if (dockState == DockState.Float && !CanFloat)
                throw new InvalidOperationException("This content cannot float (CanFloat is false).");

            DockState before = DockState;
            if (DockPanel != dockPanel)
            {
                Detach();
                DockPanel = dockPanel;
                dockPanel.AddContent(content);
            }
            isHidden = false;

            DockPane target = dockPanel.GetPane(dockState);
            if (Pane != target)
            {
                Pane?.RemoveContent(this);
                if (target.DockState == DockState.Float) FloatPane = target;
                else { PanelPane = target; FloatPane = null; }
                visibleState = target.DockState;
                target.AddContent(this);
            }
            visibleState = target.DockState;
            target.ActiveContent = content;

            if (DockState != before) content.RaiseDockStateChanged();
        }

        /// <summary>Outside a panel the form is shown on its own; inside one the content is activated.</summary>
        public void Show()
        {
            if (DockPanel == null) content.ShowForm();
            else Activate();
        }

        public void Activate()
        {
            if (DockPanel == null)
            {
                content.ActivateForm();
                return;
            }
            if (Pane == null)
            {
                Show(DockPanel, visibleState == DockState.Unknown ? DockState.Document : visibleState);
                return;
            }
            Pane.ActiveContent = content;
            content.Focus();
        }

        /// <summary>Takes the content out of its pane and panel (after a close or dispose, or before a move).</summary>
        internal void Detach()
        {
            DockPanel panel = DockPanel;
            PanelPane?.RemoveContent(this);
            FloatPane?.RemoveContent(this);
            PanelPane = FloatPane = null;
            visibleState = DockState.Unknown;
            DockPanel = null;
            panel?.RemoveContent(content);
        }
    }
}
