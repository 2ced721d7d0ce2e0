/*
 * Provides an abstract WinForms window for choosing what to back up or restore. On the left, a
 * five-page icon navigator swaps a matching display control into the item panel. On the right, a
 * summary tree has five fixed root category nodes that those display controls fill with child
 * nodes. Picking a page expands its root node and collapses the rest. Right-clicking a child node
 * offers "Unselect Item", which passes the node back to the display control that owns its parent.
 * The two radio buttons turn the whole selection area on or off, and subclasses supply the help
 * action.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using Amazon.S3;

namespace BackupRestore
{
    /// <summary>
    /// Subclasses must implement OnHelpClicked, and the constructor relies on InitializeComponent
    /// having added the five root tree nodes in a fixed order.
    /// </summary>
    public abstract class SelectiveBackupRestoreBaseWindow : Form
    {
        #region Designer Variables

        /// <summary>
        /// Holds the context menu and tool tip created in InitializeComponent so that Dispose can
        /// release them together.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.Button helpButton;
        private System.Windows.Forms.Button exitButton;
        private System.Windows.Forms.Panel panel1;
        protected System.Windows.Forms.Panel itemDisplayPanel;
        protected IconNavigator pageNavigator;
        protected System.Windows.Forms.FlowLayoutPanel commandPanel;
        protected System.Windows.Forms.TreeView selectedBackupItemsView;
        private System.Windows.Forms.Label label2;
        protected System.Windows.Forms.TableLayoutPanel includePanel;
        private System.Windows.Forms.ContextMenuStrip removeItemMenu;
        private System.Windows.Forms.ToolStripMenuItem removeItem;
        protected System.Windows.Forms.Label checkedTreeLabel;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        protected System.Windows.Forms.RadioButton everythingRadio;
        protected System.Windows.Forms.RadioButton customRadio;
        protected System.Windows.Forms.Button browseBackupButton;
        protected System.Windows.Forms.Label backupLocationText;
        protected System.Windows.Forms.ToolTip toolTip;

        #endregion

        #region Protected Variables

        /// <summary>
        /// The root category nodes of selectedBackupItemsView. removeItem_Click compares a clicked
        /// node's Parent with these by reference to choose the display control that should unselect
        /// it.
        /// </summary>
        protected TreeNode ReturnsNode = null;
        protected TreeNode SetupFilesNode = null;
        protected TreeNode SystemFilesNode = null;
        protected TreeNode CustomFilesNode = null;
        protected TreeNode CustomFoldersNode = null;

        /// <summary>
        /// There is one display control per navigator page. The constructor builds each one, and
        /// the page handler swaps it into itemDisplayPanel, reusing the same instance each time.
        /// </summary>
        protected BackupRestore.SelectiveBackupRestoreComponents.AllFilesControl AllFilesDisplay = null;
        protected BackupRestore.SelectiveBackupRestoreComponents.ReturnDisplayControl ReturnDisplay = null;
        protected BackupRestore.SelectiveBackupRestoreComponents.SetupFilesControl SetupFilesDisplay = null;
        protected BackupRestore.SelectiveBackupRestoreComponents.SystemFilesControl SystemFilesDisplay = null;
        protected BackupRestore.SelectiveBackupRestoreComponents.CustomItemsControl CustomItemsDisplay = null;

        #endregion

        /// <summary>
        /// The setter is protected and this class never assigns it, so it stays null unless a
        /// subclass sets it.
        /// </summary>
        public AmazonS3Exception SFPException
        {
            get;
            protected set;
        }

        public SelectiveBackupRestoreBaseWindow()
        {
            // Must run first, because the lines below read pageNavigator and the nodes of
            // selectedBackupItemsView that it creates.
            InitializeComponent();

            this.Icon = Properties.Resources.Belritec_Backup;

            // The order of these items gives the indexes 0 to 4 that
            // pageNavigator_SelectedItemChanged tests, so reordering them here means reordering
            // the branches there.
            pageNavigator.AddItem(new IconNavigatorItem("All Fabrikam Files", Properties.Resources.Move));
            pageNavigator.AddItem(new IconNavigatorItem("Tax Returns", Properties.Resources._0192_BlankTemplate_32));
            pageNavigator.AddItem(new IconNavigatorItem("Setup Files", Properties.Resources.base_cog_32));
            pageNavigator.AddItem(new IconNavigatorItem("System Files", Properties.Resources._1409_Monitor_48x48));
            pageNavigator.AddItem(new IconNavigatorItem("Custom Items", Properties.Resources.AddTableHH));

            // These indexes follow the AddRange order in InitializeComponent: Tax Returns, Setup
            // Files, System Files, Custom Files, Custom Folders.
            ReturnsNode = selectedBackupItemsView.Nodes[0];
            SetupFilesNode = selectedBackupItemsView.Nodes[1];
            SystemFilesNode = selectedBackupItemsView.Nodes[2];
            CustomFilesNode = selectedBackupItemsView.Nodes[3];
            CustomFoldersNode = selectedBackupItemsView.Nodes[4];

            // Each control gets the root node it fills, and CustomItemsDisplay takes both custom
            // nodes. AllFilesDisplay is built last because it needs the three other displays and
            // their nodes.
            ReturnDisplay = new SelectiveBackupRestoreComponents.ReturnDisplayControl(this, ReturnsNode) { Dock = DockStyle.Fill };
            SetupFilesDisplay = new SelectiveBackupRestoreComponents.SetupFilesControl(SetupFilesNode) { Dock = DockStyle.Fill };
            SystemFilesDisplay = new SelectiveBackupRestoreComponents.SystemFilesControl(SystemFilesNode) { Dock = DockStyle.Fill };
            CustomItemsDisplay = new SelectiveBackupRestoreComponents.CustomItemsControl(CustomFilesNode, CustomFoldersNode) { Dock = DockStyle.Fill };
            AllFilesDisplay = new SelectiveBackupRestoreComponents.AllFilesControl(ReturnDisplay, SetupFilesDisplay, SystemFilesDisplay, selectedBackupItemsView, ReturnsNode, SetupFilesNode, SystemFilesNode) { Dock = DockStyle.Fill };

            // Registration can only happen after AllFilesDisplay exists. CustomItemsDisplay is not
            // passed to AllFilesDisplay and is not registered.
            ReturnDisplay.RegisterWithAllFilesDisplay(AllFilesDisplay);
            SetupFilesDisplay.RegisterWithAllFilesDisplay(AllFilesDisplay);
            SystemFilesDisplay.RegisterWithAllFilesDisplay(AllFilesDisplay);
        }

        #region Control Events

        /// <summary>
        /// Switch the display of the item panel to the selected page.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void pageNavigator_SelectedItemChanged(IconNavigator sender, IconNavigator.EventArgs e)
        {
            // Index 0 shows the all-files page with every root collapsed. The navigator starts
            // with SelectedIndex -1, which matches no branch, so the item panel stays empty until
            // a page is picked.
            if (e.Index == 0)
            {
                // Clear only detaches the previous page control without disposing it, so it can be
                // added again when its page is picked later.
                itemDisplayPanel.Controls.Clear();
                itemDisplayPanel.Controls.Add(AllFilesDisplay);

                // BeginUpdate and EndUpdate hold off redrawing while nodes collapse and TopNode
                // changes, so the tree repaints once.
                selectedBackupItemsView.BeginUpdate();

                ReturnsNode.Collapse();
                SetupFilesNode.Collapse();
                SystemFilesNode.Collapse();
                CustomFilesNode.Collapse();
                CustomFoldersNode.Collapse();

                // Setting TopNode scrolls the tree so that this node is the first visible row.
                selectedBackupItemsView.TopNode = ReturnsNode;
                selectedBackupItemsView.EndUpdate();
            }

            if (e.Index == 1)
            {
                itemDisplayPanel.Controls.Clear();
                itemDisplayPanel.Controls.Add(ReturnDisplay);

                selectedBackupItemsView.BeginUpdate();

                ReturnsNode.Expand();
                SetupFilesNode.Collapse();
                SystemFilesNode.Collapse();
                CustomFilesNode.Collapse();
                CustomFoldersNode.Collapse();

                selectedBackupItemsView.TopNode = ReturnsNode;
                selectedBackupItemsView.EndUpdate();
            }

            else if (e.Index == 2)
            {
                itemDisplayPanel.Controls.Clear();
                itemDisplayPanel.Controls.Add(SetupFilesDisplay);

                selectedBackupItemsView.BeginUpdate();

                ReturnsNode.Collapse();
                SetupFilesNode.Expand();
                SystemFilesNode.Collapse();
                CustomFilesNode.Collapse();
                CustomFoldersNode.Collapse();

                selectedBackupItemsView.TopNode = SetupFilesNode;
                selectedBackupItemsView.EndUpdate();
            }

            else if (e.Index == 3)
            {
                itemDisplayPanel.Controls.Clear();
                itemDisplayPanel.Controls.Add(SystemFilesDisplay);

                selectedBackupItemsView.BeginUpdate();

                ReturnsNode.Collapse();
                SetupFilesNode.Collapse();
                SystemFilesNode.Expand();
                CustomFilesNode.Collapse();
                CustomFoldersNode.Collapse();

                selectedBackupItemsView.TopNode = SystemFilesNode;
                selectedBackupItemsView.EndUpdate();
            }
            else if (e.Index == 4)
            {
                itemDisplayPanel.Controls.Clear();
                itemDisplayPanel.Controls.Add(CustomItemsDisplay);

                selectedBackupItemsView.BeginUpdate();

                ReturnsNode.Collapse();
                SetupFilesNode.Collapse();
                SystemFilesNode.Collapse();
                CustomFilesNode.Expand();
                CustomFoldersNode.Expand();

                // A root node's Parent is null, so while CustomFilesNode sits at the top level the
                // view scrolls to CustomFoldersNode. The else branch applies only when
                // CustomFilesNode has a parent.
                if (CustomFilesNode.Parent == null)
                    selectedBackupItemsView.TopNode = CustomFoldersNode;
                else
                    selectedBackupItemsView.TopNode = CustomFilesNode;
                selectedBackupItemsView.EndUpdate();
            }
        }

        /// <summary>
        /// Show the help window for the backup.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void helpButton_Click(object sender, EventArgs e)
        {
            // Help behaviour is left to the subclass through this abstract hook.
            this.OnHelpClicked();
        }

        /// <summary>
        /// Called when the help button is clicked.
        /// </summary>
        protected abstract void OnHelpClicked();

        /// <summary>
        /// Close the window without doing anything.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void exitButton_Click(object sender, EventArgs e)
        {
            // exitButton is also the form's CancelButton with DialogResult.Cancel, so pressing
            // Escape reaches this handler too.
            this.Close();
        }

        /// <summary>
        /// Show the remove node menu if the user has right clicked on an item node.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void selectedBackupItemsView_MouseUp(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                Point loc = new Point(e.X, e.Y);

                // MouseEventArgs coordinates are relative to the tree, which is the space
                // GetNodeAt expects.
                TreeNode node = selectedBackupItemsView.GetNodeAt(loc);

                // A null node means blank space was clicked. A null Parent means a root category
                // node was clicked, and category nodes cannot be unselected.
                if (node != null && node.Parent != null)
                {
                    // Selecting the node highlights the item the menu will act on.
                    selectedBackupItemsView.SelectedNode = node;

                    // The Tag carries the node to removeItem_Click, since the menu item's Click
                    // event does not provide it.
                    removeItem.Tag = node;
                    removeItemMenu.Show(selectedBackupItemsView, loc);
                }
            }
        }

        /// <summary>
        /// Remove the item from the list when the remove item menu item is clicked.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void removeItem_Click(object sender, EventArgs e)
        {
            // The node comes from the Tag set in selectedBackupItemsView_MouseUp. The menu is only
            // shown after that Tag is set.
            TreeNode node = (sender as ToolStripMenuItem).Tag as TreeNode;

            // Dispatch goes by which root the node hangs under. Because the casts use "as", a Tag
            // of another type reaches the display as null. A node nested deeper than one level
            // matches no branch, so nothing happens.
            if (node.Parent == ReturnsNode)
                this.ReturnDisplay.UncheckReturn(node.Tag as BackupReturn, node);

            else if (node.Parent == SetupFilesNode)
                this.SetupFilesDisplay.UncheckFile(node.Tag as SetupFile, node);


            else if (node.Parent == SystemFilesNode)
                this.SystemFilesDisplay.UncheckFile(node.Tag as SystemFile, node);


            else if (node.Parent == CustomFilesNode)
                this.CustomItemsDisplay.UncheckFile(node);

            else if (node.Parent == CustomFoldersNode)
                this.CustomItemsDisplay.UncheckFolder(node);
        }
        #endregion

        /// <summary>
        /// When the EBR option is selected, disable the options panel.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void everythingRadio_CheckedChanged(object sender, EventArgs e)
        {
            // This runs on any CheckedChanged, including when the radio becomes unchecked.
            // Switching options fires this handler and customRadio_CheckedChanged, and the enabled
            // state depends on which of the two runs last.
            this.pageNavigator.Enabled = false;
            this.itemDisplayPanel.Enabled = false;
            this.selectedBackupItemsView.Enabled = false;
        }

        /// <summary>
        /// When the custom backup option is selected, enable the options panel.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void customRadio_CheckedChanged(object sender, EventArgs e)
        {
            // Mirrors everythingRadio_CheckedChanged and, like it, ignores whether this radio is
            // now checked or unchecked.
            this.pageNavigator.Enabled = true;
            this.itemDisplayPanel.Enabled = true;
            this.selectedBackupItemsView.Enabled = true;
        }

        /// <summary>
        /// When the window is shown, move the focus to the everything radio button.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SelectiveBackupRestoreBaseWindow_Shown(object sender, EventArgs e)
        {
            // Changing the active control to the everything radio button fixes the form so that it
            // doesn't render with the browse button as the focused control.
            //
            // The SendWait commands are used to force the disabled status of the navigator and the
            // display panel.
            this.ActiveControl = this.everythingRadio;
            // SendWait blocks until each keystroke is processed. Tab followed by Shift+Tab moves
            // focus forward and back, so it ends on everythingRadio again.
            SendKeys.SendWait("{TAB}");
            SendKeys.SendWait("+{TAB}");
        }

        #region Designer Code

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // When disposing is false, managed objects must not be touched, so components is
            // released only on an explicit Dispose.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds a five-row layout: a 27 px option bar, a 5 px separator, the stretching body,
        /// another separator, and a 30 px button row. The body has a fluid left column holding the
        /// 100 px navigator and the item panel, and a fixed 325 px right column holding the summary
        /// tree. The order of the root nodes passed to AddRange fixes the indexes the constructor
        /// reads.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.TableLayoutPanel mainPanel;
            System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
            System.Windows.Forms.TreeNode treeNode1 = new System.Windows.Forms.TreeNode("Tax Returns");
            System.Windows.Forms.TreeNode treeNode2 = new System.Windows.Forms.TreeNode("Setup Files");
            System.Windows.Forms.TreeNode treeNode3 = new System.Windows.Forms.TreeNode("System Files");
            System.Windows.Forms.TreeNode treeNode4 = new System.Windows.Forms.TreeNode("Custom Files");
            System.Windows.Forms.TreeNode treeNode5 = new System.Windows.Forms.TreeNode("Custom Folders");
            this.helpButton = new System.Windows.Forms.Button();
            this.commandPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.exitButton = new System.Windows.Forms.Button();
            this.panel1 = new System.Windows.Forms.Panel();
            this.itemDisplayPanel = new System.Windows.Forms.Panel();
            this.pageNavigator = new IconNavigator();
            this.includePanel = new System.Windows.Forms.TableLayoutPanel();
            this.checkedTreeLabel = new System.Windows.Forms.Label();
            this.selectedBackupItemsView = new System.Windows.Forms.TreeView();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.panel2 = new System.Windows.Forms.Panel();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.everythingRadio = new System.Windows.Forms.RadioButton();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.browseBackupButton = new System.Windows.Forms.Button();
            this.backupLocationText = new System.Windows.Forms.Label();
            this.customRadio = new System.Windows.Forms.RadioButton();
            this.removeItemMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.removeItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolTip = new System.Windows.Forms.ToolTip(this.components);
            mainPanel = new System.Windows.Forms.TableLayoutPanel();
            tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            System.Windows.Forms.Label label3 = new System.Windows.Forms.Label();
            mainPanel.SuspendLayout();
            this.commandPanel.SuspendLayout();
            tableLayoutPanel2.SuspendLayout();
            this.includePanel.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.removeItemMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // mainPanel
            // 
            mainPanel.ColumnCount = 2;
            mainPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            mainPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 325F));
            mainPanel.Controls.Add(this.helpButton, 0, 4);
            mainPanel.Controls.Add(this.commandPanel, 1, 4);
            mainPanel.Controls.Add(this.panel1, 0, 3);
            mainPanel.Controls.Add(tableLayoutPanel2, 0, 2);
            mainPanel.Controls.Add(this.includePanel, 1, 2);
            mainPanel.Controls.Add(this.panel2, 0, 1);
            mainPanel.Controls.Add(this.tableLayoutPanel1, 0, 0);
            mainPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            mainPanel.Location = new System.Drawing.Point(0, 0);
            mainPanel.Name = "mainPanel";
            mainPanel.RowCount = 5;
            mainPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            mainPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5F));
            mainPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            mainPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5F));
            mainPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            mainPanel.Size = new System.Drawing.Size(1074, 526);
            mainPanel.TabIndex = 3;
            // 
            // helpButton
            // 
            this.helpButton.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.helpButton.Location = new System.Drawing.Point(3, 499);
            this.helpButton.Name = "helpButton";
            this.helpButton.Size = new System.Drawing.Size(75, 23);
            this.helpButton.TabIndex = 4;
            this.helpButton.Text = "&Help";
            this.helpButton.UseVisualStyleBackColor = true;
            this.helpButton.Click += new System.EventHandler(this.helpButton_Click);
            // 
            // commandPanel
            // 
            this.commandPanel.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.commandPanel.Controls.Add(this.exitButton);
            this.commandPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
            this.commandPanel.Location = new System.Drawing.Point(874, 496);
            this.commandPanel.Margin = new System.Windows.Forms.Padding(0);
            this.commandPanel.Name = "commandPanel";
            this.commandPanel.Size = new System.Drawing.Size(200, 30);
            this.commandPanel.TabIndex = 3;
            // 
            // exitButton
            // 
            this.exitButton.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.exitButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.exitButton.Location = new System.Drawing.Point(122, 3);
            this.exitButton.Name = "exitButton";
            this.exitButton.Size = new System.Drawing.Size(75, 23);
            this.exitButton.TabIndex = 1;
            this.exitButton.Text = "E&xit";
            this.exitButton.UseVisualStyleBackColor = true;
            this.exitButton.Click += new System.EventHandler(this.exitButton_Click);
            // 
            // panel1
            // 
            this.panel1.BackColor = System.Drawing.SystemColors.WindowText;
            mainPanel.SetColumnSpan(this.panel1, 2);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(3, 494);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(1068, 1);
            this.panel1.TabIndex = 4;
            // 
            // tableLayoutPanel2
            // 
            tableLayoutPanel2.ColumnCount = 2;
            tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100F));
            tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            tableLayoutPanel2.Controls.Add(this.itemDisplayPanel, 1, 0);
            tableLayoutPanel2.Controls.Add(this.pageNavigator, 0, 0);
            tableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            tableLayoutPanel2.Location = new System.Drawing.Point(3, 35);
            tableLayoutPanel2.Name = "tableLayoutPanel2";
            tableLayoutPanel2.RowCount = 1;
            tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            tableLayoutPanel2.Size = new System.Drawing.Size(743, 453);
            tableLayoutPanel2.TabIndex = 1;
            // 
            // itemDisplayPanel
            // 
            this.itemDisplayPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.itemDisplayPanel.Location = new System.Drawing.Point(103, 3);
            this.itemDisplayPanel.Margin = new System.Windows.Forms.Padding(3, 3, 63, 3);
            this.itemDisplayPanel.Name = "itemDisplayPanel";
            this.itemDisplayPanel.Size = new System.Drawing.Size(577, 447);
            this.itemDisplayPanel.TabIndex = 1;
            // 
            // pageNavigator
            // 
            this.pageNavigator.BackColor = System.Drawing.SystemColors.Window;
            this.pageNavigator.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pageNavigator.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pageNavigator.Location = new System.Drawing.Point(3, 3);
            this.pageNavigator.Name = "pageNavigator";
            this.pageNavigator.Padding = new System.Windows.Forms.Padding(6);
            this.pageNavigator.SelectedIndex = -1;
            this.pageNavigator.SelectedItem = null;
            this.pageNavigator.Size = new System.Drawing.Size(94, 447);
            this.pageNavigator.TabIndex = 0;
            this.pageNavigator.TabStop = false;
            this.pageNavigator.SelectedItemChanged += new IconNavigator.SelectedItemChangedHandler(this.pageNavigator_SelectedItemChanged);
            // 
            // includePanel
            // 
            this.includePanel.ColumnCount = 1;
            this.includePanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.includePanel.Controls.Add(this.checkedTreeLabel, 0, 0);
            this.includePanel.Controls.Add(this.selectedBackupItemsView, 0, 1);
            this.includePanel.Controls.Add(this.label2, 0, 3);
            this.includePanel.Controls.Add(this.label1, 0, 2);
            this.includePanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.includePanel.Location = new System.Drawing.Point(752, 35);
            this.includePanel.Name = "includePanel";
            this.includePanel.RowCount = 6;
            this.includePanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.includePanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.includePanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40F));
            this.includePanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.includePanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23F));
            this.includePanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23F));
            this.includePanel.Size = new System.Drawing.Size(319, 453);
            this.includePanel.TabIndex = 2;
            // 
            // checkedTreeLabel
            // 
            this.checkedTreeLabel.AutoSize = true;
            this.checkedTreeLabel.Location = new System.Drawing.Point(3, 3);
            this.checkedTreeLabel.Margin = new System.Windows.Forms.Padding(3);
            this.checkedTreeLabel.Name = "checkedTreeLabel";
            this.checkedTreeLabel.Size = new System.Drawing.Size(186, 13);
            this.checkedTreeLabel.TabIndex = 3;
            this.checkedTreeLabel.Text = "Summary of Selected Files to Backup:";
            // 
            // selectedBackupItemsView
            // 
            this.selectedBackupItemsView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.selectedBackupItemsView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.selectedBackupItemsView.Location = new System.Drawing.Point(3, 23);
            this.selectedBackupItemsView.Name = "selectedBackupItemsView";
            treeNode1.Name = "returnsNode";
            treeNode1.Text = "Tax Returns";
            treeNode2.Name = "setupNode";
            treeNode2.Text = "Setup Files";
            treeNode3.Name = "systemNode";
            treeNode3.Text = "System Files";
            treeNode4.Name = "customFilesNode";
            treeNode4.Text = "Custom Files";
            treeNode5.Name = "customFoldersNode";
            treeNode5.Text = "Custom Folders";
            this.selectedBackupItemsView.Nodes.AddRange(new System.Windows.Forms.TreeNode[] {
            treeNode1,
            treeNode2,
            treeNode3,
            treeNode4,
            treeNode5});
            this.selectedBackupItemsView.Size = new System.Drawing.Size(313, 321);
            this.selectedBackupItemsView.TabIndex = 0;
            this.selectedBackupItemsView.MouseUp += new System.Windows.Forms.MouseEventHandler(this.selectedBackupItemsView_MouseUp);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(3, 390);
            this.label2.Margin = new System.Windows.Forms.Padding(3);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(103, 13);
            this.label2.TabIndex = 5;
            this.label2.Text = "Backup Description:";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(3, 350);
            this.label1.Margin = new System.Windows.Forms.Padding(3);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(295, 26);
            this.label1.TabIndex = 6;
            this.label1.Text = "Items can be removed from the above list by right clicking on them and clicking \"Unselect Item\".";
            // 
            // panel2
            // 
            this.panel2.BackColor = System.Drawing.SystemColors.ControlText;
            mainPanel.SetColumnSpan(this.panel2, 2);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(3, 30);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(1068, 1);
            this.panel2.TabIndex = 7;
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.BackColor = System.Drawing.SystemColors.Control;
            this.tableLayoutPanel1.ColumnCount = 3;
            mainPanel.SetColumnSpan(this.tableLayoutPanel1, 2);
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 125F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.everythingRadio, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.flowLayoutPanel1, 2, 0);
            this.tableLayoutPanel1.Controls.Add(this.customRadio, 1, 0);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 1;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(1074, 27);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // everythingRadio
            // 
            this.everythingRadio.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.everythingRadio.AutoSize = true;
            this.everythingRadio.Location = new System.Drawing.Point(3, 5);
            this.everythingRadio.Name = "everythingRadio";
            this.everythingRadio.Size = new System.Drawing.Size(115, 17);
            this.everythingRadio.TabIndex = 0;
            this.everythingRadio.TabStop = true;
            this.everythingRadio.Text = "Backup Everything";
            this.everythingRadio.UseVisualStyleBackColor = true;
            this.everythingRadio.CheckedChanged += new System.EventHandler(this.everythingRadio_CheckedChanged);
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Controls.Add(this.browseBackupButton);
            this.flowLayoutPanel1.Controls.Add(this.backupLocationText);
            this.flowLayoutPanel1.Controls.Add(label3);
            this.flowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
            this.flowLayoutPanel1.Location = new System.Drawing.Point(245, 0);
            this.flowLayoutPanel1.Margin = new System.Windows.Forms.Padding(0);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(829, 27);
            this.flowLayoutPanel1.TabIndex = 2;
            // 
            // browseBackupButton
            // 
            this.browseBackupButton.Location = new System.Drawing.Point(751, 3);
            this.browseBackupButton.Name = "browseBackupButton";
            this.browseBackupButton.Size = new System.Drawing.Size(75, 23);
            this.browseBackupButton.TabIndex = 1;
            this.browseBackupButton.Text = "Br&owse";
            this.browseBackupButton.UseVisualStyleBackColor = true;
            // 
            // backupLocationText
            // 
            this.backupLocationText.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.backupLocationText.AutoEllipsis = true;
            this.backupLocationText.AutoSize = true;
            this.backupLocationText.Location = new System.Drawing.Point(701, 8);
            this.backupLocationText.Margin = new System.Windows.Forms.Padding(0, 7, 3, 7);
            this.backupLocationText.MaximumSize = new System.Drawing.Size(500, 13);
            this.backupLocationText.Name = "backupLocationText";
            this.backupLocationText.Size = new System.Drawing.Size(44, 13);
            this.backupLocationText.TabIndex = 1;
            this.backupLocationText.Text = "location";
            this.backupLocationText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // label3
            // 
            label3.Anchor = System.Windows.Forms.AnchorStyles.Right;
            label3.AutoSize = true;
            label3.Location = new System.Drawing.Point(609, 8);
            label3.Margin = new System.Windows.Forms.Padding(3, 7, 1, 7);
            label3.Name = "label3";
            label3.Size = new System.Drawing.Size(91, 13);
            label3.TabIndex = 0;
            label3.Text = "Backup Location:";
            label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // customRadio
            // 
            this.customRadio.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.customRadio.AutoSize = true;
            this.customRadio.Location = new System.Drawing.Point(128, 5);
            this.customRadio.Name = "customRadio";
            this.customRadio.Size = new System.Drawing.Size(113, 17);
            this.customRadio.TabIndex = 1;
            this.customRadio.TabStop = true;
            this.customRadio.Text = "Customize Backup";
            this.customRadio.UseVisualStyleBackColor = true;
            this.customRadio.CheckedChanged += new System.EventHandler(this.customRadio_CheckedChanged);
            // 
            // removeItemMenu
            // 
            this.removeItemMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.removeItem});
            this.removeItemMenu.Name = "removeItemMenu";
            this.removeItemMenu.ShowImageMargin = false;
            this.removeItemMenu.Size = new System.Drawing.Size(122, 26);
            // 
            // removeItem
            // 
            this.removeItem.Name = "removeItem";
            this.removeItem.Size = new System.Drawing.Size(121, 22);
            this.removeItem.Text = "Unselect Item";
            this.removeItem.Click += new System.EventHandler(this.removeItem_Click);
            // 
            // SelectiveBackupRestoreBaseWindow
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.exitButton;
            this.ClientSize = new System.Drawing.Size(1074, 526);
            this.Controls.Add(mainPanel);
            this.DoubleBuffered = true;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SelectiveBackupRestoreBaseWindow";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Create Selective Backup";
            this.Shown += new System.EventHandler(this.SelectiveBackupRestoreBaseWindow_Shown);
            mainPanel.ResumeLayout(false);
            this.commandPanel.ResumeLayout(false);
            tableLayoutPanel2.ResumeLayout(false);
            this.includePanel.ResumeLayout(false);
            this.includePanel.PerformLayout();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.removeItemMenu.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion
    }
}
