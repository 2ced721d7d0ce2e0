namespace BackupRestore.SelectiveBackupRestoreComponents
{
    using NetCommon;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Linq;
    using System.Windows.Forms;

    /// <summary>
    /// Display a list of letters,bills,etc.
    /// </summary>
    public class SetupFilesControl : UserControl
    {
        /// <summary>
        /// Handler for events carrying setup files
        /// </summary>
        /// <param name="files">Files involved</param>
        public delegate void SetupFileHandler(IEnumerable<SetupFile> files);

        private WindowTextBorderGroupBox windowTextBorderGroupBox1;
        private ListView fileView;
        private ColumnHeader descriptionColumn;
        private ColumnHeader typeColumn;
        private ColumnHeader lastModifiedColumn;
        private FlowLayoutPanel flowLayoutPanel1;
        private CheckBox fedCheck;
        private CheckBox stateCheck;
        private CheckBox setupCheck;
        private DateTimePicker modifiedAfterPicker;
        private Button selectAllButton;
        private Button unselectAllButton;
        private CheckBox modifiedDateCheck;
        private CheckBox comCheck;
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// All files
        /// </summary>
        public List<SetupFile> AllFiles { get; private set; } = null;
        /// <summary>
        /// Files we're allowing the user to choose from
        /// </summary>
        private IEnumerable<SetupFile> AvailableFiles = null;
        /// <summary>
        /// Indicates whether we're still creating components
        /// </summary>
        private bool IsHandleBeingCreated = false;
        /// <summary>
        /// Timer used to delay updating node and tab page text, seems to have some funny business
        /// with possible deadlock otherwise
        /// </summary>
        private Timer UpdateTextTimer = null;
        /// <summary>
        /// Occurs when files in this view are checked
        /// </summary>
        public event SetupFileHandler SetupFilesChecked;
        /// <summary>
        /// Occurs when files in this view are unchecked
        /// </summary>
        public event SetupFileHandler SetupFilesUnchecked;
        /// <summary>
        /// View of the checked files
        /// </summary>
        private TreeView SelectedView { get; set; }
        /// <summary>
        /// Root node in the selected view for setup files
        /// </summary>
        private TreeNode SetupFilesNode { get; set; }
        /// <summary>
        /// Sorter for the list view items
        /// </summary>
        private SetupFileSorter Sorter { get; set; }
        /// <summary>
        /// Contructor
        /// </summary>
        /// <param name="setupFilesNode">Root node for setup files in the selected view</param>
        public SetupFilesControl(TreeNode setupFilesNode)
        {
            // InitializeComponent wires ValueChanged, so the handler is detached while the date is
            // set. Otherwise FilterFiles would run now, before SetupFilesNode is assigned and
            // before any LoadData call has filled AllFiles, and it would throw.
            this.InitializeComponent();
            // init the date picker date to today
            this.modifiedAfterPicker.ValueChanged -= this.modifiedAfterPicker_ValueChanged;
            this.modifiedAfterPicker.Value = DateTime.Today;
            this.modifiedAfterPicker.ValueChanged += this.modifiedAfterPicker_ValueChanged;
            // grab the setup files node
            this.SetupFilesNode = setupFilesNode;
            // this will be the checked files tree view
            this.SelectedView = setupFilesNode.TreeView;
            // remove the parent
            this.SetupFilesNode.Remove();
            // instantiate sorter
            this.Sorter = new SetupFileSorter();
        }

        /// <summary>
        /// Hook up events for the all files display
        /// </summary>
        /// <param name="allFilesDisplay">Object to register</param>
        public void RegisterWithAllFilesDisplay(AllFilesControl allFilesDisplay)
        {
            // The two handlers below only set check marks with ItemChecked detached. Changes
            // coming from the other display are therefore not raised back to it.
            allFilesDisplay.SetupFilesChecked += this.AllFilesDisplay_SetupFilesChecked;
            allFilesDisplay.SetupFilesUnchecked += this.AllFilesDisplay_SetupFilesUnchecked;
        }

        /// <summary>
        /// Checks the item in the list view
        /// </summary>
        /// <param name="files">Files to check</param>
        private void AllFilesDisplay_SetupFilesChecked(IEnumerable<SetupFile> files)
        {
            this.fileView.ItemChecked -= this.fileView_ItemChecked;
            this.fileView.BeginUpdate();
            foreach (SetupFile file in files)
            {
                // Items are matched to files by reference through Tag. Files hidden by the current
                // filter have no item and are skipped.
                ListViewItem found = this.fileView.Items.Cast<ListViewItem>().FirstOrDefault(t => t.Tag == file);
                if (found != null) { found.Checked = true; }
            }
            this.fileView.EndUpdate();
            this.fileView.ItemChecked += this.fileView_ItemChecked;
        }

        /// <summary>
        /// Unchecks the item in the list view
        /// </summary>
        /// <param name="files">Files to uncheck</param>
        private void AllFilesDisplay_SetupFilesUnchecked(IEnumerable<SetupFile> files)
        {
            this.fileView.ItemChecked -= this.fileView_ItemChecked;
            this.fileView.BeginUpdate();
            foreach (SetupFile file in files)
            {
                ListViewItem found = this.fileView.Items.Cast<ListViewItem>().FirstOrDefault(t => t.Tag == file);
                if (found != null) { found.Checked = false; }
            }
            this.fileView.EndUpdate();
            this.fileView.ItemChecked += this.fileView_ItemChecked;
        }

        /// <summary>
        /// Marks that the handle is being created
        /// </summary>
        protected override void OnHandleCreated(EventArgs e)
        {
            // IsHandleBeingCreated stays true from handle creation until OnLoad has finished, and
            // fileView_ItemChecked ignores changes in that span.
            this.IsHandleBeingCreated = true;
            base.OnHandleCreated(e);
        }

        /// <summary>
        /// Marks that the control is done being created
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            this.IsHandleBeingCreated = false;
        }

        /// <summary>
        /// Load all of the setup files
        /// </summary>
        /// <param name="token">Cancellation token</param>
        public void LoadData(System.Threading.CancellationToken token)
        {
            // combine the setup file collections into one
            this.AllFiles = new List<SetupFile>();
            this.AllFiles.AddRange(CommonOperations.GetFederalPricingFiles());
            // A cancel between sources throws OperationCanceledException and leaves AllFiles
            // holding only the sources read so far.
            if (token.IsCancellationRequested) { token.ThrowIfCancellationRequested(); }
            this.AllFiles.AddRange(CommonOperations.GetStatePricingFiles());
            if (token.IsCancellationRequested) { token.ThrowIfCancellationRequested(); }
            this.AllFiles.AddRange(CommonOperations.GetCommunicationEditorFiles());
            if (token.IsCancellationRequested) { token.ThrowIfCancellationRequested(); }
            this.AllFiles.AddRange(CommonOperations.GetSetupFiles());
        }

        /// <summary>
        /// Load all of the setup file from the specification
        /// </summary>
        public void LoadData(BackupSpecification specification)
        {
            // The specification's list is shared, not copied, so changes to either one show in
            // both.
            this.AllFiles = specification.BackupSetupFiles;
        }

        /// <summary>
        /// Filters files based on the file type flags
        /// </summary>
        public void FilterFiles()
        {
            // clear out the check nodes from the combined tree view
            IEnumerable<SetupFile> checkedFiles = this.SetupFilesNode.Nodes.Cast<TreeNode>().Select(n => n.Tag as SetupFile);
            // The handler stays detached while the list is rebuilt, so restoring check marks adds
            // no duplicate tree nodes and raises no SetupFilesChecked. AllFiles must be loaded
            // first.
            this.fileView.ItemChecked -= this.fileView_ItemChecked;
            // start the pool of available files
            List<SetupFile> availableFiles = new List<SetupFile>();
            if (this.fedCheck.Checked) { availableFiles.AddRange(this.AllFiles.Where(f => f.Type == SetupFileType.FederalPricing)); }
            if (this.stateCheck.Checked) { availableFiles.AddRange(this.AllFiles.Where(f => f.Type == SetupFileType.StatePricing)); }
            if (this.comCheck.Checked) { availableFiles.AddRange(this.AllFiles.Where(f => f.Type == SetupFileType.PaymentCommision)); }
            if (this.setupCheck.Checked)
            {
                // This bucket takes every type the other three leave out, so each file falls into
                // at most one bucket and is never listed twice.
                availableFiles.AddRange(this.AllFiles.Where(f => f.Type != SetupFileType.FederalPricing && f.Type != SetupFileType.StatePricing && f.Type != SetupFileType.PaymentCommision));
            }
            // filter on modified date if checked
            if (this.modifiedDateCheck.Checked) { availableFiles = availableFiles.Where(f => f.LastModifiedDate >= this.modifiedAfterPicker.Value).ToList(); }
            this.AvailableFiles = availableFiles;
            // clear out the list view
            this.fileView.BeginUpdate();
            this.fileView.Enabled = false;
            this.fileView.Items.Clear();
            // The sorter is removed while items are added, so the list is not re-sorted on every
            // Add. It is put back and applied once after the loop.
            this.fileView.ListViewItemSorter = null;
            // add into the view all filtered files
            foreach (SetupFile file in this.AvailableFiles)
            {
                // SetupFileSorter orders the last-modified column by the file's own date, not by
                // this text.
                this.fileView.Items.Add(new ListViewItem(new string[] { file.Description, EnumToStringMapper.SetupFileTypeToTypeName[file.Type], file.LastModifiedDate.ToString("M/dd/yy h:mm tt") })
                {
                    // the tag points to an instance of the setup file for this item
                    Tag = file
                });
            }
            // sort and check as needed
            this.fileView.ListViewItemSorter = this.Sorter;
            this.fileView.Sort();
            for (int i = 0; i < this.fileView.Items.Count; i++)
            {
                ListViewItem item = this.fileView.Items[i];
                object itemFile = item.Tag;
                // checkedFiles is a lazy query over the tree's child nodes. It is evaluated here
                // on each pass and matches files by reference.
                SetupFile found = checkedFiles.FirstOrDefault(f => f == itemFile);
                if (found != null) { item.Checked = true; }
            }
            
            // re-enable
            this.fileView.ItemChecked += this.fileView_ItemChecked;
            this.fileView.Enabled = true;
            this.fileView.EndUpdate();
        }

        /// <summary>
        /// Checks all of the files in the list view
        /// </summary>
        public void CheckAllFiles()
        {
            // only if there are any files to check
            if (this.AllFiles.Any())
            {
                // re-add the root node to the view if previously removed
                if (this.SetupFilesNode.TreeView == null) { this.SelectedView.Nodes.Add(this.SetupFilesNode); }
                // disable tree nodes during ops
                this.SetupFilesNode.TreeView.Enabled = false;
                this.fileView.Enabled = false;
                this.fileView.ItemChecked -= this.fileView_ItemChecked;
                // add a node and check in the view
                List<SetupFile> checkedFiles = new List<SetupFile>();
                foreach (ListViewItem item in this.fileView.Items)
                {
                    item.Checked = true;
                    // add to the selected tree
                    SetupFile file = item.Tag as SetupFile;
                    checkedFiles.Add(file);
                    if (this.SetupFilesNode.Nodes.Cast<TreeNode>().Any(n => n.Tag == file)) { continue; }
                    TreeNode node = this.SetupFilesNode.Nodes.Add(file.Description);
                    node.Tag = file;
                }
                // The count is set at once here rather than through UpdateTextTimer.
                this.SetupFilesNode.Text = string.Format("Setup Files ({0})", this.SetupFilesNode.Nodes.Count);
                this.fileView.ItemChecked += this.fileView_ItemChecked;
                this.fileView.Enabled = true;
                this.SetupFilesNode.TreeView.Enabled = true;
                this.SetupFilesChecked?.Invoke(checkedFiles);
            }
        }

        /// <summary>
        /// Unchecks the specified file and removes the specified node from the selected view
        /// </summary>
        /// <param name="file">File to uncheck</param>
        /// <param name="node">Node to unceck</param>
        public void UncheckFile(SetupFile file, TreeNode node)
        {
            // clear from file list check
            this.fileView.ItemChecked -= this.fileView_ItemChecked;
            for (int i = 0; i < this.fileView.Items.Count; i++)
            {
                ListViewItem item = this.fileView.Items[i];
                if (item.Tag == file)
                {
                    item.Checked = false;
                    break;
                }
            }
            // clear root node and remove if no more children
            node.Remove();
            // An empty root loses its count and is taken out of the tree. Later checks put it
            // back.
            if (this.SetupFilesNode.Nodes.Count > 0)
            {
                this.SetupFilesNode.Text = string.Format("Setup Files ({0})", this.SetupFilesNode.Nodes.Count);
            }
            else
            {
                this.SetupFilesNode.Text = "Setup Files";
                this.SetupFilesNode.Remove();
            }
            this.fileView.ItemChecked += this.fileView_ItemChecked;
            this.SetupFilesUnchecked?.Invoke(new SetupFile[] { file });
        }

        /// <summary>
        /// Update the date display and files
        /// </summary>
        private void moifiedDateCheck_CheckedChanged(object sender, EventArgs e)
        {
            if (this.modifiedDateCheck.Checked) { this.modifiedAfterPicker.Enabled = true; }
            else { this.modifiedAfterPicker.Enabled = false; }
            this.FilterFiles();
        }

        /// <summary>
        /// Update the files
        /// </summary>
        private void filter_CheckedChanged(object sender, EventArgs e)
        {
            this.FilterFiles();
        }

        /// <summary>
        /// Update the files
        /// </summary>
        private void modifiedAfterPicker_ValueChanged(object sender, EventArgs e)
        {
            this.FilterFiles();
        }

        /// <summary>
        /// Update the list view since we're only showing files in the selected 
        /// </summary>
        private void fileView_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            // if the update timer to update the node text
            if (this.UpdateTextTimer == null)
            {
                // Each check change restarts this 300 ms timer. A burst of changes therefore
                // updates the root node's text, and adds or removes the root, only once, 300 ms
                // after the last change.
                this.UpdateTextTimer = new Timer { Interval = 300 };
                this.UpdateTextTimer.Tick += (object s, EventArgs args) =>
                {
                    // update the node text based on the child node count
                    if (this.SetupFilesNode.Nodes.Count > 0)
                    {
                        if (this.SetupFilesNode.TreeView == null) { this.SelectedView.Nodes.Add(this.SetupFilesNode); }
                        this.SetupFilesNode.Text = string.Format("Setup Files ({0})", this.SetupFilesNode.Nodes.Count);
                    }
                    else
                    {
                        this.SetupFilesNode.Text = "Setup Files";
                        this.SetupFilesNode.Remove();
                    }
                    // stop after calling here
                    this.UpdateTextTimer.Stop();
                };
            }
            // cases where the control is not yet done being created when this is called
            // Files should all be unchecked aside from when we're loading already checked ones
            if (this.IsHandleBeingCreated) { return; }
            // when the file isn't in the selected nodes, add it and fire the event
            if (e.Item.Checked && !this.SetupFilesNode.Nodes.Cast<TreeNode>().Any(n => n.Tag == e.Item.Tag))
            {
                // add into the selected tree
                SetupFile file = e.Item.Tag as SetupFile;
                TreeNode node = this.SetupFilesNode.Nodes.Add(file.Description);
                node.Tag = file;
                this.UpdateTextTimer.Stop();
                this.UpdateTextTimer.Start();
                this.SetupFilesChecked?.Invoke(new SetupFile[] { file });
            }
            // when unchecked find the node with the specified tag and remove it
            else if (!e.Item.Checked)
            {
                SetupFile file = e.Item.Tag as SetupFile;
                TreeNode found = null;
                foreach (TreeNode node in SetupFilesNode.Nodes)
                {
                    if(node.Tag == file)
                    {
                        found = node;
                        break;
                    }
                }
                // The unchecked event is raised only when a node was actually removed.
                if (found != null)
                {
                    found.Remove();
                    this.UpdateTextTimer.Stop();
                    this.UpdateTextTimer.Start();
                    this.SetupFilesUnchecked?.Invoke(new SetupFile[] { file });
                }
            }
        }

        /// <summary>
        /// Updates the selected nodes
        /// </summary>
        private void selectAllButton_Click(object sender, EventArgs e)
        {
            // only if there are any files to check
            if (this.AvailableFiles.Any())
            {
                // re-add the root node to the view if previously removed
                if (this.SetupFilesNode.TreeView == null) { this.SelectedView.Nodes.Add(this.SetupFilesNode); }
            }
            this.Cursor = Cursors.WaitCursor;
            List<SetupFile> checkedFiles = new List<SetupFile>();
            this.fileView.ItemChecked -= this.fileView_ItemChecked;
            // add a node and check in the view
            foreach (ListViewItem item in this.fileView.Items)
            {
                // Only items not already checked get a node and go in the event, so existing
                // selections are not added twice.
                if (!item.Checked)
                {
                    item.Checked = true;
                    checkedFiles.Add(item.Tag as SetupFile);
                }
            }
            // add to the selected tree
            foreach (SetupFile file in checkedFiles)
            {
                TreeNode node = this.SetupFilesNode.Nodes.Add(file.Description);
                node.Tag = file;
            }
            this.SetupFilesNode.Text = string.Format("Setup Files ({0})", this.SetupFilesNode.Nodes.Count);
            this.fileView.ItemChecked += this.fileView_ItemChecked;
            this.SetupFilesChecked?.Invoke(checkedFiles);
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// Updates the selected nodes
        /// </summary>
        private void unselectAllButton_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            List<SetupFile> checkedFiles = new List<SetupFile>();
            this.fileView.ItemChecked -= this.fileView_ItemChecked;
            // remove the node and uncheck in the view
            foreach (ListViewItem item in this.fileView.Items)
            {
                if (item.Checked)
                {
                    item.Checked = false;
                    checkedFiles.Add(item.Tag as SetupFile);
                }
            }
            // clear from the selected tree
            foreach (SetupFile file in checkedFiles)
            {
                TreeNode found = null;
                foreach (TreeNode node in SetupFilesNode.Nodes)
                {
                    if (node.Tag == file)
                    {
                        found = node;
                        break;
                    }
                }
                if (found != null) { this.SetupFilesNode.Nodes.Remove(found); }
            }
            // clear root node and remove if no more children
            if (this.SetupFilesNode.Nodes.Count > 0)
            {
                this.SetupFilesNode.Text = string.Format("Setup Files ({0})", this.SetupFilesNode.Nodes.Count);
            }
            else
            {
                this.SetupFilesNode.Text = "Setup Files";
                this.SetupFilesNode.Remove();
            }
            this.fileView.ItemChecked += this.fileView_ItemChecked;
            this.SetupFilesUnchecked?.Invoke(checkedFiles);
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// Set up the for the sorting operation
        /// </summary>
        private void fileView_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            // The sorter starts at column 0 with SortOrder None. Clicking that header first
            // therefore turns it Ascending, and a second click makes it Descending. Any other
            // column always starts Ascending.
            if (e.Column == this.Sorter.SortColumn)
            {
                if (this.Sorter.SortOrder == SortOrder.Ascending) { this.Sorter.SortOrder = SortOrder.Descending; }
                else { this.Sorter.SortOrder = SortOrder.Ascending; }
            }
            else
            {
                this.Sorter.SortColumn = e.Column;
                this.Sorter.SortOrder = SortOrder.Ascending;
            }
            this.fileView.Sort();
        }

        #region Component Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support
        /// </summary>
        private void InitializeComponent()
        {
            this.fileView = new ListView();
            this.descriptionColumn = new ColumnHeader();
            this.typeColumn = new ColumnHeader();
            this.lastModifiedColumn = new ColumnHeader();
            this.flowLayoutPanel1 = new FlowLayoutPanel();
            this.fedCheck = new CheckBox();
            this.stateCheck = new CheckBox();
            this.comCheck = new CheckBox();
            this.setupCheck = new CheckBox();
            this.modifiedDateCheck = new CheckBox();
            this.modifiedAfterPicker = new DateTimePicker();
            this.selectAllButton = new Button();
            this.unselectAllButton = new Button();
            this.windowTextBorderGroupBox1 = new WindowTextBorderGroupBox();
            TableLayoutPanel tableLayoutPanel1 = new TableLayoutPanel();
            Label label1 = new Label();
            TableLayoutPanel tableLayoutPanel2 = new TableLayoutPanel();
            Label label2 = new Label();
            tableLayoutPanel1.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            tableLayoutPanel2.SuspendLayout();
            this.windowTextBorderGroupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            tableLayoutPanel1.ColumnCount = 1;
            tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            tableLayoutPanel1.Controls.Add(this.fileView, 0, 3);
            tableLayoutPanel1.Controls.Add(label1, 0, 0);
            tableLayoutPanel1.Controls.Add(this.flowLayoutPanel1, 0, 1);
            tableLayoutPanel1.Controls.Add(tableLayoutPanel2, 0, 2);
            tableLayoutPanel1.Dock = DockStyle.Fill;
            tableLayoutPanel1.Location = new Point(3, 16);
            tableLayoutPanel1.Name = "tableLayoutPanel1";
            tableLayoutPanel1.RowCount = 4;
            tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 20F));
            tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 53F));
            tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 30F));
            tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            tableLayoutPanel1.Size = new Size(574, 381);
            tableLayoutPanel1.TabIndex = 1;
            // 
            // fileView
            // 
            this.fileView.CheckBoxes = true;
            this.fileView.Columns.AddRange(new ColumnHeader[] { this.descriptionColumn, this.typeColumn, this.lastModifiedColumn });
            this.fileView.Dock = DockStyle.Fill;
            this.fileView.GridLines = true;
            this.fileView.Location = new Point(3, 106);
            this.fileView.Name = "fileView";
            this.fileView.Size = new Size(568, 272);
            this.fileView.TabIndex = 2;
            this.fileView.UseCompatibleStateImageBehavior = false;
            this.fileView.View = View.Details;
            this.fileView.ColumnClick += this.fileView_ColumnClick;
            this.fileView.ItemChecked += this.fileView_ItemChecked;
            // 
            // descriptionColumn
            // 
            this.descriptionColumn.Text = "File Description";
            this.descriptionColumn.Width = 237;
            // 
            // typeColumn
            // 
            this.typeColumn.Text = "File Type";
            this.typeColumn.Width = 140;
            // 
            // lastModifiedColumn
            // 
            this.lastModifiedColumn.Text = "Last Modified At";
            this.lastModifiedColumn.Width = 161;
            // 
            // label1
            // 
            label1.AutoSize = true;
            label1.Location = new Point(3, 3);
            label1.Margin = new Padding(3);
            label1.Name = "label1";
            label1.Size = new Size(84, 13);
            label1.TabIndex = 2;
            label1.Text = "Files To Display:";
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Controls.Add(this.fedCheck);
            this.flowLayoutPanel1.Controls.Add(this.stateCheck);
            this.flowLayoutPanel1.Controls.Add(this.comCheck);
            this.flowLayoutPanel1.Controls.Add(this.setupCheck);
            this.flowLayoutPanel1.Controls.Add(this.modifiedDateCheck);
            this.flowLayoutPanel1.Controls.Add(this.modifiedAfterPicker);
            this.flowLayoutPanel1.Dock = DockStyle.Fill;
            this.flowLayoutPanel1.Location = new Point(15, 23);
            this.flowLayoutPanel1.Margin = new Padding(15, 3, 3, 3);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new Size(556, 47);
            this.flowLayoutPanel1.TabIndex = 0;
            // 
            // fedCheck
            // 
            this.fedCheck.Anchor = AnchorStyles.Left;
            this.fedCheck.AutoSize = true;
            this.fedCheck.Checked = true;
            this.fedCheck.CheckState = CheckState.Checked;
            this.fedCheck.Location = new Point(3, 3);
            this.fedCheck.Name = "fedCheck";
            this.fedCheck.Size = new Size(96, 17);
            this.fedCheck.TabIndex = 0;
            this.fedCheck.Text = "Federal Pricing";
            this.fedCheck.UseVisualStyleBackColor = true;
            this.fedCheck.CheckedChanged += this.filter_CheckedChanged;
            // 
            // stateCheck
            // 
            this.stateCheck.Anchor = AnchorStyles.Left;
            this.stateCheck.AutoSize = true;
            this.stateCheck.Checked = true;
            this.stateCheck.CheckState = CheckState.Checked;
            this.stateCheck.Location = new Point(105, 3);
            this.stateCheck.Name = "stateCheck";
            this.stateCheck.Size = new Size(86, 17);
            this.stateCheck.TabIndex = 1;
            this.stateCheck.Text = "State Pricing";
            this.stateCheck.UseVisualStyleBackColor = true;
            this.stateCheck.CheckedChanged += this.filter_CheckedChanged;
            // 
            // comCheck
            // 
            this.comCheck.AutoSize = true;
            this.comCheck.Checked = true;
            this.comCheck.CheckState = CheckState.Checked;
            this.comCheck.Location = new Point(197, 3);
            this.comCheck.Name = "comCheck";
            this.comCheck.Size = new Size(100, 17);
            this.comCheck.TabIndex = 2;
            this.comCheck.Text = "Letters and Bills";
            this.comCheck.UseVisualStyleBackColor = true;
            this.comCheck.CheckedChanged += this.filter_CheckedChanged;
            // 
            // setupCheck
            // 
            this.setupCheck.Anchor = AnchorStyles.Left;
            this.setupCheck.AutoSize = true;
            this.setupCheck.Checked = true;
            this.setupCheck.CheckState = CheckState.Checked;
            this.setupCheck.Location = new Point(303, 3);
            this.setupCheck.Name = "setupCheck";
            this.setupCheck.Size = new Size(121, 17);
            this.setupCheck.TabIndex = 3;
            this.setupCheck.Text = "Setup/Configuration";
            this.setupCheck.UseVisualStyleBackColor = true;
            this.setupCheck.CheckedChanged += this.filter_CheckedChanged;
            // 
            // modifiedDateCheck
            // 
            this.modifiedDateCheck.Anchor = AnchorStyles.Left;
            this.modifiedDateCheck.AutoSize = true;
            this.modifiedDateCheck.Location = new Point(430, 3);
            this.modifiedDateCheck.Name = "modifiedDateCheck";
            this.modifiedDateCheck.Size = new Size(118, 17);
            this.modifiedDateCheck.TabIndex = 4;
            this.modifiedDateCheck.Text = "Files Modified After:";
            this.modifiedDateCheck.UseVisualStyleBackColor = true;
            this.modifiedDateCheck.CheckedChanged += this.moifiedDateCheck_CheckedChanged;
            // 
            // modifiedAfterPicker
            // 
            this.modifiedAfterPicker.Anchor = AnchorStyles.Left;
            this.modifiedAfterPicker.Enabled = false;
            this.modifiedAfterPicker.Format = DateTimePickerFormat.Short;
            this.modifiedAfterPicker.Location = new Point(3, 26);
            this.modifiedAfterPicker.Name = "modifiedAfterPicker";
            this.modifiedAfterPicker.Size = new Size(99, 20);
            this.modifiedAfterPicker.TabIndex = 5;
            this.modifiedAfterPicker.ValueChanged += this.modifiedAfterPicker_ValueChanged;
            // 
            // tableLayoutPanel2
            // 
            tableLayoutPanel2.ColumnCount = 3;
            tableLayoutPanel2.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            tableLayoutPanel2.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 80F));
            tableLayoutPanel2.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 80F));
            tableLayoutPanel2.Controls.Add(label2, 0, 0);
            tableLayoutPanel2.Controls.Add(this.selectAllButton, 1, 0);
            tableLayoutPanel2.Controls.Add(this.unselectAllButton, 2, 0);
            tableLayoutPanel2.Dock = DockStyle.Fill;
            tableLayoutPanel2.Location = new Point(0, 73);
            tableLayoutPanel2.Margin = new Padding(0);
            tableLayoutPanel2.Name = "tableLayoutPanel2";
            tableLayoutPanel2.RowCount = 1;
            tableLayoutPanel2.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            tableLayoutPanel2.Size = new Size(574, 30);
            tableLayoutPanel2.TabIndex = 1;
            // 
            // label2
            // 
            label2.Anchor = AnchorStyles.Left;
            label2.AutoSize = true;
            label2.Location = new Point(3, 8);
            label2.Margin = new Padding(3);
            label2.Name = "label2";
            label2.Size = new Size(31, 13);
            label2.TabIndex = 5;
            label2.Text = "Files:";
            // 
            // selectAllButton
            // 
            this.selectAllButton.Location = new Point(417, 3);
            this.selectAllButton.Name = "selectAllButton";
            this.selectAllButton.Size = new Size(74, 23);
            this.selectAllButton.TabIndex = 0;
            this.selectAllButton.Text = "Select &All";
            this.selectAllButton.UseVisualStyleBackColor = true;
            this.selectAllButton.Click += this.selectAllButton_Click;
            // 
            // unselectAllButton
            // 
            this.unselectAllButton.Location = new Point(497, 3);
            this.unselectAllButton.Name = "unselectAllButton";
            this.unselectAllButton.Size = new Size(74, 23);
            this.unselectAllButton.TabIndex = 1;
            this.unselectAllButton.Text = "&Unselect All";
            this.unselectAllButton.UseVisualStyleBackColor = true;
            this.unselectAllButton.Click += this.unselectAllButton_Click;
            // 
            // windowTextBorderGroupBox1
            // 
            this.windowTextBorderGroupBox1.Controls.Add(tableLayoutPanel1);
            this.windowTextBorderGroupBox1.Dock = DockStyle.Fill;
            this.windowTextBorderGroupBox1.Location = new Point(0, 0);
            this.windowTextBorderGroupBox1.Name = "windowTextBorderGroupBox1";
            this.windowTextBorderGroupBox1.Size = new Size(580, 400);
            this.windowTextBorderGroupBox1.TabIndex = 0;
            this.windowTextBorderGroupBox1.TabStop = false;
            this.windowTextBorderGroupBox1.Text = "Setup Files";
            // 
            // SetupFilesControl
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.windowTextBorderGroupBox1);
            this.Name = "SetupFilesControl";
            this.Size = new Size(580, 400);
            tableLayoutPanel1.ResumeLayout(false);
            tableLayoutPanel1.PerformLayout();
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            tableLayoutPanel2.ResumeLayout(false);
            tableLayoutPanel2.PerformLayout();
            this.windowTextBorderGroupBox1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion

        #region Sorter
        /// <summary>
        /// Sorts the list view items
        /// </summary>
        private class SetupFileSorter : IComparer
        {
            /// <summary>
            /// Column to sort
            /// </summary>
            public int SortColumn { get; set; }
            /// <summary>
            /// Type of sort to use
            /// </summary>
            public SortOrder SortOrder { get; set; }
            /// <summary>
            /// Compares strings
            /// </summary>
            private CaseInsensitiveComparer StringCompare
            {
                get;
                set;
            }

            /// <summary>
            /// Constructor
            /// </summary>
            public SetupFileSorter()
            {
                this.SortColumn = 0;
                this.SortOrder = SortOrder.None;
                this.StringCompare = new CaseInsensitiveComparer();
            }

            /// <summary>
            /// Gets the comparison for ordering the items
            /// </summary>
            /// <param name="x">First Item</param>
            /// <param name="y">Second Item</param>
            /// <returns>Int for comparison</returns>
            public int Compare(object x, object y)
            {
                int returnVal;
                ListViewItem ix = x as ListViewItem, iy = y as ListViewItem;
                // if the last modified date change
                if (this.SortColumn == 2) { returnVal = ((SetupFile)ix.Tag).LastModifiedDate.CompareTo(((SetupFile)iy.Tag).LastModifiedDate); }
                // just compare the strings
                else { returnVal = this.StringCompare.Compare(ix.SubItems[this.SortColumn].Text, iy.SubItems[this.SortColumn].Text); }
                // check for sort order
                if (this.SortOrder == SortOrder.Ascending) { return returnVal; }
                else if (this.SortOrder == SortOrder.Descending) { return -returnVal; }
                // With SortOrder None every pair compares equal, so no column order is applied
                // until a header is clicked.
                return 0;
            }
        }
        #endregion
    }
}
