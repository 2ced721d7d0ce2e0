/*
 * Shows a checkable list of tax returns, filters it, and keeps a "Tax Returns" group node in a
 * tree view in step with the checked items. The constructor takes the group node out of its tree.
 * The node goes back when a return is checked and is removed again when none are left. Filtering
 * reads the control values on the UI thread, filters on a worker task and rebuilds the list
 * through the parent window. While code changes check states itself, the ItemChecked handler is
 * detached, so only user clicks add or remove tree nodes one at a time. The token overload of
 * LoadData starts a walker; when the walk ends, the date filter is enabled, the list is filtered
 * again and TaxReturnsFullyLoaded is raised.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace BackupRestore.SelectiveBackupRestoreComponents
{
    public partial class ReturnDisplayControl : UserControl
    {
        /// <summary>
        /// Set only by the token overload of LoadData. It stays null after the specification
        /// overload, so IsReturnWalkerRunning then reports false.
        /// </summary>
        private AsyncReturnWalker ReturnWalker;
        private SelectiveBackupRestoreBaseWindow ParentWindow = null;
        /// <summary>
        /// Returns found in the current install. They are fetched on the worker the first time the
        /// not-installed filter runs and reused by every later run.
        /// </summary>
        private List<BackupReturn> CurrentlyAvailableReturns = null;
        /// <summary>
        /// Result of the most recent filter run. It is written on the worker task and read on the
        /// UI thread when the list is rebuilt and by the Select All button.
        /// </summary>
        private List<BackupReturn> AvailableReturns = null;
        /// <summary>
        /// True from handle creation until OnLoad completes. ItemChecked events raised in that span
        /// are ignored, apart from creating the header timer.
        /// </summary>
        private bool IsHandleBeingCreated = false;
        /// <summary>
        /// Debounce timer for the ID text box, created on the first keystroke.
        /// </summary>
        private System.Windows.Forms.Timer IdChangedTimer = null;
        /// <summary>
        /// Debounce timer for the group node's header text, created on the first ItemChecked event.
        /// </summary>
        private System.Windows.Forms.Timer UpdateTextTimer = null;

        public delegate void NoArgHandler();
        public delegate void TaxReturnHandler(IEnumerable<BackupReturn> returns);

        public event TaxReturnHandler TaxReturnsChecked;
        public event TaxReturnHandler TaxReturnsUnchecked;
        public event NoArgHandler TaxReturnsFullyLoaded;

        public ReturnDisplayControl(SelectiveBackupRestoreBaseWindow parentWindow, TreeNode returnsNode)
        {
            InitializeComponent();

            // The handler is detached while the picker is set to today, so that the initial
            // assignment does not start a filter run.
            returnModifiedAfterPicker.ValueChanged -= returnModifiedAfterPicker_ValueChanged;
            returnModifiedAfterPicker.Value = DateTime.Today;
            returnModifiedAfterPicker.ValueChanged += returnModifiedAfterPicker_ValueChanged;

            ParentWindow = parentWindow;
            ReturnsNode = returnsNode;
            // The tree view must be read before Remove, because the node's TreeView becomes null
            // once it is detached. SelectedView is where the node is later re-added.
            SelectedView = ReturnsNode.TreeView;
            ReturnsNode.Remove();

            // The backup window has no not-installed filter. That filter row is collapsed to zero
            // height and the filter area shrinks from 80 to 58 pixels.
            if (ParentWindow is SelectiveBackupWindow)
            {
                mainPanel.RowStyles[1].Height = 58f;
                filterGrid.RowStyles[2].Height = 0f;
            }

            Sorter = new ReturnSorter();
        }

        private TreeView SelectedView { get; set; }

        private TreeNode ReturnsNode { get; set; }

        private ReturnSorter Sorter { get; set; }

        public List<BackupReturn> AllReturns { get; private set; }

        public bool IsReturnWalkerRunning
        {
            // False both before any walker exists and after it finishes.
            get { return ReturnWalker?.IsRunning ?? false; }
        }

        /// <summary>
        /// Mirrors another control's check events onto this list, so a return checked there also
        /// shows checked here.
        /// </summary>
        public void RegisterWithAllFilesDisplay(AllFilesControl allFilesDisplay)
        {
            allFilesDisplay.TaxReturnsChecked += AllFilesDisplay_TaxReturnChecked;
            allFilesDisplay.TaxReturnsUnchecked += AllFilesDisplay_TaxReturnUnchecked;
        }

        /// <summary>
        /// Only list check marks change here. With the handler detached, no tree nodes are added
        /// and no TaxReturnsChecked event is echoed back. Returns not in the current filtered list
        /// are skipped.
        /// </summary>
        private void AllFilesDisplay_TaxReturnChecked(IEnumerable<BackupReturn> taxReturns)
        {
            returnView.ItemChecked -= returnView_ItemChecked;
            returnView.BeginUpdate();
            foreach (BackupReturn taxReturn in taxReturns)
            {
                ListViewItem item = returnView.Items.Cast<ListViewItem>().FirstOrDefault(t => t.Tag == taxReturn);
                if (item != null)
                    item.Checked = true;
            }
            returnView.EndUpdate();
            returnView.ItemChecked += returnView_ItemChecked;
        }

        /// <summary>
        /// Counterpart of the method above. It clears check marks without touching tree nodes or
        /// raising TaxReturnsUnchecked.
        /// </summary>
        private void AllFilesDisplay_TaxReturnUnchecked(IEnumerable<BackupReturn> taxReturns)
        {
            returnView.ItemChecked -= returnView_ItemChecked;
            returnView.BeginUpdate();
            foreach (BackupReturn taxReturn in taxReturns)
            {
                ListViewItem item = returnView.Items.Cast<ListViewItem>().FirstOrDefault(t => t.Tag == taxReturn);
                if (item != null)
                    item.Checked = false;
            }
            returnView.EndUpdate();
            returnView.ItemChecked += returnView_ItemChecked;
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            IsHandleBeingCreated = true;
            base.OnHandleCreated(e);
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            IsHandleBeingCreated = false;
        }

        /// <summary>
        /// Loads the current year's returns with a walker that fills in their details afterwards.
        /// The list is filtered right away and shown before dates are known.
        /// </summary>
        public void LoadData(CancellationToken token)
        {
            Tuple<AsyncReturnWalker, List<BackupReturn>> returnInfo = CommonOperations.GetReturnInfoForCurrentYear(false, token);
            ReturnWalker = returnInfo.Item1;
            AllReturns = returnInfo.Item2;

            FilterReturns();

            // Date filtering stays disabled until OnReturnWalkFinished re-enables it and restores
            // the label.
            filterLabel.Text = "Filter Returns Displayed (date filtering is not enabled until all returns have completely loaded):";
            returnsModifiedAfterCheck.Enabled = false;
            returnModifiedAfterPicker.Enabled = false;

            // The handler is attached before Start, so the walker cannot report completion before
            // anything is listening.
            ReturnWalker.ReportProcessingDone += OnReturnWalkFinished;
            ReturnWalker.Start();
        }

        /// <summary>
        /// Takes the returns stored in a backup specification and recovers each Id from its hashed
        /// form. No walker is created and the list is not filtered here. It stays empty until
        /// FilterReturns runs.
        /// </summary>
        public void LoadData(BackupSpecification specification)
        {
            AllReturns = specification.BackupReturns;
            foreach (BackupReturn taxReturn in AllReturns)
            {
                taxReturn.Id = CommonOperations.DecryptTaxReturnId(taxReturn.HashedId);
            }
            TaxReturnsFullyLoaded?.Invoke();
        }

        /// <summary>
        /// This rebuilds the list from AllReturns and does nothing until AllReturns is set.
        /// Filtering runs on a worker task and the list is rebuilt on the UI thread. If the worker
        /// fails, the error is shown, the list is left as it was and the window is re-enabled.
        /// </summary>
        public void FilterReturns()
        {
            if (AllReturns == null)
                return;

            // Invoke waits until the window is disabled, so no further input can arrive before the
            // worker starts.
            ParentWindow.Invoke(new Action(() =>
            {
                ParentWindow.Enabled = false;
                ParentWindow.Cursor = Cursors.WaitCursor;
            }));

            // This query is lazy. It is evaluated in the continuation on the UI thread and sees
            // the tree nodes as they are at that moment.
            IEnumerable<BackupReturn> selectedFiles = ReturnsNode.Nodes.Cast<TreeNode>().Select(n => n.Tag as BackupReturn);

            // Detached so that clearing and re-checking items during the rebuild does not add or
            // remove tree nodes. It is re-attached once the continuation finishes.
            returnView.ItemChecked -= returnView_ItemChecked;

            // Control values are copied into locals here because the worker task must not read
            // controls.
            bool allTypesChecked = allTypesCheck.Checked;
            bool _1040Checked = _1040Check.Checked;
            bool _1120Checked = _1120Check.Checked;
            bool _1120sChecked = _1120sCheck.Checked;
            bool _1065Checked = _1065Check.Checked;
            bool _1041Checked = _1041Check.Checked;
            bool _990Checked = _990Check.Checked;
            bool _706Checked = _706Check.Checked;
            bool dateChecked = returnsModifiedAfterCheck.Checked;
            DateTime date = returnModifiedAfterPicker.Value;
            bool idChecked = returnIdCheck.Checked;
            string idEntered = returnIdText.Text;
            bool notInstalledChecked = notInInstallCheck.Checked;

            Task.Factory.StartNew(() =>
            {
                if (allTypesChecked)
                {
                    AvailableReturns = AllReturns.ToList();
                }
                else
                {
                    // The type filter is a union: each checked type appends its matching returns.
                    // If no type box is checked, the list is empty. Each return has one type, so
                    // none is added twice.
                    List<BackupReturn> filtered = new List<BackupReturn>();
                    if (_1040Checked)
                        filtered.AddRange(AllReturns.Where(r => r.Type == ReturnType.Individual));
                    if (_1120Checked)
                        filtered.AddRange(AllReturns.Where(r => r.Type == ReturnType.Corporation));
                    if (_1120sChecked)
                        filtered.AddRange(AllReturns.Where(r => r.Type == ReturnType.SCorporation));
                    if (_1065Checked)
                        filtered.AddRange(AllReturns.Where(r => r.Type == ReturnType.Partnership));
                    if (_1041Checked)
                        filtered.AddRange(AllReturns.Where(r => r.Type == ReturnType.Fiduciary));
                    if (_990Checked)
                        filtered.AddRange(AllReturns.Where(r => r.Type == ReturnType.ExemptOrganization));
                    if (_706Checked)
                        filtered.AddRange(AllReturns.Where(r => r.Type == ReturnType.Estate));
                    AvailableReturns = filtered;
                }

                // Keeps returns whose last-modified value is at or after the picker's value.
                if (dateChecked)
                    AvailableReturns = AvailableReturns.Where(r => ((ModifiedDateObject)r).LastModifiedDate >= date).ToList();

                // A prefix match on the ID text. For example, "12" keeps "12345" but not "51234",
                // and empty text keeps every return.
                if (idChecked)
                    AvailableReturns = AvailableReturns.Where(r => r.Id.StartsWith(idEntered)).ToList();

                if (notInstalledChecked)
                {
                    // The install walker is started and waited on inside the worker, so the UI
                    // stays disabled rather than blocked while it runs.
                    if (CurrentlyAvailableReturns == null)
                    {
                        Tuple<AsyncReturnWalker, List<BackupReturn>> installedInfo = CommonOperations.GetReturnInfoForCurrentYear(false, null);
                        CurrentlyAvailableReturns = installedInfo.Item2;
                        installedInfo.Item1.Start();
                        installedInfo.Item1.WaitForFinish();
                    }
                    // A return is dropped when an installed return has the same Id and the same
                    // Type.
                    AvailableReturns = AvailableReturns.Where(r => !CurrentlyAvailableReturns.Any(o => o.Id == r.Id && o.Type == r.Type)).ToList();
                }
            }).ContinueWith(t =>
            {
                // The continuation runs off the UI thread, so every list and window change goes
                // through BeginInvoke.
                ParentWindow.BeginInvoke(new Action(() =>
                {
                    if (t.IsFaulted)
                    {
                        MessageBox.Show("The tax returns could not be filtered.\n\n" + t.Exception.GetBaseException().Message, "Unable to Filter Returns", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        // Removing before adding leaves exactly one ItemChecked subscription, even
                        // if the handler was still attached.
                        returnView.ItemChecked -= returnView_ItemChecked;
                        returnView.ItemChecked += returnView_ItemChecked;
                        ParentWindow.Enabled = true;
                        ParentWindow.Cursor = Cursors.Arrow;
                        return;
                    }
                    returnView.BeginUpdate();
                    // The sorter is cleared while items are added so that each Add does not
                    // trigger a sort. It is restored and applied once at the end.
                    returnView.ListViewItemSorter = null;
                    returnView.Enabled = false;
                    returnView.Items.Clear();

                    foreach (BackupReturn taxReturn in AvailableReturns)
                    {
                        DateTime lastModified = ((ModifiedDateObject)taxReturn).LastModifiedDate;
                        string[] columns = new string[]
                        {
                            taxReturn.Id,
                            taxReturn.EntityName,
                            EnumToStringMapper.ReturnTypeToDescription[taxReturn.Type],
                            lastModified != default(DateTime) ? lastModified.ToString("M/dd/yy h:mm tt") : string.Empty
                        };
                        // Items whose date is the default DateTime show a blank date cell. The Tag
                        // holds the return object, which every later lookup compares by reference.
                        returnView.Items.Add(new ListViewItem(columns) { Tag = taxReturn });
                    }

                    returnView.ListViewItemSorter = Sorter;
                    returnView.Sort();

                    // Items whose return object already has a tree node are checked again. The
                    // handler is still detached here, so no duplicate nodes are created.
                    for (int i = 0; i < returnView.Items.Count; i++)
                    {
                        ListViewItem item = returnView.Items[i];
                        object file = item.Tag;
                        BackupReturn selected = selectedFiles.FirstOrDefault(f => f == file);
                        if (selected != null)
                            item.Checked = true;
                    }

                    // Two filter runs can overlap (the walk ends while the first list is being
                    // built); the handler is attached once however many runs end here.
                    returnView.ItemChecked -= returnView_ItemChecked;
                    returnView.ItemChecked += returnView_ItemChecked;
                    returnView.Enabled = true;
                    returnView.EndUpdate();

                    ParentWindow.Enabled = true;
                    ParentWindow.Cursor = Cursors.Arrow;
                }));
            });
        }

        /// <summary>
        /// Checks every unchecked item in the current filtered list, not every loaded return. It
        /// adds a tree node for each one and raises a single TaxReturnsChecked event with only the
        /// newly checked returns.
        /// </summary>
        public void CheckAllReturns()
        {
            if (!AllReturns.Any())
                return;

            // The group node is re-attached first, because ReturnsNode.TreeView is used straight
            // afterwards.
            if (ReturnsNode.TreeView == null)
                SelectedView.Nodes.Add(ReturnsNode);

            ReturnsNode.TreeView.Enabled = false;
            returnView.Enabled = false;
            returnView.ItemChecked -= returnView_ItemChecked;

            List<BackupReturn> newlyChecked = new List<BackupReturn>();
            foreach (ListViewItem item in returnView.Items)
            {
                if (item.Checked)
                    continue;
                item.Checked = true;
                BackupReturn taxReturn = item.Tag as BackupReturn;
                newlyChecked.Add(taxReturn);
                TreeNode node = ReturnsNode.Nodes.Add(taxReturn.Id + " - " + taxReturn.EntityName);
                node.Tag = taxReturn;
            }

            ReturnsNode.Text = string.Format("Tax Returns ({0})", ReturnsNode.Nodes.Count);
            returnView.ItemChecked += returnView_ItemChecked;
            returnView.Enabled = true;
            ReturnsNode.TreeView.Enabled = true;

            TaxReturnsChecked?.Invoke(newlyChecked);
        }

        /// <summary>
        /// Called when a return is removed through its tree node. It clears the matching list item
        /// if that item is currently shown, removes the node, and removes the group node if it was
        /// the last one.
        /// </summary>
        public void UncheckReturn(BackupReturn taxReturn, TreeNode node)
        {
            returnView.ItemChecked -= returnView_ItemChecked;
            for (int i = 0; i < returnView.Items.Count; i++)
            {
                ListViewItem item = returnView.Items[i];
                if (item.Tag == taxReturn)
                {
                    item.Checked = false;
                    break;
                }
            }

            node.Remove();
            if (ReturnsNode.Nodes.Count > 0)
            {
                ReturnsNode.Text = string.Format("Tax Returns ({0})", ReturnsNode.Nodes.Count);
            }
            else
            {
                ReturnsNode.Text = "Tax Returns";
                ReturnsNode.Remove();
            }
            returnView.ItemChecked += returnView_ItemChecked;

            TaxReturnsUnchecked?.Invoke(new BackupReturn[] { taxReturn });
        }

        /// <summary>
        /// Raised by the walker, so the work is marshalled to the UI thread. Dates are written into
        /// column 3 of the visible items, then FilterReturns rebuilds the list with the full date
        /// format.
        /// </summary>
        private void OnReturnWalkFinished()
        {
            ParentWindow.BeginInvoke(new Action(() =>
            {
                returnView.BeginUpdate();
                foreach (BackupReturn taxReturn in AllReturns)
                {
                    ListViewItem item = returnView.Items.Cast<ListViewItem>().FirstOrDefault(i => i.Tag == taxReturn);
                    if (item != null)
                        item.SubItems[3].Text = ((ModifiedDateObject)taxReturn).LastModifiedDate.ToShortDateString();
                }
                returnView.EndUpdate();

                filterLabel.Text = "Filter Returns Displayed:";
                returnsModifiedAfterCheck.Enabled = true;
                returnModifiedAfterPicker.Enabled = true;

                FilterReturns();
                // Raised as soon as FilterReturns has queued its worker, which can be before the
                // rebuilt list is shown.
                TaxReturnsFullyLoaded?.Invoke();
            }));
        }

        /// <summary>
        /// The individual type boxes can only be changed while All Types is cleared. Their check
        /// states are kept, so clearing All Types filters by whatever boxes were left checked.
        /// </summary>
        private void allTypesCheck_CheckedChanged(object sender, EventArgs e)
        {
            bool enableTypes = !allTypesCheck.Checked;
            _1040Check.Enabled = enableTypes;
            _1120Check.Enabled = enableTypes;
            _1120sCheck.Enabled = enableTypes;
            _1065Check.Enabled = enableTypes;
            _1041Check.Enabled = enableTypes;
            _990Check.Enabled = enableTypes;
            _706Check.Enabled = enableTypes;
            FilterReturns();
        }

        private void returnsModifiedAfterCheck_CheckedChanged(object sender, EventArgs e)
        {
            returnModifiedAfterPicker.Enabled = returnsModifiedAfterCheck.Checked;
            FilterReturns();
        }

        private void ReturnTypeCheck_CheckedChanged(object sender, EventArgs e)
        {
            FilterReturns();
        }

        private void returnModifiedAfterPicker_ValueChanged(object sender, EventArgs e)
        {
            FilterReturns();
        }

        private void returnIdCheck_CheckedChanged(object sender, EventArgs e)
        {
            returnIdText.Enabled = returnIdCheck.Checked;
            FilterReturns();
        }

        /// <summary>
        /// Each keystroke restarts a 700 ms timer, so the filter runs once, 700 ms after the last
        /// change. The tick handler stops the timer so it does not repeat.
        /// </summary>
        private void returnIdText_TextChanged(object sender, EventArgs e)
        {
            if (IdChangedTimer == null)
            {
                IdChangedTimer = new System.Windows.Forms.Timer();
                IdChangedTimer.Interval = 700;
                IdChangedTimer.Tick += (s, args) =>
                {
                    FilterReturns();
                    IdChangedTimer.Stop();
                };
            }
            IdChangedTimer.Stop();
            IdChangedTimer.Start();
        }

        /// <summary>
        /// Blocks every typed character except digits and control characters such as Backspace.
        /// </summary>
        private void returnIdText_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (!char.IsDigit(e.KeyChar) && !char.IsControl(e.KeyChar))
                e.Handled = true;
        }

        private void notInInstallCheck_CheckedChanged(object sender, EventArgs e)
        {
            FilterReturns();
        }

        /// <summary>
        /// Keeps one tree node per checked return for user clicks. The 300 ms timer groups bursts
        /// of changes into a single header update.
        /// </summary>
        private void returnView_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            if (UpdateTextTimer == null)
            {
                UpdateTextTimer = new System.Windows.Forms.Timer();
                UpdateTextTimer.Interval = 300;
                UpdateTextTimer.Tick += (s, args) =>
                {
                    // This tick runs after the last change of a burst. It re-attaches the group
                    // node and shows the count, or removes the node when it has no children left.
                    if (ReturnsNode.Nodes.Count > 0)
                    {
                        if (ReturnsNode.TreeView == null)
                            SelectedView.Nodes.Add(ReturnsNode);
                        ReturnsNode.Text = string.Format("Tax Returns ({0})", ReturnsNode.Nodes.Count);
                    }
                    else
                    {
                        ReturnsNode.Text = "Tax Returns";
                        ReturnsNode.Remove();
                    }
                    UpdateTextTimer.Stop();
                };
            }

            if (IsHandleBeingCreated)
                return;

            if (e.Item.Checked)
            {
                BackupReturn taxReturn = e.Item.Tag as BackupReturn;
                // A node is added for every check event. Programmatic re-checks avoid duplicates
                // by detaching this handler first.
                TreeNode node = ReturnsNode.Nodes.Add(taxReturn.Id + " - " + taxReturn.EntityName);
                node.Tag = taxReturn;
                UpdateTextTimer.Stop();
                UpdateTextTimer.Start();
                TaxReturnsChecked?.Invoke(new BackupReturn[] { taxReturn });
            }
            else
            {
                BackupReturn taxReturn = e.Item.Tag as BackupReturn;
                TreeNode found = null;
                foreach (TreeNode node in ReturnsNode.Nodes)
                {
                    if (node.Tag == taxReturn)
                    {
                        found = node;
                        break;
                    }
                }
                // The unchecked event is raised only when a node for the return existed.
                if (found != null)
                {
                    found.Remove();
                    UpdateTextTimer.Stop();
                    UpdateTextTimer.Start();
                    TaxReturnsUnchecked?.Invoke(new BackupReturn[] { taxReturn });
                }
            }
        }

        /// <summary>
        /// Adds all the nodes in one batch under BeginUpdate, then raises one event listing only
        /// the items that were not already checked.
        /// </summary>
        private void selectAllButton_Click(object sender, EventArgs e)
        {
            // The group node is re-attached only when the filtered list has returns.
            if (AvailableReturns.Any() && ReturnsNode.TreeView == null)
                SelectedView.Nodes.Add(ReturnsNode);

            this.Cursor = Cursors.WaitCursor;
            List<BackupReturn> newlyChecked = new List<BackupReturn>();
            returnView.ItemChecked -= returnView_ItemChecked;

            foreach (ListViewItem item in returnView.Items)
            {
                if (!item.Checked)
                {
                    item.Checked = true;
                    newlyChecked.Add(item.Tag as BackupReturn);
                }
            }

            SelectedView.BeginUpdate();
            foreach (BackupReturn taxReturn in newlyChecked)
            {
                TreeNode node = ReturnsNode.Nodes.Add(taxReturn.Id + " - " + taxReturn.EntityName);
                node.Tag = taxReturn;
            }
            ReturnsNode.Text = string.Format("Tax Returns ({0})", ReturnsNode.Nodes.Count);
            SelectedView.EndUpdate();

            returnView.ItemChecked += returnView_ItemChecked;
            TaxReturnsChecked?.Invoke(newlyChecked);
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// Mirror of Select All. It removes the matching nodes in one batch, and removes the group
        /// node if that leaves it empty.
        /// </summary>
        private void unselectAllButton_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            List<BackupReturn> newlyUnchecked = new List<BackupReturn>();
            returnView.ItemChecked -= returnView_ItemChecked;

            foreach (ListViewItem item in returnView.Items)
            {
                if (item.Checked)
                {
                    item.Checked = false;
                    newlyUnchecked.Add(item.Tag as BackupReturn);
                }
            }

            SelectedView.BeginUpdate();
            foreach (BackupReturn taxReturn in newlyUnchecked)
            {
                TreeNode found = null;
                foreach (TreeNode node in ReturnsNode.Nodes)
                {
                    if (node.Tag == taxReturn)
                    {
                        found = node;
                        break;
                    }
                }
                if (found != null)
                    ReturnsNode.Nodes.Remove(found);
            }

            if (ReturnsNode.Nodes.Count > 0)
            {
                ReturnsNode.Text = string.Format("Tax Returns ({0})", ReturnsNode.Nodes.Count);
            }
            else
            {
                ReturnsNode.Text = "Tax Returns";
                ReturnsNode.Remove();
            }
            SelectedView.EndUpdate();

            returnView.ItemChecked += returnView_ItemChecked;
            TaxReturnsUnchecked?.Invoke(newlyUnchecked);
            this.Cursor = Cursors.Arrow;
        }

        private void returnView_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            // Column 3 holds the dates. Until the walk ends, many of those cells may be blank.
            if (e.Column == 3 && IsReturnWalkerRunning)
            {
                MessageBox.Show("Tax Return date information is still being loaded.  Sorting tax returns by date may not have the expected effect.",
                    "Tax Return Dates Still Loading", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }

            // Clicking the current column reverses the order, and a new column starts ascending.
            // For example, the first click on ID finds SortOrder None and sets Ascending.
            if (e.Column == Sorter.SortColumn)
            {
                Sorter.SortOrder = Sorter.SortOrder == SortOrder.Ascending ? SortOrder.Descending : SortOrder.Ascending;
            }
            else
            {
                Sorter.SortColumn = e.Column;
                Sorter.SortOrder = SortOrder.Ascending;
            }
            returnView.Sort();
        }

        /// <summary>
        /// This compares list items by the current column. The ID column compares as numbers, the
        /// date column by the returns' own dates, and the other columns as case-insensitive text.
        /// </summary>
        private class ReturnSorter : IComparer
        {
            /// <summary>
            /// Compares text ignoring case, using the current culture.
            /// </summary>
            private CaseInsensitiveComparer StringCompare;

            public ReturnSorter()
            {
                SortColumn = 0;
                SortOrder = SortOrder.None;
                StringCompare = new CaseInsensitiveComparer();
            }

            public int SortColumn { get; set; }

            public SortOrder SortOrder { get; set; }

            /// <summary>
            /// Items are compared by the current column. The result is negated for descending
            /// order, and 0 is returned when no order is set, which leaves the comparison neutral.
            /// </summary>
            public int Compare(object x, object y)
            {
                int result;
                ListViewItem first = x as ListViewItem;
                ListViewItem second = y as ListViewItem;

                if (SortColumn != 0 && SortColumn != 3)
                {
                    result = StringCompare.Compare(first.SubItems[SortColumn].Text, second.SubItems[SortColumn].Text);
                }
                else if (SortColumn == 0)
                {
                    // IDs are parsed as integers, so "99" sorts before "100". Compared as text,
                    // "100" would sort first.
                    result = int.Parse(first.SubItems[0].Text) - int.Parse(second.SubItems[0].Text);
                }
                else if (!string.IsNullOrWhiteSpace(first.SubItems[3].Text) && !string.IsNullOrWhiteSpace(second.SubItems[3].Text))
                {
                    // The returns' own dates are compared, not the displayed text.
                    result = ((ModifiedDateObject)first.Tag).LastModifiedDate.CompareTo(((ModifiedDateObject)second.Tag).LastModifiedDate);
                }
                else
                {
                    // If either date cell is blank, the text is compared, so in ascending order a
                    // blank date comes before a filled one.
                    result = StringCompare.Compare(first.SubItems[3].Text, second.SubItems[3].Text);
                }

                if (SortOrder == SortOrder.Ascending)
                    return result;
                else if (SortOrder == SortOrder.Descending)
                    return -result;
                else
                    return 0;
            }
        }
    }
}
