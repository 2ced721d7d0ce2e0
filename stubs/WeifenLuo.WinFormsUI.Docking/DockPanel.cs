// Stand-in for WeifenLuo.WinFormsUI.Docking (see the .csproj): DockPanel, the control that holds the
// contents. It keeps one pane per dock state (the document area fills the panel, the edge panes take
// their portion of it, floating contents share one float window), the list of contents, the active
// document and its change event, and reads the layout files 029 writes (LoadFromXml).
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;

namespace WeifenLuo.WinFormsUI.Docking
{
    public class DockPanel : Panel
    {
        private readonly Dictionary<DockState, DockPane> panes = new Dictionary<DockState, DockPane>();
        private readonly Dictionary<DockState, double> portions = new Dictionary<DockState, double>
        {
            { DockState.DockLeft, 0.25 }, { DockState.DockRight, 0.25 }, { DockState.DockTop, 0.25 }, { DockState.DockBottom, 0.25 }
        };
        private IDockContent activeDocument;
        private bool showDocumentIcon;

        public DockPanel()
        {
            Contents = new DockContentCollection();
        }

        /// <summary>Every content shown in this panel, in the order it was first shown; closing one removes it.</summary>
        public DockContentCollection Contents { get; }

        /// <summary>The active content of the document area, or null.</summary>
        public IDockContent ActiveDocument => panes.TryGetValue(DockState.Document, out DockPane pane) ? pane.ActiveContent : null;

        public event EventHandler ActiveDocumentChanged;

        // The user cannot drag or re-dock anything in this stand-in; these keep what the callers set.
        public bool AllowEndUserDocking { get; set; } = true;
        public bool AllowEndUserNestedDocking { get; set; } = true;
        public DocumentStyle DocumentStyle { get; set; } = DocumentStyle.DockingMdi;

        /// <summary>The size of the float window.</summary>
        public Size DefaultFloatWindowSize { get; set; } = new Size(300, 300);

        /// <summary>Lets document tabs draw their content's icon (where the content's ShowTabIcon is on).</summary>
        public bool ShowDocumentIcon
        {
            get => showDocumentIcon;
            set
            {
                showDocumentIcon = value;
                foreach (DockPane pane in panes.Values) pane.RefreshView();
            }
        }

        protected virtual void OnActiveDocumentChanged(EventArgs e) => ActiveDocumentChanged?.Invoke(this, e);

        /// <summary>Called when an edge pane changes its docked size (height at the top or bottom, width at the sides).</summary>
        protected virtual void OnPaneResized(DockPane pane)
        {
        }

        internal void AddContent(IDockContent content) => Contents.Add(content);

        internal void RemoveContent(IDockContent content) => Contents.Remove(content);

        internal void OnPaneActiveContentChanged(DockPane pane)
        {
            if (pane.DockState != DockState.Document) return;
            if (activeDocument == pane.ActiveContent) return;
            activeDocument = pane.ActiveContent;
            OnActiveDocumentChanged(EventArgs.Empty);
        }

        /// <summary>The pane for a dock state, made on first use. Auto-hide states use their edge.</summary>
        internal DockPane GetPane(DockState state)
        {
            switch (state)
            {
                case DockState.DockTopAutoHide: state = DockState.DockTop; break;
                case DockState.DockLeftAutoHide: state = DockState.DockLeft; break;
                case DockState.DockBottomAutoHide: state = DockState.DockBottom; break;
                case DockState.DockRightAutoHide: state = DockState.DockRight; break;
            }
            if (panes.TryGetValue(state, out DockPane pane)) return pane;

            pane = new DockPane(this, state);
            panes[state] = pane;
            if (state == DockState.Float)
            {
                var window = new Form
                {
                    FormBorderStyle = FormBorderStyle.SizableToolWindow,
                    ShowInTaskbar = false,
                    StartPosition = FormStartPosition.CenterParent,
                    Size = DefaultFloatWindowSize,
                    Owner = FindForm()
                };
                pane.Dock = DockStyle.Fill;
                window.Controls.Add(pane);
                // Closing the float window closes its active content instead; the window goes once empty.
                window.FormClosing += (s, e) =>
                {
                    if (e.CloseReason != CloseReason.UserClosing) return;
                    e.Cancel = true;
                    (pane.ActiveContent as DockContent)?.Close();
                };
                window.Show();
                return pane;
            }

            pane.Dock = state == DockState.Document ? DockStyle.Fill
                : state == DockState.DockTop ? DockStyle.Top
                : state == DockState.DockBottom ? DockStyle.Bottom
                : state == DockState.DockLeft ? DockStyle.Left : DockStyle.Right;
            Controls.Add(pane);
            if (state == DockState.Document) pane.BringToFront();
            else
            {
                pane.SendToBack();
                bool horizontal = state == DockState.DockLeft || state == DockState.DockRight;
                int last = horizontal ? pane.Width : pane.Height;
                pane.SizeChanged += (s, e) =>
                {
                    int now = horizontal ? pane.Width : pane.Height;
                    if (now == last) return;
                    last = now;
                    OnPaneResized(pane);
                };
            }
            panes.TryGetValue(DockState.Document, out DockPane documents);
            documents?.BringToFront();
            ApplyPortions();
            return pane;
        }

