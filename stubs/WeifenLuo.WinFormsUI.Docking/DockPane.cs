// Stand-in for WeifenLuo.WinFormsUI.Docking (see the .csproj): DockPane, one area of a DockPanel
// (the document area, an edge, or a float window). It holds its contents as tabs on a strip, shows
// the active one, and tells the panel when the active content changes.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace WeifenLuo.WinFormsUI.Docking
{
    public class DockPane : UserControl
    {
        private readonly List<DockContentHandler> handlers = new List<DockContentHandler>();
        private readonly Label caption;
        private readonly TabStrip strip;
        private readonly Panel body;
        private IDockContent activeContent;

        internal DockPane(DockPanel dockPanel, DockState dockState)
        {
            DockPanel = dockPanel;
            DockState = dockState;
            body = new Panel { Dock = DockStyle.Fill };
            strip = new TabStrip(this) { Dock = DockStyle.Top };
            caption = new Label
            {
                Dock = DockStyle.Top,
                Height = Font.Height + 6,
                TextAlign = ContentAlignment.MiddleLeft,
                BackColor = SystemColors.ActiveCaption,
                ForeColor = SystemColors.ActiveCaptionText,
                Visible = false
            };
            Controls.Add(body);
            Controls.Add(strip);
            Controls.Add(caption);
            body.BringToFront();
        }

        public DockPanel DockPanel { get; }
        public DockState DockState { get; }

        private BorderStyle borderStyle = BorderStyle.None;

        /// <summary>
        /// The pane's border, drawn by the pane: under Mono a change of the window style recreates
        /// the contents' window handles, which raises their Load event again.
        /// </summary>
        public new BorderStyle BorderStyle
        {
            get => borderStyle;
            set
            {
                borderStyle = value;
                Padding = new Padding(value == BorderStyle.None ? 0 : 1);
                Invalidate();
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (borderStyle != BorderStyle.None)
                ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid);
        }

        /// <summary>Whether the user may drag the pane's tabs elsewhere. This stand-in offers no dragging.</summary>
        public bool AllowDockDragAndDrop { get; set; } = true;

        internal IEnumerable<DockContentHandler> VisibleHandlers => handlers.Where(h => !h.IsHidden);

        /// <summary>The content shown in the pane. Setting it shows that content (also a hidden one) and selects its tab.</summary>
        public IDockContent ActiveContent
        {
            get => activeContent;
            set
            {
                // Unlike the library, which throws unless the value is one of the displayed
                // contents (or null when none are displayed), this stub unhides a hidden content
                // and accepts null while tabs are still shown, which leaves the pane with no
                // active content.
                if (value != null)
                {
                    if (!handlers.Contains(value.DockHandler))
                        throw new InvalidOperationException("The content is not in this pane.");
                    if (value.DockHandler.IsHidden)
                    {
                        value.DockHandler.IsHidden = false;
                        if (activeContent == value) return;
                    }
                }
                SetActive(value);
            }
        }

        internal void AddContent(DockContentHandler handler)
        {
            Form form = handler.Form;
            form.Visible = false;
            form.TopLevel = false;
            form.FormBorderStyle = FormBorderStyle.None;
            form.Dock = DockStyle.Fill;
            body.Controls.Add(form);
            handlers.Add(handler);
            RefreshView();
        }

        internal void RemoveContent(DockContentHandler handler)
        {
            if (!handlers.Remove(handler)) return;
            if (!handler.Form.IsDisposed) body.Controls.Remove(handler.Form);
            if (activeContent == handler.Content) SetActive(VisibleHandlers.FirstOrDefault()?.Content);
            else RefreshView();
        }

        internal void ContentVisibilityChanged(DockContentHandler handler)
        {
            if (handler.IsHidden && activeContent == handler.Content)
                SetActive(VisibleHandlers.FirstOrDefault()?.Content);
            else if (!handler.IsHidden && activeContent == null)
                SetActive(handler.Content);
            else
                RefreshView();
        }

        private void SetActive(IDockContent content)
        {
            bool changed = activeContent != content;
            activeContent = content;
            RefreshView();
            if (changed) DockPanel.OnPaneActiveContentChanged(this);
        }

        /// <summary>Shows the active content on top, hides the rest, and redraws the strip and caption.</summary>
        internal void RefreshView()
        {
            foreach (DockContentHandler h in handlers)
            {
                bool active = h.Content == activeContent;
                if (h.IsHidden || !active) h.Form.Visible = false;
                else
                {
                    h.Form.Visible = true;
                    h.Form.BringToFront();
                }
            }
            DockContentHandler current = activeContent?.DockHandler;
            caption.Text = current?.TabText ?? "";
            caption.Visible = current != null && !current.HideCaption
                              && DockState != DockState.Document && DockState != DockState.Float;
            strip.Height = strip.PreferredHeight;
            strip.Invalidate();
            bool any = VisibleHandlers.Any();
            if (DockState == DockState.Float)
            {
                if (Parent is Form window)
                {
                    window.Text = caption.Text;
                    window.Visible = any;
                }
            }
            else if (DockState != DockState.Document) Visible = any;
        }

        /// <summary>The tab strip: one tab per visible content, the active one raised, and a close glyph.</summary>
        private sealed class TabStrip : Control
        {
            private readonly DockPane pane;
            private readonly List<KeyValuePair<Rectangle, DockContentHandler>> tabs = new List<KeyValuePair<Rectangle, DockContentHandler>>();
            private Rectangle closeBox;

            public TabStrip(DockPane pane)
            {
                this.pane = pane;
                SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
                BackColor = SystemColors.Control;
            }

            public int PreferredHeight => Font.Height + 10;

            private bool ShowsIcon(DockContentHandler h) =>
                h.ShowTabIcon && h.Form.Icon != null && (pane.DockState != DockState.Document || pane.DockPanel.ShowDocumentIcon);

            /// <summary>
            /// Tabs are laid out left to right with no overflow handling, so tabs past the strip's
            /// width are out of reach. The library's document strip instead offers a drop-down list
            /// of all documents.
            /// </summary>
            protected override void OnPaint(PaintEventArgs e)
            {
                Graphics g = e.Graphics;
                tabs.Clear();
                closeBox = Rectangle.Empty;
                int x = 2;
                foreach (DockContentHandler h in pane.VisibleHandlers)
                {
                    bool active = h.Content == pane.ActiveContent;
                    int iconWidth = ShowsIcon(h) ? 18 : 0;
                    int width = TextRenderer.MeasureText(g, h.TabText, Font).Width + iconWidth + 12;
                    var rect = new Rectangle(x, active ? 1 : 3, width, Height - (active ? 1 : 3));
                    using (var back = new SolidBrush(active ? SystemColors.Window : SystemColors.ControlLight))
                        g.FillRectangle(back, rect);
                    g.DrawRectangle(SystemPens.ControlDark, rect.X, rect.Y, rect.Width - 1, rect.Height);
                    if (iconWidth > 0)
                        g.DrawIcon(h.Form.Icon, new Rectangle(rect.X + 4, rect.Y + (rect.Height - 16) / 2, 16, 16));
                    var textRect = new Rectangle(rect.X + 6 + iconWidth, rect.Y, rect.Width - 6 - iconWidth, rect.Height);
                    TextRenderer.DrawText(g, h.TabText, Font, textRect, SystemColors.ControlText, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
                    tabs.Add(new KeyValuePair<Rectangle, DockContentHandler>(rect, h));
                    x += width + 1;
                }
                g.DrawLine(SystemPens.ControlDark, 0, Height - 1, Width, Height - 1);

                DockContentHandler current = pane.ActiveContent?.DockHandler;
                if (current != null && current.CloseButtonVisible)
                {
                    closeBox = new Rectangle(Width - Height + 2, 2, Height - 6, Height - 6);
                    TextRenderer.DrawText(g, "\u00d7", Font, closeBox, SystemColors.ControlText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
                }
            }

            protected override void OnMouseClick(MouseEventArgs e)
            {
                base.OnMouseClick(e);
                if (e.Button != MouseButtons.Left) return;
                if (closeBox.Contains(e.Location))
                {
                    (pane.ActiveContent as DockContent)?.Close();
                    return;
                }
                foreach (var tab in tabs)
                {
                    if (tab.Key.Contains(e.Location))
                    {
                        tab.Value.Activate();
                        return;
                    }
                }
            }
        }
    }
}
