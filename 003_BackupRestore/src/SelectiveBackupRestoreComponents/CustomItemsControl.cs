/*
 * Keeps two check-box lists of extra files and folders for a backup and mirrors each checked row
 * as a child of a summary node in a separate tree view. Each row's Tag holds a CustomBackupEntry,
 * and the matching tree node holds the same object, so rows and nodes are always matched by
 * reference. Checking or unchecking a row adds or removes its child node at once. A 300 ms
 * one-shot timer then updates the summary node's count and attaches it to, or detaches it from,
 * the tree. Call a LoadInitialItems overload first and, for a restore,
 * EnableRestoreModeConfiguration after it; that swaps the add and remove buttons for
 * restore-location buttons and adds a "Restore To" column.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Linq.Expressions;
using System.Windows.Forms;

namespace BackupRestore.SelectiveBackupRestoreComponents
{
    public partial class CustomItemsControl : UserControl
    {
        /// <summary>
        /// Summary parent for checked file rows. It sits in SelectedView only while it has
        /// children, and its text then shows the count, e.g. "Custom Files (3)".
        /// </summary>
        private TreeNode CustomFilesNode = null;
        private TreeNode CustomFoldersNode = null;
        /// <summary>
        /// Third column, added only by EnableRestoreModeConfiguration; until then each row has two
        /// subitems.
        /// </summary>
        private ColumnHeader FileRestoreLocationColumn = null;
        private ColumnHeader FolderRestoreLocationColumn = null;
        /// <summary>
        /// Created on the first ItemChecked event of its list and reused afterwards; each Tick
        /// handler stops the timer, so it fires once per Start.
        /// </summary>
        private Timer UpdateFileTextTimer = null;
        private Timer UpdateFolderTextTimer = null;


        /// <summary>
        /// Both nodes must already belong to a tree view. That view is taken from the files node,
        /// and both nodes are then detached until a row is checked.
        /// </summary>
        public CustomItemsControl(TreeNode customFilesNode, TreeNode customFoldersNode)
        {
            InitializeComponent();

            // The restore buttons start hidden and zero-sized; EnableRestoreModeConfiguration
            // gives them back the sizes set in the designer.
            setFileRestoreButton.Size = new Size(0, 0);
            resetFileButton.Size = new Size(0, 0);
            setFolderRestoreButton.Size = new Size(0, 0);
            resetFolderButton.Size = new Size(0, 0);

            // Read before Remove, because a detached node's TreeView is null.
            this.SelectedView = customFilesNode.TreeView;
            this.CustomFilesNode = customFilesNode;
            this.CustomFilesNode.Remove();
            this.CustomFoldersNode = customFoldersNode;
            this.CustomFoldersNode.Remove();

            // A description typed into a row's first column is kept on the row's entry, which is
            // what the backup and the saved settings carry.
            filesView.AfterLabelEdit += (s, e) => { if (e.Label != null) ((CustomBackupEntry)filesView.Items[e.Item].Tag).Description = e.Label; };
            foldersView.AfterLabelEdit += (s, e) => { if (e.Label != null) ((CustomBackupEntry)foldersView.Items[e.Item].Tag).Description = e.Label; };
        }

        /// <summary>
        /// The tree view that holds the summary nodes while they have children.
        /// </summary>
        private TreeView SelectedView { get; set; }

        /// <summary>
        /// Fills both lists from saved settings as unchecked rows, so no summary nodes are created
        /// yet. The entry objects themselves become the row tags, so later edits to a row change
        /// that same entry. Each list is disabled while its rows are added.
        /// </summary>
        public void LoadInitialItems(BackupSettings settings)
        {
            filesView.Enabled = false;
            foreach (var backupEntry in settings.BackupCustomFiles)
            {
                var listItem = filesView.Items.Add(new ListViewItem(new string[] { backupEntry.Description, backupEntry.Source }));
                listItem.Tag = backupEntry;
            }
            filesView.Enabled = true;

            foldersView.Enabled = false;
            foreach (var backupEntry in settings.BackupCustomFolders)
            {
                var listItem = foldersView.Items.Add(new ListViewItem(new string[] {backupEntry.Description, backupEntry.Source }));
                listItem.Tag = backupEntry;
            }
            foldersView.Enabled = true;
        }

        /// <summary>
        /// Same as the settings overload, but it reads a backup specification and also disables the
        /// tree view while loading. Rows again start unchecked.
        /// </summary>
        public void LoadInitialItems(BackupSpecification specification)
        {
            this.SelectedView.Enabled = false;
            filesView.Enabled = false;
            foreach (var backupEntry in specification.BackupCustomFiles)
            {
                var listItem = new ListViewItem(new string[] { backupEntry.Description, backupEntry.Source });
                filesView.Items.Add(listItem);
                listItem.Tag = backupEntry;
            }
            filesView.Enabled = true;

            foldersView.Enabled = false;
            foreach (var backupEntry in specification.BackupCustomFolders)
            {
                var listItem = new ListViewItem(new string[] { backupEntry.Description, backupEntry.Source });
                foldersView.Items.Add(listItem);
                listItem.Tag = backupEntry;
            }
            foldersView.Enabled = true;
            this.SelectedView.Enabled = true;
        }

        /// <summary>
        /// Switches to restore mode: rows can no longer be added or removed, only given a restore
        /// location. It should run after LoadInitialItems, because only rows present now get the
        /// third subitem that the set and reset handlers write through SubItems[2].
        /// </summary>
        public void EnableRestoreModeConfiguration()
        {
            addFileButton.Visible = false;
            removeFileButton.Visible = false;
            addFolderButton.Visible = false;
            removeFolderButton.Visible = false;

            setFileRestoreButton.Visible = true;
            setFileRestoreButton.Size = new Size(146, 23);
            resetFileButton.Visible = true;
            resetFileButton.Size = new Size(101, 23);

            setFolderRestoreButton.Visible = true;
            setFolderRestoreButton.Size = new Size(156, 23);
            resetFolderButton.Visible = true;
            resetFolderButton.Size = new Size(101, 23);

            //Add the "Restore To" column
            filesView.Columns[1].Width = 215;
            // The path column is narrowed to 215 so that it and this new 215-wide column share the
            // row; DisplayIndex 2 shows the new column last.
            this.FileRestoreLocationColumn = new ColumnHeader();
            this.FileRestoreLocationColumn.DisplayIndex = 2;
            this.FileRestoreLocationColumn.Text = "Restore To";
            this.FileRestoreLocationColumn.Width = 215;
            filesView.Columns.Add(this.FileRestoreLocationColumn);

            // Existing rows start with the placeholder, the same text the reset buttons write when
            // they clear RestoreToPath to null.
            foreach (ListViewItem item in filesView.Items)
                item.SubItems.Add("<Original Location>");

            foldersView.Columns[1].Width = 215;
            this.FolderRestoreLocationColumn = new ColumnHeader();
            this.FolderRestoreLocationColumn.DisplayIndex = 2;
            this.FolderRestoreLocationColumn.Text = "Restore To";
            this.FolderRestoreLocationColumn.Width = 215;
            foldersView.Columns.Add(this.FolderRestoreLocationColumn);

            foreach (ListViewItem item in foldersView.Items)
                item.SubItems.Add("<Original Location>");
        }

        /// <summary>
        /// Returns every row's entry, checked or not, in list order. The query is lazy, so it reads
        /// the list when enumerated, not when called. A Tag that is not a CustomBackupEntry yields
        /// null.
        /// </summary>
        public IEnumerable<CustomBackupEntry> GetCustomFiles()
        {
            return filesView.Items.Cast<ListViewItem>().Select(f => f.Tag as CustomBackupEntry);
        }

        public IEnumerable<CustomBackupEntry> GetCustomFolders()
        {
            return foldersView.Items.Cast<ListViewItem>().Select(f => f.Tag as CustomBackupEntry);
        }

        /// <summary>
        /// Called with a node from the summary tree to drop it from outside the lists. The handler
        /// is detached so that unchecking the matching row does not run filesView_ItemChecked and
        /// schedule the timer. The count is updated here right away instead.
        /// </summary>
        public void UncheckFile(TreeNode node)
        {
            //First uncheck the matching item in the filesView
            filesView.ItemChecked -= new ItemCheckedEventHandler(this.filesView_ItemChecked);
            // Rows are matched to the node by reference on the shared entry, and only the first
            // match is unchecked.
            foreach (ListViewItem listItem in filesView.Items)
                if (listItem.Tag == node.Tag)
                {
                    listItem.Checked = false;
                    break;
                }

            //Then remove it from the selected view
            node.Remove();
            // With children left, the text shows the count. With none, the text is reset and the
            // summary node leaves the tree until a row is checked again.
            if (this.CustomFilesNode.Nodes.Count > 0)
                this.CustomFilesNode.Text = string.Format("Custom Files ({0})", this.CustomFilesNode.Nodes.Count);
            else
            {
                this.CustomFilesNode.Text = "Custom Files";
                this.CustomFilesNode.Remove();
            }
            // Reattached only after the node work is done, so the Checked change above did not
            // call the handler.
            filesView.ItemChecked += new ItemCheckedEventHandler(this.filesView_ItemChecked);
        }

        public void UncheckFolder(TreeNode node)
        {
            //First uncheck the matching item in the foldersView
            foldersView.ItemChecked -= new ItemCheckedEventHandler(this.foldersView_ItemChecked);
            foreach (ListViewItem listItem in foldersView.Items)
                if (listItem.Tag == node.Tag)
                {
                    listItem.Checked = false;
                    break;
                }

            //Then remove it from the selected view
            node.Remove();
            if (this.CustomFoldersNode.Nodes.Count > 0)
                this.CustomFoldersNode.Text = string.Format("Custom Folders ({0})", this.CustomFoldersNode.Nodes.Count);
            else
            {
                this.CustomFoldersNode.Text = "Custom Folders";
                this.CustomFoldersNode.Remove();
            }
            foldersView.ItemChecked += new ItemCheckedEventHandler(this.foldersView_ItemChecked);
        }

        /// <summary>
        /// Lets the user pick one existing file and appends it as a new checked row with an empty
        /// description.
        /// </summary>
        private void addFileButton_Click(object sender, EventArgs e)
        {
            using (var dlg = new OpenFileDialog())
            {
                dlg.CheckFileExists = true;
                dlg.CheckPathExists = true;
                dlg.SupportMultiDottedExtensions = true;
                dlg.Title = "Select File to Include";
                if (dlg.ShowDialog() == DialogResult.OK)
                {
                    var file = new CustomBackupEntry() { Source = dlg.FileName };
                    // Checked = true raises ItemChecked, which adds the summary node; it is set
                    // once the row is in the list, as Mono raises nothing for a row added already
                    // checked. The description starts empty, so the node reads " - " followed by
                    // the path.
                    filesView.Items.Add(new ListViewItem(new string[] { string.Empty, file.Source })
                    { Tag = file }).Checked = true;
                }
            }
        }

        /// <summary>
        /// Enabled only while a row is selected (see filesView_SelectedIndexChanged), so index 0
        /// exists. If the row was checked, its summary node is removed and the count is updated at
        /// once; then the row itself is removed.
        /// </summary>
        private void removeFileButton_Click(object sender, EventArgs e)
        {
            var listItem = filesView.SelectedItems[0];

            TreeNode node = null;
            foreach (TreeNode n in this.CustomFilesNode.Nodes)
            {
                if (n.Tag == listItem.Tag)
                {
                    node = n;
                    break;
                }
            }
            if (node != null)
            {
                node.Remove();
                if (this.CustomFilesNode.Nodes.Count > 0)
                    this.CustomFilesNode.Text = string.Format("Custom Files ({0})", this.CustomFilesNode.Nodes.Count);
                else
                {
                    this.CustomFilesNode.Text = "Custom Files";
                    this.CustomFilesNode.Remove();
                }
            }

            filesView.Items.RemoveAt(filesView.SelectedIndices[0]);
        }

        /// <summary>
        /// Reachable only in restore mode, where the row has a third subitem. The dialog is given
        /// the entry's current RestoreToPath as its initial directory, which is null until one is
        /// chosen. Cancelling changes nothing.
        /// </summary>
        private void setFileRestoreButton_Click(object sender, EventArgs e)
        {
            var dlg = new OpenFolderDialog();
            var listItem = filesView.SelectedItems[0];
            var file = (CustomBackupEntry)filesView.SelectedItems[0].Tag;
            string initialLocation = file.RestoreToPath;

            dlg.Title = "Select Location to Restore File to.";
            dlg.InitialDirectory = initialLocation;
            if (dlg.ShowDialog(this.Handle) == DialogResult.OK)
            {
                listItem.SubItems[2].Text = dlg.FileName;
                file.RestoreToPath = dlg.FileName;
            }
        }

        /// <summary>
        /// Clears the entry's RestoreToPath to null and shows the same placeholder text that
        /// EnableRestoreModeConfiguration writes.
        /// </summary>
        private void resetFileButton_Click(object sender, EventArgs e)
        {
            var listItem = filesView.SelectedItems[0];
            var file = (CustomBackupEntry)filesView.SelectedItems[0].Tag;

            listItem.SubItems[2].Text = "<Original Location>";
            file.RestoreToPath = null;
        }

        /// <summary>
        /// Keeps the summary tree in step with the check marks: a checked row gets a child node
        /// immediately, and the timer later settles the parent node's text and its place in the
        /// tree.
        /// </summary>
        private void filesView_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            if (this.UpdateFileTextTimer == null)
            {
                this.UpdateFileTextTimer = new Timer();
                this.UpdateFileTextTimer.Interval = 300;
                // On each tick: if the parent has children, it is attached to SelectedView when
                // detached and relabelled with the count. Otherwise it is relabelled plainly and
                // detached. The timer then stops itself.
                this.UpdateFileTextTimer.Tick += (object s, EventArgs args) =>
                {
                    if (this.CustomFilesNode.Nodes.Count > 0)
                    {
                        if (this.CustomFilesNode.TreeView == null)
                            this.SelectedView.Nodes.Add(this.CustomFilesNode);

                        this.CustomFilesNode.Text = string.Format("Custom Files ({0})", this.CustomFilesNode.Nodes.Count);
                    }
                    else
                    {
                        this.CustomFilesNode.Text = "Custom Files";
                        this.CustomFilesNode.Remove();
                    }
                    this.UpdateFileTextTimer.Stop();
                };
            }

            if (e.Item.Checked)
            {
                // Node text joins the description and the path with " - ", e.g. "Docs - C:\a.txt".
                // A description edited later changes only the entry, not this text.
                var node = this.CustomFilesNode.Nodes.Add(e.Item.SubItems[0].Text + " - " + e.Item.SubItems[1].Text);
                node.Tag = e.Item.Tag;

                // Stop then Start restarts the 300 ms countdown. A burst of check changes, e.g.
                // ten rows checked within 300 ms of each other, therefore produces a single update
                // after the last one.
                this.UpdateFileTextTimer.Stop();
                this.UpdateFileTextTimer.Start();
            }
            else
            {
                // Unchecked: the child sharing the row's entry is removed. If no such child is
                // found, the timer is not restarted.
                TreeNode node = null;
                foreach (TreeNode n in this.CustomFilesNode.Nodes)
                {
                    if (n.Tag == e.Item.Tag)
                    {
                        node = n;
                        break;
                    }
                }

                if (node != null)
                {
                    node.Remove();

                    this.UpdateFileTextTimer.Stop();
                    this.UpdateFileTextTimer.Start();
                }
            }
        }

        /// <summary>
        /// Clicks in the leftmost 20 pixels do not start an edit. Elsewhere, a hit on subitem 0,
        /// the description, begins label editing, and the AfterLabelEdit handler stores the result
        /// in the entry.
        /// </summary>
        private void filesView_Click(object sender, EventArgs e)
        {
            var pos = this.filesView.PointToClient(Cursor.Position);
            if (pos.X > 20)
            {
                var hit = this.filesView.HitTest(pos);
                int subItemIndex = hit.Item.SubItems.IndexOf(hit.SubItem);
                if (subItemIndex == 0)
                    hit.Item.BeginEdit();
            }
        }

        /// <summary>
        /// Remove, set and reset are enabled only while a row is selected, which lets their click
        /// handlers read SelectedItems[0] directly.
        /// </summary>
        private void filesView_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (filesView.SelectedIndices.Count > 0)
            {
                removeFileButton.Enabled = true;
                setFileRestoreButton.Enabled = true;
                resetFileButton.Enabled = true;
            }
            else
            {
                removeFileButton.Enabled = false;
                setFileRestoreButton.Enabled = false;
                resetFileButton.Enabled = false;
            }
        }

        /// <summary>
        /// Folder version of addFileButton_Click, using the folder dialog. Setting Checked after
        /// the row is added raises ItemChecked, which adds the summary node.
        /// </summary>
        private void addFolderButton_Click(object sender, EventArgs e)
        {
            var dlg = new OpenFolderDialog();
            dlg.Title = "Select a Folder to Include";
            if (dlg.ShowDialog(this.Handle) == DialogResult.OK)
            {
                var location = new CustomBackupEntry() { Source = dlg.FileName };
                foldersView.Items.Add(new ListViewItem(new string[] { string.Empty, location.Source })
                { Tag = location }).Checked = true;
            }
        }

        /// <summary>
        /// Mirrors removeFileButton_Click for the folders list and its summary node.
        /// </summary>
        private void removeFolderButton_Click(object sender, EventArgs e)
        {
            var listItem = foldersView.SelectedItems[0];

            TreeNode node = null;
            foreach (TreeNode n in this.CustomFoldersNode.Nodes)
            {
                if (n.Tag == listItem.Tag)
                {
                    node = n;
                    break;
                }
            }
            if (node != null)
            {
                node.Remove();
                if (this.CustomFoldersNode.Nodes.Count > 0)
                    this.CustomFoldersNode.Text = string.Format("Custom Folders ({0})", this.CustomFoldersNode.Nodes.Count);
                else
                {
                    this.CustomFoldersNode.Text = "Custom Folders";
                    this.CustomFoldersNode.Remove();
                }
            }

            foldersView.Items.RemoveAt(foldersView.SelectedIndices[0]);
        }

        /// <summary>
        /// Mirrors setFileRestoreButton_Click: the chosen folder goes into the row's third column
        /// and into the entry's RestoreToPath.
        /// </summary>
        private void setFolderRestoreButton_Click(object sender, EventArgs e)
        {
            var dlg = new OpenFolderDialog();
            var listItem = foldersView.SelectedItems[0];
            var file = (CustomBackupEntry)foldersView.SelectedItems[0].Tag;
            string initialLocation = file.RestoreToPath;

            dlg.Title = "Select Location to Restore the Selected Folder to";
            dlg.InitialDirectory = initialLocation;
            if (dlg.ShowDialog(this.Handle) == DialogResult.OK)
            {
                listItem.SubItems[2].Text = dlg.FileName;
                file.RestoreToPath = dlg.FileName;
            }
        }

        /// <summary>
        /// Clears the folder entry's RestoreToPath and shows the placeholder again.
        /// </summary>
        private void resetFolderButton_Click(object sender, EventArgs e)
        {
            var listItem = foldersView.SelectedItems[0];
            var file = (CustomBackupEntry)foldersView.SelectedItems[0].Tag;

            listItem.SubItems[2].Text = "<Original Location>";
            file.RestoreToPath = null;
        }

        /// <summary>
        /// Same scheme as filesView_ItemChecked, with its own timer and summary node, so file and
        /// folder updates are delayed independently.
        /// </summary>
        private void foldersView_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            if (this.UpdateFolderTextTimer == null)
            {
                this.UpdateFolderTextTimer = new Timer();
                this.UpdateFolderTextTimer.Interval = 300;
                this.UpdateFolderTextTimer.Tick += (object s, EventArgs args) =>
                {
                    if (this.CustomFoldersNode.Nodes.Count > 0)
                    {
                        if (this.CustomFoldersNode.TreeView == null)
                            this.SelectedView.Nodes.Add(this.CustomFoldersNode);

                        this.CustomFoldersNode.Text = string.Format("Custom Folders ({0})", this.CustomFoldersNode.Nodes.Count);
                    }
                    else
                    {
                        this.CustomFoldersNode.Text = "Custom Folders";
                        this.CustomFoldersNode.Remove();
                    }
                    this.UpdateFolderTextTimer.Stop();
                };
            }

            if (e.Item.Checked)
            {
                var node = this.CustomFoldersNode.Nodes.Add(e.Item.SubItems[0].Text + " - " + e.Item.SubItems[1].Text);
                node.Tag = e.Item.Tag;

                this.UpdateFolderTextTimer.Stop();
                this.UpdateFolderTextTimer.Start();
            }
            else
            {
                TreeNode node = null;
                foreach (TreeNode n in this.CustomFoldersNode.Nodes)
                {
                    if (n.Tag == e.Item.Tag)
                    {
                        node = n;
                        break;
                    }
                }

                if (node != null)
                {
                    node.Remove();

                    this.UpdateFolderTextTimer.Stop();
                    this.UpdateFolderTextTimer.Start();
                }
            }
        }

        /// <summary>
        /// Same click rule as filesView_Click: outside the leftmost 20 pixels, a click on the
        /// description column starts editing it.
        /// </summary>
        private void foldersView_Click(object sender, EventArgs e)
        {
            var pos = this.foldersView.PointToClient(Cursor.Position);
            if (pos.X > 20)
            {
                var hit = this.foldersView.HitTest(pos);
                int subItemIndex = hit.Item.SubItems.IndexOf(hit.SubItem);
                if (subItemIndex == 0)
                    hit.Item.BeginEdit();
            }
        }

        /// <summary>
        /// Mirrors filesView_SelectedIndexChanged for the folder buttons.
        /// </summary>
        private void foldersView_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (foldersView.SelectedIndices.Count > 0)
            {
                removeFolderButton.Enabled = true;
                setFolderRestoreButton.Enabled = true;
                resetFolderButton.Enabled = true;
            }
            else
            {
                removeFolderButton.Enabled = false;
                setFolderRestoreButton.Enabled = false;
                resetFolderButton.Enabled = false;
            }
        }
    }
}