        /// <summary>Sizes the edge panes: a portion under 1 is a share of the panel, 1 or more is pixels.</summary>
        private void ApplyPortions()
        {
            foreach (KeyValuePair<DockState, DockPane> entry in panes)
            {
                if (!portions.TryGetValue(entry.Key, out double portion)) continue;
                bool horizontal = entry.Key == DockState.DockLeft || entry.Key == DockState.DockRight;
                int whole = horizontal ? ClientSize.Width : ClientSize.Height;
                int size = portion >= 1 ? (int)portion : (int)(whole * portion);
                if (horizontal) entry.Value.Width = size; else entry.Value.Height = size;
            }
        }

        protected override void OnResize(EventArgs eventargs)
        {
            base.OnResize(eventargs);
            ApplyPortions();
        }

        /// <summary>
        /// Loads a layout file (the format 029's ApplicationState.LoadXML writes): the edge portions, and each
        /// pane's contents, which the callback makes from their persist strings (null leaves one out), shown
        /// in the pane's dock state with their hidden flags and the pane's active content.
        /// </summary>
        public void LoadFromXml(string fileName, DeserializeDockContent deserializeContent)
        {
            if (Contents.Count > 0)
                throw new InvalidOperationException("LoadFromXml can only be called while the DockPanel holds no contents.");

            XElement root = XDocument.Load(fileName).Root;
            if (root == null || root.Name != "DockPanel")
                throw new ArgumentException("Not a DockPanel layout file: " + fileName, nameof(fileName));

            SetPortion(root, "DockLeftPortion", DockState.DockLeft);
            SetPortion(root, "DockRightPortion", DockState.DockRight);
            SetPortion(root, "DockTopPortion", DockState.DockTop);
            SetPortion(root, "DockBottomPortion", DockState.DockBottom);
            ApplyPortions();

            var saved = new Dictionary<int, XElement>();
            foreach (XElement content in root.Element("Contents")?.Elements("Content") ?? Enumerable.Empty<XElement>())
                saved[(int)content.Attribute("ID")] = content;

            var loaded = new Dictionary<int, IDockContent>();
            foreach (XElement pane in root.Element("Panes")?.Elements("Pane") ?? Enumerable.Empty<XElement>())
            {
                var state = (DockState)Enum.Parse(typeof(DockState), (string)pane.Attribute("DockState"));
                foreach (XElement entry in pane.Element("Contents")?.Elements("Content") ?? Enumerable.Empty<XElement>())
                {
                    int refId = (int)entry.Attribute("RefID");
                    if (!saved.TryGetValue(refId, out XElement info)) continue;
                    IDockContent content = deserializeContent((string)info.Attribute("PersistString"));
                    if (content == null) continue;
                    DockContentHandler handler = content.DockHandler;
                    if (info.Attribute("AutoHidePortion") != null)
                        handler.AutoHidePortion = double.Parse((string)info.Attribute("AutoHidePortion"), CultureInfo.InvariantCulture);
                    handler.Show(this, state);
                    loaded[refId] = content;
                }
                int active = (int?)pane.Attribute("ActiveContent") ?? -1;
                if (loaded.TryGetValue(active, out IDockContent activeContent) && activeContent.DockHandler.Pane != null)
                    activeContent.DockHandler.Pane.ActiveContent = activeContent;
            }
            foreach (KeyValuePair<int, IDockContent> entry in loaded)
                entry.Value.DockHandler.IsHidden = string.Equals((string)saved[entry.Key].Attribute("IsHidden"), "True", StringComparison.OrdinalIgnoreCase);
        }

        private void SetPortion(XElement root, string attribute, DockState state)
        {
            string value = (string)root.Attribute(attribute);
            if (value != null) portions[state] = double.Parse(value, CultureInfo.InvariantCulture);
        }
    }

    /// <summary>The panel's contents: read-only to callers, kept by the panel.</summary>
    public class DockContentCollection : ReadOnlyCollection<IDockContent>
    {
        internal DockContentCollection() : base(new List<IDockContent>())
        {
        }

        internal void Add(IDockContent content)
        {
            if (!Items.Contains(content)) Items.Add(content);
        }

        internal void Remove(IDockContent content) => Items.Remove(content);
    }
}
