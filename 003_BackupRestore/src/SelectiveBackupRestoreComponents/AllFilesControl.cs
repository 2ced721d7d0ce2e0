/*
 * Presents every tax return, setup file and system file from three separate display controls in
 * one checkable list, filtered by type and by a minimum modified time. It keeps its check marks in
 * step with those displays and with three group nodes in a shared tree of selected files. LoadData
 * builds the combined query that FilterFiles reads each time a filter changes, and the displays'
 * loaded event waits for that query before the first filtering. Checking or unchecking a row adds
 * or removes a child node under the matching group node and raises this control's own Checked or
 * Unchecked event for that file. The displays' events only set check marks here, with the row
 * handler detached so no change echoes back. Group labels and their place in the tree are updated
 * after a short per-group delay, except in Select All and Unselect All, which update them at once
 * and raise one event per type.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace BackupRestore.SelectiveBackupRestoreComponents
{
    /// <summary>
    /// Contains a list of all files available for selection.  These can be filtered
    /// by type and date modified
    /// </summary>
    public partial class AllFilesControl : UserControl
    {
        /// <summary>
        /// Displays tax returns
        /// </summary>
        private ReturnDisplayControl ReturnDisplay = null;

        /// <summary>
        /// Displays setup files
        /// </summary>
        private SetupFilesControl SetupFilesDisplay = null;

        /// <summary>
        /// Displays system files
        /// </summary>
        private SystemFilesControl SystemFilesDisplay = null;

        /// <summary>
        /// Represents the treenode displaying returns checked for backup
        /// </summary>
        private TreeNode ReturnsNode = null;

        /// <summary>
        /// Represents the treenode displaying setup files checked for backup
        /// </summary>
        private TreeNode SetupFilesNode = null;

        /// <summary>
        /// Represents the treenode displaying system files checked for backup
        /// </summary>
        private TreeNode SystemFilesNode = null;

        /// <summary>
        /// Represents all files
        /// </summary>
        private IEnumerable<ModifiedDateObject> AllFiles = null;

        /// <summary>
        /// Represents all the files satisfying the filters
        /// </summary>
        private IEnumerable<ModifiedDateObject> AvailableFiles = null;

        /// <summary>
        /// One timer per group node, created on the first row check change. Each is restarted on
        /// every change in its group, so a burst of changes less than 300 ms apart leads to a
        /// single label and attach/detach update, 300 ms after the last change.
        /// </summary>
        private System.Windows.Forms.Timer UpdateReturnTextTimer = null;
        private System.Windows.Forms.Timer UpdateSetupTextTimer = null;
        private System.Windows.Forms.Timer UpdateSystemTextTimer = null;

        /// <summary>
        /// Sorts files in the list view
        /// </summary>
        private AllFileSorter Sorter { get; set; }

        /// <summary>
        /// When tax returns are checked in this list
        /// </summary>
        public event TaxReturnHandler TaxReturnsChecked;

        /// <summary>
        /// When tax returns are unchecked in this list
        /// </summary>
        public event TaxReturnHandler TaxReturnsUnchecked;

        /// <summary>
        /// When setup files are checked in this list
        /// </summary>
        public event SetupFileHandler SetupFilesChecked;

        /// <summary>
        /// When setup files are unchecked in this list
        /// </summary>
        public event SetupFileHandler SetupFilesUnchecked;

        /// <summary>
        /// When system files are checked in this list
        /// </summary>
        public event SystemFileHandler SystemFilesChecked;

        /// <summary>
        /// When system files are unchecked in this list
        /// </summary>
        public event SystemFileHandler SystemFilesUnchecked;

        /// <summary>
        /// Represents a tax return being checked/unchecked
        /// </summary>
        /// <param name="returns"></param>
        public delegate void TaxReturnHandler(IEnumerable<BackupReturn> returns);

        /// <summary>
        /// Represents a setup file being checked/unchecked
        /// </summary>
        /// <param name="files"></param>
        public delegate void SetupFileHandler(IEnumerable<SetupFile> files);

        /// <summary>
        /// Represents a system file being checked/unchecked
        /// </summary>
        /// <param name="files"></param>
        public delegate void SystemFileHandler(IEnumerable<SystemFile> files);

        /// <summary>
        /// Contains the TreeView of selected files
        /// </summary>
        private TreeView SelectedView { get; set; }

        /// <summary>
        /// Sorts file information
        /// </summary>
        private class AllFileSorter : IComparer
        {
            /// <summary>
            /// Compares the text of every column other than the date column, without regard to
            /// case.
            /// </summary>
            private CaseInsensitiveComparer StringCompare;

            /// <summary>
            /// Starts on column 0 with no order, so Compare returns 0 for every pair until a column
            /// header is clicked.
            /// </summary>
            public AllFileSorter()
            {
                SortColumn = 0;
                SortOrder = SortOrder.None;
                StringCompare = new CaseInsensitiveComparer();
            }

            /// <summary>
            /// Both arguments are taken as ListView rows. Column 0 holds the description, column 1
            /// the type name and column 2 the formatted modified time, as built in FilterFiles.
            /// </summary>
            public int Compare(object x, object y)
            {
                var xItem = x as ListViewItem;
                var yItem = y as ListViewItem;

                int result;
                if (SortColumn != 2)
                    result = StringCompare.Compare((x as ListViewItem).SubItems[SortColumn].Text, (y as ListViewItem).SubItems[SortColumn].Text);
                else
                {
                    // Dates are compared by the items' own dates, not the displayed text. If either
                    // side is blank, the columns fall back to a text compare, which puts blank
                    // dates before dated ones in ascending order.
                    if (!String.IsNullOrWhiteSpace(xItem.SubItems[2].Text) && !String.IsNullOrWhiteSpace(yItem.SubItems[2].Text))
                        result = ((ModifiedDateObject)xItem.Tag).LastModifiedDate.CompareTo(((ModifiedDateObject)yItem.Tag).LastModifiedDate);
                    else
                        result = StringCompare.Compare(xItem.SubItems[2].Text, yItem.SubItems[2].Text);
                }

                // The raw result is kept for Ascending, negated for Descending and replaced by 0
                // for None. For example, comparing the type texts "Setup File" and "Tax Return"
                // gives a negative result, so setup rows come first in ascending order and last in
                // descending order.
                if (SortOrder == SortOrder.Ascending)
                    return result;
                else if (SortOrder == SortOrder.Descending)
                    return -result;
                else return 0;
            }

            public int SortColumn { get; set; }

            public SortOrder SortOrder { get; set; }
        }

        /// <summary>
        /// The three tree nodes are group nodes shared with the caller. This control adds and
        /// removes their children and attaches or detaches them from selectedView, but it never
        /// creates them. Because the display events are subscribed here, check changes in the
        /// displays reach this list from construction on, before any rows exist.
        /// </summary>
        public AllFilesControl(ReturnDisplayControl returnDisplay, SetupFilesControl setupFilesDisplay, SystemFilesControl systemFilesDisplay, TreeView selectedView, TreeNode returnsNode, TreeNode setupFilesNode, TreeNode systemFilesNode)
        {
            this.InitializeComponent();

            // Avoid distractions
            this.fileModifiedAfterPicker.ValueChanged -= this.fileModifiedAfterPicker_ValueChanged;
            // Value is set while the handler is removed so FilterFiles does not run now, while
            // AllFiles is still null because LoadData has not been called yet.
            this.fileModifiedAfterPicker.Value = DateTime.Today;
            this.fileModifiedAfterPicker.ValueChanged += this.fileModifiedAfterPicker_ValueChanged;

            this.ReturnDisplay = returnDisplay;
            this.ReturnDisplay.TaxReturnsChecked += this.ReturnDisplay_TaxReturnsChecked;
            this.ReturnDisplay.TaxReturnsUnchecked += this.ReturnDisplay_TaxReturnsUnchecked;
            this.ReturnDisplay.TaxReturnsFullyLoaded += this.ReturnDisplay_TaxReturnsFullyLoaded;

            this.SetupFilesDisplay = setupFilesDisplay;
            this.SetupFilesDisplay.SetupFilesChecked += this.SetupFilesDisplay_SetupFilesChecked;
            this.SetupFilesDisplay.SetupFilesUnchecked += this.SetupFilesDisplay_SetupFilesUnchecked;

            this.SystemFilesDisplay = systemFilesDisplay;
            this.SystemFilesDisplay.SystemFilesChecked += this.SystemFilesDisplay_SystemFilesChecked;
            this.SystemFilesDisplay.SystemFilesUnchecked += this.SystemFilesDisplay_SystemFilesUnchecked;

            this.SelectedView = selectedView;

            this.ReturnsNode = returnsNode;
            this.SetupFilesNode = setupFilesNode;
            this.SystemFilesNode = systemFilesNode;

            this.Sorter = new AllFileSorter();
        }

        /// <summary>
        /// Copies check marks made in the return display onto the matching rows here. The row
        /// handler is removed first so that setting Checked neither adds tree nodes nor raises
        /// TaxReturnsChecked back to the display. It is put back at the end.
        /// </summary>
        private void ReturnDisplay_TaxReturnsChecked(IEnumerable<BackupReturn> returns)
        {
            this.fileView.ItemChecked -= this.fileView_ItemChecked;
            this.fileView.BeginUpdate();
            this.fileView.Enabled = false;

            // Rows are matched by the numeric value of the return Id, so int.Parse must succeed
            // for every return row and for every incoming return. Returns hidden by the current
            // filters have no row and are skipped.
            var allReturns = this.fileView.Items.Cast<ListViewItem>()
                .Where(t => t.Tag is BackupReturn)
                .Select(t => new { Id = int.Parse((t.Tag as BackupReturn).Id), Item = t })
                .OrderBy(r => r.Id)
                .ToList();

            foreach (var taxReturn in returns)
            {
                var returnId = int.Parse(taxReturn.Id);
                var item = allReturns.FirstOrDefault(r => r.Id == returnId);
                if (item != null)
                    item.Item.Checked = true;
            }

            this.fileView.Enabled = true;
            this.fileView.EndUpdate();
            this.fileView.ItemChecked += this.fileView_ItemChecked;
        }

        /// <summary>
        /// Same steps as the checked handler, but clears the check mark on each matching row.
        /// </summary>
        private void ReturnDisplay_TaxReturnsUnchecked(IEnumerable<BackupReturn> returns)
        {
            this.fileView.ItemChecked -= this.fileView_ItemChecked;
            this.fileView.BeginUpdate();
            this.fileView.Enabled = false;

            var allReturns = this.fileView.Items.Cast<ListViewItem>()
                .Where(t => t.Tag is BackupReturn)
                .Select(t => new { Id = int.Parse((t.Tag as BackupReturn).Id), Item = t })
                .OrderBy(r => r.Id)
                .ToList();

            foreach (var taxReturn in returns)
            {
                var returnId = int.Parse(taxReturn.Id);
                var item = allReturns.FirstOrDefault(r => r.Id == returnId);
                if (item != null)
                    item.Item.Checked = false;
            }

            this.fileView.Enabled = true;
            this.fileView.EndUpdate();
            this.fileView.ItemChecked += this.fileView_ItemChecked;
        }

        /// <summary>
        /// Runs the first filtering once returns have finished loading. The work starts on a pool
        /// task because it must first wait for LoadData to assign AllFiles. The UI updates are then
        /// sent back to the control's own thread.
        /// </summary>
        private void ReturnDisplay_TaxReturnsFullyLoaded()
        {
            Task.Factory.StartNew(() =>
            {
                // Spins without sleeping until AllFiles is non-null.
                while(this.AllFiles == null) { }    // Wait till Return Walker completes its initial load

                // BeginInvoke needs a window handle. When none exists yet, the same steps are
                // queued on HandleCreated instead.
                if (this.IsHandleCreated)
                    this.BeginInvoke((Action)(() =>
                    {
                        this.FilterFiles();
                        // Resets the filter label and turns on the date filter check box, which
                        // the designer leaves disabled. The picker follows the current state of
                        // that check box.
                        this.filterLabel.Text = "Filter Files Displayed:";
                        this.filesModifiedAfterCheck.Enabled = true;
                        this.fileModifiedAfterPicker.Enabled = this.filesModifiedAfterCheck.Checked;
                    }));
                else
                {
                    // The handler is declared before it is assigned so the lambda can unsubscribe
                    // itself, which makes it run only on the first HandleCreated.
                    EventHandler handleCreatedAction = null;
                    handleCreatedAction = (s, e) => 
                    {
                        this.FilterFiles();
                        this.filterLabel.Text = "Filter Files Displayed:";
                        this.filesModifiedAfterCheck.Enabled = true;
                        this.fileModifiedAfterPicker.Enabled = this.filesModifiedAfterCheck.Checked;
                        this.HandleCreated -= handleCreatedAction;
                    };
                    this.HandleCreated += handleCreatedAction;
                }
            });
        }

        /// <summary>
        /// Copies check marks from the setup file display, matching rows by Description with
        /// ordinal string equality. If two setup rows share a description, only the first one is
        /// changed.
        /// </summary>
        private void SetupFilesDisplay_SetupFilesChecked(IEnumerable<SetupFile> files)
        {
            this.fileView.ItemChecked -= this.fileView_ItemChecked;
            this.fileView.BeginUpdate();
            this.fileView.Enabled = false;

            var allFiles = this.fileView.Items.Cast<ListViewItem>()
                .Where(t => t.Tag is SetupFile)
                .Select(t => new { Description = (t.Tag as SetupFile).Description, Item = t })
                .ToList();

            foreach (var setupFile in files)
            {
                var key = allFiles.FirstOrDefault(f => f.Description == setupFile.Description);
                if (key != null)
                    key.Item.Checked = true;
            }

            this.fileView.Enabled = true;
            this.fileView.EndUpdate();
            this.fileView.ItemChecked += this.fileView_ItemChecked;
        }

        /// <summary>
        /// Clears the check marks on setup rows whose Description equals an incoming file's. The
        /// row handler is removed meanwhile, as in the other handlers of this kind.
        /// </summary>
        private void SetupFilesDisplay_SetupFilesUnchecked(IEnumerable<SetupFile> files)
        {
            this.fileView.ItemChecked -= this.fileView_ItemChecked;
            this.fileView.BeginUpdate();
            this.fileView.Enabled = false;

            var allFiles = this.fileView.Items.Cast<ListViewItem>()
                .Where(t => t.Tag is SetupFile)
                .Select(t => new { Description = (t.Tag as SetupFile).Description, Item = t })
                .ToList();

            foreach (var file in files)
            {
                var key = allFiles.FirstOrDefault(f => f.Description == file.Description);
                if (key != null)
                    key.Item.Checked = false;
            }

            this.fileView.Enabled = true;
            this.fileView.EndUpdate();
            this.fileView.ItemChecked += this.fileView_ItemChecked;
        }

        /// <summary>
        /// Copies system file check marks by Description, in the same way as the setup file
        /// handler.
        /// </summary>
        private void SystemFilesDisplay_SystemFilesChecked(IEnumerable<SystemFile> files)
        {
            this.fileView.ItemChecked -= this.fileView_ItemChecked;
            this.fileView.BeginUpdate();
            this.fileView.Enabled = false;

            var allFiles = this.fileView.Items.Cast<ListViewItem>()
                .Where(t => t.Tag is SystemFile)
                .Select(t => new { Description = (t.Tag as SystemFile).Description, Item = t })
                .ToList();

            foreach (var systemFile in files)
            {
                var key = allFiles.FirstOrDefault(f => f.Description == systemFile.Description);
                if (key != null)
                    key.Item.Checked = true;
            }

            this.fileView.Enabled = true;
            this.fileView.EndUpdate();
            this.fileView.ItemChecked += this.fileView_ItemChecked;
        }

        private void SystemFilesDisplay_SystemFilesUnchecked(IEnumerable<SystemFile> files)
        {
            this.fileView.ItemChecked -= this.fileView_ItemChecked;
            this.fileView.BeginUpdate();
            this.fileView.Enabled = false;

            var allFiles = this.fileView.Items.Cast<ListViewItem>()
                .Where(t => t.Tag is SystemFile)
                .Select(t => new { Description = (t.Tag as SystemFile).Description, Item = t })
                .ToList();

            foreach (var file in files)
            {
                var key = allFiles.FirstOrDefault(f => f.Description == file.Description);
                if (key != null)
                    key.Item.Checked = false;
            }

            this.fileView.Enabled = true;
            this.fileView.EndUpdate();
            this.fileView.ItemChecked += this.fileView_ItemChecked;
        }

        /// <summary>
        /// Loads all returns and files selected into the display
        /// </summary>
        public void LoadData()
        {
            // Union drops duplicates according to each object's Equals and GetHashCode. The query
            // is deferred: the three properties are read now, but the collections they return here
            // are enumerated again each time FilterFiles reads AllFiles.
            this.AllFiles = this.ReturnDisplay.AllReturns.Cast<ModifiedDateObject>()
                .Union(this.SetupFilesDisplay.AllFiles.Cast<ModifiedDateObject>())
                .Union(this.SystemFilesDisplay.AllFiles.Cast<ModifiedDateObject>());
        }

        /// <summary>
        /// Filters the data according to the selected filters
        /// </summary>
        public void FilterFiles()
        {
            // Collects the files currently shown under the three group nodes, using each node's
            // Tag, so that their rows can be checked again after the list is rebuilt.
            var SelectedFiles = this.ReturnsNode.Nodes.Cast<TreeNode>().Select(n => n.Tag as ModifiedDateObject)
                .Union(this.SetupFilesNode.Nodes.Cast<TreeNode>().Select(n => n.Tag as ModifiedDateObject))
                .Union(this.SystemFilesNode.Nodes.Cast<TreeNode>().Select(n => n.Tag as ModifiedDateObject)).ToList();

            // Removed so that clearing and re-checking rows does not change the tree or raise
            // events. It is attached again after the re-check loop.
            this.fileView.ItemChecked -= this.fileView_ItemChecked;

            if (AllFiles == null)
                MessageBox.Show("AllFiles should never be null!");

            // Files are gathered in type order: all returns, then setup files, then system files,
            // for each type box that is checked. With no type box checked, the list ends up empty.
            var restrictions = new List<ModifiedDateObject>();

            if (this.returnCheck.Checked)
                restrictions.AddRange(this.AllFiles.Where(f => f is BackupReturn));

            if (this.setupCheck.Checked)
                restrictions.AddRange(this.AllFiles.Where(f => f is SetupFile));

            if (this.systemCheck.Checked)
                restrictions.AddRange(this.AllFiles.Where(f => f is SystemFile));

            // Keeps only files whose modified time is at or after the picker value, time included.
            // With the picker at midnight today, a file modified at 23:59 yesterday is dropped and
            // one modified at 00:00 today is kept. Files with the default DateTime are always
            // dropped while this filter is on.
            if (this.filesModifiedAfterCheck.Checked)
            {
                restrictions = restrictions.Where(f => f.LastModifiedDate >= this.fileModifiedAfterPicker.Value).ToList();
            }

            // AvailableFiles holds the filtered set, and the rows below are built from it.
            this.AvailableFiles = restrictions;

            this.fileView.BeginUpdate();
            this.fileView.Enabled = false;
            this.fileView.Items.Clear();

            this.fileView.ListViewItemSorter = null; // Disable sorting while items are added

            foreach (var modifiedDateObject in this.AvailableFiles)
            {
                if (modifiedDateObject is BackupReturn)
                {
                    var taxReturn = modifiedDateObject as BackupReturn;
                    // A return row shows the short type description, the Id and the entity name,
                    // and the lookup must contain taxReturn.Type. Files with the default DateTime
                    // get a blank date cell, which the sorter then compares as text.
                    this.fileView.Items.Add(new ListViewItem(new string[] {
                        EnumToStringMapper.ReturnTypeToShortDescription[taxReturn.Type] + " - " + taxReturn.Id + " " + taxReturn.EntityName,
                        "Tax Return",
                        modifiedDateObject.LastModifiedDate != default(DateTime) ? modifiedDateObject.LastModifiedDate.ToString("M/dd/yy h:mm tt") : string.Empty
                    })
                    { Tag = modifiedDateObject });
                }
                else if (modifiedDateObject is SetupFile)
                {
                    var setupFile = modifiedDateObject as SetupFile;
                    this.fileView.Items.Add(new ListViewItem(new string[] {
                        setupFile.Description ?? "",
                        "Setup File",
                        modifiedDateObject.LastModifiedDate != default(DateTime) ? modifiedDateObject.LastModifiedDate.ToString("M/dd/yy h:mm tt") : string.Empty
                    })
                    { Tag = modifiedDateObject });
                }
                else if (modifiedDateObject is SystemFile)
                {
                    var systemFile = modifiedDateObject as SystemFile;
                    this.fileView.Items.Add(new ListViewItem(new string[] {
                        systemFile.Description ?? "",
                        "System File",
                        modifiedDateObject.LastModifiedDate != default(DateTime) ? modifiedDateObject.LastModifiedDate.ToString("M/dd/yy h:mm tt") : string.Empty
                    })
                    { Tag = modifiedDateObject });
                }
            }

            // The sorter is attached again and applied once to the whole list, keeping the column
            // and order chosen by the last header click.
            this.fileView.ListViewItemSorter = this.Sorter;
            this.fileView.Sort();

            // A row is checked again when its Tag is the same object as a selected node's Tag.
            // Because one side is typed as object, the == here compares references.
            for (int i = 0; i < this.fileView.Items.Count; i++)
            {
                var item = this.fileView.Items[i];
                var file = item.Tag;
                var selectedFile = SelectedFiles.FirstOrDefault(f => f == file);
                if (selectedFile != null)
                    item.Checked = true;
            }

            this.fileView.ItemChecked += this.fileView_ItemChecked;
            this.fileView.Enabled = true;
            this.fileView.EndUpdate();
        }

        /// <summary>
        /// Shared by the three type check boxes. Any change rebuilds the list.
        /// </summary>
        private void filter_CheckedChanged(object sender, EventArgs e)
        {
            this.FilterFiles();
        }

        /// <summary>
        /// The picker can be used only while the date filter is on. Both branches rebuild the list,
        /// because turning the filter on or off changes which rows pass.
        /// </summary>
        private void filesModifiedAfterCheck_CheckedChanged(object sender, EventArgs e)
        {
            if (this.filesModifiedAfterCheck.Checked)
            {
                this.fileModifiedAfterPicker.Enabled = true;
                this.FilterFiles();
            }
            else
            {
                this.fileModifiedAfterPicker.Enabled = false;
                this.FilterFiles();
            }
        }

        /// <summary>
        /// Each new date rebuilds the list. The rows change only while the date filter box is
        /// checked.
        /// </summary>
        private void fileModifiedAfterPicker_ValueChanged(object sender, EventArgs e)
        {
            this.FilterFiles();
        }

        /// <summary>
        /// Handles a user's check change on one row. It updates the children of the matching group
        /// node and raises this control's Checked or Unchecked event with that one file. The label
        /// text and the group node's place in SelectedView are left to that group's timer.
        /// </summary>
        private void fileView_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            // Tick for the returns group. When the group has children, its node is added to
            // SelectedView if detached and labelled with its count, such as "Tax Returns (3)" for
            // three children. When it has none, the node gets its bare label back and is detached.
            // The timer stops itself, so each start gives exactly one tick.
            if (this.UpdateReturnTextTimer == null)
            {
                this.UpdateReturnTextTimer = new Timer();
                this.UpdateReturnTextTimer.Interval = 300;
                this.UpdateReturnTextTimer.Tick += (s, args) =>
                {
                    if (this.ReturnsNode.Nodes.Count > 0)
                    {
                        if (this.ReturnsNode.TreeView == null)
                            this.SelectedView.Nodes.Add(this.ReturnsNode);
                        this.ReturnsNode.Text = string.Format("Tax Returns ({0})", this.ReturnsNode.Nodes.Count);
                    }
                    else
                    {
                        this.ReturnsNode.Text = "Tax Returns";
                        this.ReturnsNode.Remove();
                    }

                    this.UpdateReturnTextTimer.Stop();
                };
            }

            // Same timer logic, applied to the setup file group node.
            if (this.UpdateSetupTextTimer == null)
            {
                this.UpdateSetupTextTimer = new Timer();
                this.UpdateSetupTextTimer.Interval = 300;
                this.UpdateSetupTextTimer.Tick += (s, args) =>
                {
                    if (this.SetupFilesNode.Nodes.Count > 0)
                    {
                        if (this.SetupFilesNode.TreeView == null)
                            this.SelectedView.Nodes.Add(this.SetupFilesNode);
                        this.SetupFilesNode.Text = string.Format("Setup Files ({0})", this.SetupFilesNode.Nodes.Count);
                    }
                    else
                    {
                        this.SetupFilesNode.Text = "Setup Files";
                        this.SetupFilesNode.Remove();
                    }

                    this.UpdateSetupTextTimer.Stop();
                };
            }

            // Same timer logic, applied to the system file group node.
            if (this.UpdateSystemTextTimer == null)
            {
                this.UpdateSystemTextTimer = new Timer();
                this.UpdateSystemTextTimer.Interval = 300;
                this.UpdateSystemTextTimer.Tick += (s, args) =>
                {
                    if (this.SystemFilesNode.Nodes.Count > 0)
                    {
                        if (this.SystemFilesNode.TreeView == null)
                            this.SelectedView.Nodes.Add(this.SystemFilesNode);
                        this.SystemFilesNode.Text = string.Format("System Files ({0})", this.SystemFilesNode.Nodes.Count);
                    }
                    else
                    {
                        this.SystemFilesNode.Text = "System Files";
                        this.SystemFilesNode.Remove();
                    }

                    this.UpdateSystemTextTimer.Stop();
                };
            }

            if (e.Item.Checked)
            {
                var item = e.Item.Tag;
                if (item is BackupReturn)
                {
                    var taxReturn = item as BackupReturn;

                    // A node is added only when no node under the group already holds this return
                    // object. Repeated check events for one row therefore add no duplicate node
                    // and raise no second event.
                    if (!this.ReturnsNode.Nodes.Cast<TreeNode>().Any(n => n.Tag == taxReturn))
                    {
                        var node = this.ReturnsNode.Nodes.Add(taxReturn.Id + " - " + taxReturn.EntityName);
                        Console.WriteLine("Added!");
                        node.Tag = taxReturn;

                        // Calling Stop and then Start restarts the 300 ms wait, so the label is
                        // set once, after the last of several quick changes.
                        this.UpdateReturnTextTimer.Stop();
                        this.UpdateReturnTextTimer.Start();

                        this.TaxReturnsChecked?.Invoke(new BackupReturn[] { taxReturn });
                    }
                }
                else if (item is SetupFile)
                {
                    var file = item as SetupFile;

                    // Setup file nodes are labelled with the file Description and added only if no
                    // existing node holds the same object.
                    if (!this.SetupFilesNode.Nodes.Cast<TreeNode>().Any(n => n.Tag == file))
                    {
                        var node = this.SetupFilesNode.Nodes.Add(file.Description);
                        node.Tag = file;

                        this.UpdateSetupTextTimer.Stop();
                        this.UpdateSetupTextTimer.Start();

                        this.SetupFilesChecked?.Invoke(new SetupFile[] { file });
                    }
                }
                else if (item is SystemFile)
                {
                    var file = item as SystemFile;

                    // Same duplicate check for system files, which are also labelled with their
                    // Description.
                    if (!this.SystemFilesNode.Nodes.Cast<TreeNode>().Any(n => n.Tag == file))
                    {
                        var node = this.SystemFilesNode.Nodes.Add(file.Description);
                        node.Tag = file;

                        this.UpdateSystemTextTimer.Stop();
                        this.UpdateSystemTextTimer.Start();

                        this.SystemFilesChecked?.Invoke(new SystemFile[] { file });
                    }
                }
            }
            else
            {
                var item = e.Item.Tag;
                TreeNode treeViewItem = null;
                // The three group nodes are searched one level deep, whether or not they are
                // attached to SelectedView yet. If nothing is found, no node is removed and no
                // Unchecked event is raised.
                foreach (var node in new[] { this.ReturnsNode, this.SetupFilesNode, this.SystemFilesNode }.SelectMany(n => n.Nodes.Cast<TreeNode>()))
                {
                    if (node.Tag == item)
                    {
                        treeViewItem = node;
                        break;
                    }
                }
                // The type of the row's Tag decides which group timer is restarted and which
                // Unchecked event is raised. The node that was found is removed in every case.
                if (treeViewItem != null)
                {
                    if (item is BackupReturn)
                    {
                        treeViewItem.Remove();
                        Console.WriteLine("Removed!");

                        this.UpdateReturnTextTimer.Stop();
                        this.UpdateReturnTextTimer.Start();

                        this.TaxReturnsUnchecked?.Invoke(new BackupReturn[] { item as BackupReturn });
                    }
                    else if (item is SetupFile)
                    {
                        treeViewItem.Remove();

                        this.UpdateSetupTextTimer.Stop();
                        this.UpdateSetupTextTimer.Start();

                        this.SetupFilesUnchecked?.Invoke(new SetupFile[] { item as SetupFile });
                    }
                    else if (item is SystemFile)
                    {
                        treeViewItem.Remove();

                        this.UpdateSystemTextTimer.Stop();
                        this.UpdateSystemTextTimer.Start();

                        this.SystemFilesUnchecked?.Invoke(new SystemFile[] { item as SystemFile });
                    }
                }
            }
        }

        /// <summary>
        /// Checks every unchecked visible row while the row handler is removed. It then adds the
        /// nodes and raises the Checked events here in one batch per type, instead of once per row.
        /// Rows hidden by the filters are left untouched.
        /// </summary>
        private void selectAllButton_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            List<ModifiedDateObject> itemsToSelect = new List<ModifiedDateObject>();

            this.fileView.ItemChecked -= this.fileView_ItemChecked;
            this.fileView.BeginUpdate();

            foreach (var item in this.fileView.Items.Cast<ListViewItem>())
            {
                if (!item.Checked)
                {
                    item.Checked = true;
                    // Only rows that were unchecked are collected, so a row checked before the
                    // click gets no second node.
                    itemsToSelect.Add(item.Tag as ModifiedDateObject);
                }
            }

            this.fileView.EndUpdate();
            this.fileView.ItemChecked += this.fileView_ItemChecked;
            this.SelectedView.BeginUpdate();

            // Rows are grouped by their exact runtime type, so only objects whose type is exactly
            // BackupReturn, SetupFile or SystemFile match the three lookups below.
            var groups = itemsToSelect.GroupBy(o => o.GetType())
                .ToDictionary(o => o.Key, o => o.Select(p => p as ModifiedDateObject));

            if (groups.ContainsKey(typeof(BackupReturn)))
            {
                var backupReturns = groups[typeof(BackupReturn)].Cast<BackupReturn>();
                // The group node is attached if needed and its label is set right away, without
                // the timer. Listeners receive the whole batch of returns in a single event.
                if (this.ReturnsNode.TreeView == null)
                    this.SelectedView.Nodes.Add(this.ReturnsNode);
                foreach (var taxReturn in backupReturns)
                {
                    var node = this.ReturnsNode.Nodes.Add(taxReturn.Id + " - " + taxReturn.EntityName);
                    node.Tag = taxReturn;
                }
                this.ReturnsNode.Text = string.Format("Tax Returns ({0})", this.ReturnsNode.Nodes.Count);
                
                this.TaxReturnsChecked?.Invoke(backupReturns);
            }

            if (groups.ContainsKey(typeof(SetupFile)))
            {
                var setupFiles = groups[typeof(SetupFile)].Cast<SetupFile>();
                if (this.SetupFilesNode.TreeView == null)
                    this.SelectedView.Nodes.Add(this.SetupFilesNode);
                foreach (var setupFile in setupFiles)
                {
                    var node = this.SetupFilesNode.Nodes.Add(setupFile.Description);
                    node.Tag = setupFile;
                }
                this.SetupFilesNode.Text = string.Format("Setup Files ({0})", this.SetupFilesNode.Nodes.Count);

                this.SetupFilesChecked?.Invoke(setupFiles);
            }

            if (groups.ContainsKey(typeof(SystemFile)))
            {
                var systemFiles = groups[typeof(SystemFile)].Cast<SystemFile>();
                if (this.SystemFilesNode.TreeView == null)
                    this.SelectedView.Nodes.Add(this.SystemFilesNode);
                foreach (var systemFile in systemFiles)
                {
                    var node = this.SystemFilesNode.Nodes.Add(systemFile.Description);
                    node.Tag = systemFile;
                }
                this.SystemFilesNode.Text = string.Format("System Files ({0})", this.SystemFilesNode.Nodes.Count);

                this.SystemFilesChecked?.Invoke(systemFiles);
            }

            this.SelectedView.EndUpdate();

            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// Reverse of Select All. It clears every checked visible row, removes each row's node and
        /// raises one Unchecked event per type for all of them.
        /// </summary>
        private void unselectAllButton_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            List<ModifiedDateObject> itemsToUnselect = new List<ModifiedDateObject>();

            this.fileView.ItemChecked -= this.fileView_ItemChecked;
            this.fileView.BeginUpdate();

            foreach (var item in this.fileView.Items.Cast<ListViewItem>())
            {
                if (item.Checked)
                {
                    item.Checked = false;
                    itemsToUnselect.Add(item.Tag as ModifiedDateObject);
                }
            }
            this.fileView.EndUpdate();
            this.fileView.ItemChecked += this.fileView_ItemChecked;

            this.SelectedView.BeginUpdate();

            var groups = itemsToUnselect.GroupBy(o => o.GetType())
                .ToDictionary(o => o.Key, o => o.Select(p => p as ModifiedDateObject));

            if (groups.ContainsKey(typeof(BackupReturn)))
            {
                var backupReturns = groups[typeof(BackupReturn)].Cast<BackupReturn>();
                foreach (var taxReturn in backupReturns)
                {
                    // First requires each collected return to have a node under the returns group
                    // whose Tag is that same object.
                    var node = this.ReturnsNode.Nodes.Cast<TreeNode>().First(n => n.Tag == taxReturn);
                    node.Remove();
                }
                // An emptied group gets its bare label back and is taken out of SelectedView at
                // once, just as the timer would do.
                if (this.ReturnsNode.Nodes.Count > 0)
                    this.ReturnsNode.Text = string.Format("Tax Returns ({0})", this.ReturnsNode.Nodes.Count);
                else
                {
                    this.ReturnsNode.Text = "Tax Returns";
                    this.ReturnsNode.Remove();
                }

                this.TaxReturnsUnchecked?.Invoke(backupReturns);
            }

            if (groups.ContainsKey(typeof(SetupFile)))
            {
                var setupFiles = groups[typeof(SetupFile)].Cast<SetupFile>();
                foreach (var setupFile in setupFiles)
                {
                    var node = this.SetupFilesNode.Nodes.Cast<TreeNode>().First(n => n.Tag == setupFile);
                    node.Remove();
                }
                if (this.SetupFilesNode.Nodes.Count > 0)
                    this.SetupFilesNode.Text = string.Format("Setup Files ({0})", this.SetupFilesNode.Nodes.Count);
                else
                {
                    this.SetupFilesNode.Text = "Setup Files";
                    this.SetupFilesNode.Remove();
                }

                this.SetupFilesUnchecked?.Invoke(setupFiles);
            }

            if (groups.ContainsKey(typeof(SystemFile)))
            {
                var systemFiles = groups[typeof(SystemFile)].Cast<SystemFile>();
                foreach (var systemFile in systemFiles)
                {
                    var node = this.SystemFilesNode.Nodes.Cast<TreeNode>().First(n => n.Tag == systemFile);
                    node.Remove();
                }
                if (this.SystemFilesNode.Nodes.Count > 0)
                    this.SystemFilesNode.Text = string.Format("System Files ({0})", this.SystemFilesNode.Nodes.Count);
                else
                {
                    this.SystemFilesNode.Text = "System Files";
                    this.SystemFilesNode.Remove();
                }

                this.SystemFilesUnchecked?.Invoke(systemFiles);
            }

            this.SelectedView.EndUpdate();

            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// Clicking the current sort column switches between ascending and descending, and clicking
        /// another column sorts it ascending. From the initial state, a first click on column 0
        /// finds the order set to None and changes it to Ascending.
        /// </summary>
        private void fileView_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            // Column 2 holds the modified times. The warning shown while the return walker is
            // running does not stop the sort.
            if (e.Column == 2 &&
                this.ReturnDisplay.IsReturnWalkerRunning)
            {
                MessageBox.Show("Tax Return date information is still being loaded.  Sorting tax returns by date may not have the expected effect.", "Tax Return Dates Still Loading", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }

            // Toggle sort order
            if (e.Column == Sorter.SortColumn)
            {
                if (Sorter.SortOrder == SortOrder.Ascending)
                    Sorter.SortOrder = SortOrder.Descending;
                else
                    Sorter.SortOrder = SortOrder.Ascending;
            }

            // Change sort column
            else
            {
                Sorter.SortColumn = e.Column;
                Sorter.SortOrder = SortOrder.Ascending;
            }

            this.fileView.Sort();
        }
    }
}
