/*
 * A user control that lists system files in a checkable ListView, with filters by file kind and by
 * last-modified date. It mirrors every checked file as a child of a tree node that the constructor
 * takes out of its TreeView. That node goes back into the TreeView once it has children, and it is
 * removed again when it has none; its text shows the count. Checks made in the list raise
 * SystemFilesChecked or SystemFilesUnchecked. Whenever the code sets checks itself, it first
 * detaches fileView_ItemChecked and reattaches it afterwards, so that no duplicate nodes are added
 * and no events are raised twice. LoadData must fill AllFiles before FilterFiles runs.
 */
using ApiServices;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace BackupRestore.SelectiveBackupRestoreComponents
{
	public class SystemFilesControl : UserControl
	{
		private WindowTextBorderGroupBox windowTextBorderGroupBox1;
		private ListView fileView;
		private ColumnHeader descriptionColumn;
		private ColumnHeader typeColumn;
		private ColumnHeader lastModifiedColumn;
		private FlowLayoutPanel flowLayoutPanel1;
		private CheckBox dbCheck;
		private CheckBox schedulerCheck;
		private DateTimePicker modifiedAfterPicker;
		private CheckBox modifiedDateCheck;
		private TableLayoutPanel tableLayoutPanel2;
		private Button selectAllButton;
		private Button unselectAllButton;
		private IContainer components = null;

		public SystemFilesControl(TreeNode systemFilesNode)
		{
			this.InitializeComponent();

			// The handler is detached while the default date is set. Otherwise FilterFiles would
			// run before SystemFilesNode and AllFiles are assigned.
			this.modifiedAfterPicker.ValueChanged -= this.modifiedAfterPicker_ValueChanged;
			this.modifiedAfterPicker.Value = DateTime.Today;
			this.modifiedAfterPicker.ValueChanged += this.modifiedAfterPicker_ValueChanged;

			this.SystemFilesNode = systemFilesNode;
			// The TreeView is saved before Remove, because a detached node's TreeView is null;
			// SelectedView is where the node is added back later.
			this.SelectedView = this.SystemFilesNode.TreeView;
			this.SystemFilesNode.Remove();

			this.Sorter = new SystemFileSorter();
		}

		/// <summary>
		/// Changes travel one way: checks made in the other control only update check marks in this
		/// list. They add no tree nodes and raise no events here.
		/// </summary>
		public void RegisterWithAllFilesDisplay(AllFilesControl allFilesDisplay)
		{
			allFilesDisplay.SystemFilesChecked += this.AllFilesDisplay_SystemFileChecked;
			allFilesDisplay.SystemFilesUnchecked += this.AllFilesDisplay_SystemFileUnchecked;
		}

		/// <summary>
		/// Items are matched by object reference to the Tag. Files that are hidden by the current
		/// filter have no item and are skipped.
		/// </summary>
		private void AllFilesDisplay_SystemFileChecked(IEnumerable<SystemFile> files)
		{
			this.fileView.ItemChecked -= this.fileView_ItemChecked;
			this.fileView.BeginUpdate();
			foreach (SystemFile file in files)
			{
				ListViewItem match = this.fileView.Items.Cast<ListViewItem>().FirstOrDefault(t => t.Tag == file);
				if (match != null)
				{
					match.Checked = true;
				}
			}
			this.fileView.EndUpdate();
			this.fileView.ItemChecked += this.fileView_ItemChecked;
		}

		/// <summary>
		/// This mirrors AllFilesDisplay_SystemFileChecked but clears the check marks.
		/// </summary>
		private void AllFilesDisplay_SystemFileUnchecked(IEnumerable<SystemFile> files)
		{
			this.fileView.ItemChecked -= this.fileView_ItemChecked;
			this.fileView.BeginUpdate();
			foreach (SystemFile file in files)
			{
				ListViewItem match = this.fileView.Items.Cast<ListViewItem>().FirstOrDefault(t => t.Tag == file);
				if (match != null)
				{
					match.Checked = false;
				}
			}
			this.fileView.EndUpdate();
			this.fileView.ItemChecked += this.fileView_ItemChecked;
		}

		public event SystemFileHandler SystemFilesChecked;
		public event SystemFileHandler SystemFilesUnchecked;

	  private TreeView SelectedView { get; set; }
	  private TreeNode SystemFilesNode { get; set; }
	  private SystemFileSorter Sorter { get; set; }

		public List<SystemFile> AllFiles { get; private set; }
		/// <summary>
		/// Holds the currently filtered subset. It stays null until FilterFiles first runs.
		/// </summary>
		private IEnumerable<SystemFile> AvailableFiles = null;

		/// <summary>
		/// This is true from handle creation until OnLoad finishes; in that window
		/// fileView_ItemChecked ignores check events.
		/// </summary>
		private bool IsHandleBeingCreated = false;

		protected override void OnHandleCreated(EventArgs e)
		{
			this.IsHandleBeingCreated = true;

			base.OnHandleCreated(e);
		}

		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);

			this.IsHandleBeingCreated = false;
		}

		/// <summary>
		/// Loads scheduler files, then one more file, then database files. Cancellation is tested
		/// between fetches, so a cancel throws and leaves AllFiles partly filled.
		/// </summary>
		public void LoadData(System.Threading.CancellationToken token)
		{
			this.AllFiles = new List<SystemFile>();
			this.AllFiles.AddRange(CommonOperations.GetSchedulerFiles());
			if (token.IsCancellationRequested) { token.ThrowIfCancellationRequested(); }

			this.AllFiles.Add(CommonOperations.GetEFFile());
			if (token.IsCancellationRequested) { token.ThrowIfCancellationRequested(); }

			this.AllFiles.AddRange(CommonOperations.GetDatabaseFiles());
		}

		/// <summary>
		/// Assigns the specification's list object itself, so both share the same list.
		/// </summary>
		public void LoadData(BackupSpecification specification)
		{
			this.AllFiles = specification.BackupSystemFiles;
		}

		public void FilterFiles()
		{
			// This query is deferred; it is re-run over the node's current children for each list
			// item below.
			IEnumerable<SystemFile> selectedFiles = from TreeNode n in this.SystemFilesNode.Nodes
																							select n.Tag as SystemFile;

			this.fileView.ItemChecked -= this.fileView_ItemChecked;

			List<SystemFile> filteredFiles = new List<SystemFile>();

			// The two kind filters are complementary. With both checked, each file appears once;
			// with neither checked, the list is empty.
			if (this.dbCheck.Checked)
			{
				filteredFiles.AddRange(this.AllFiles.Where(f => f.Type != SystemFileType.SCHEDULER && f.Type != SystemFileType.SSIS_PACKAGE));
			}

			if (this.schedulerCheck.Checked)
			{
				filteredFiles.AddRange(this.AllFiles.Where(f => f.Type == SystemFileType.SCHEDULER || f.Type == SystemFileType.SSIS_PACKAGE));
			}

			if (this.modifiedDateCheck.Checked)
			{
				// Compares full DateTime values. With the picker at today's midnight, a file
				// modified today at 9:15 AM is kept and one from yesterday at 11 PM is not.
				filteredFiles = filteredFiles.Where(f => f.LastModifiedDate >= this.modifiedAfterPicker.Value).ToList();
			}

			this.AvailableFiles = filteredFiles;

			this.fileView.BeginUpdate();

			//I was getting an error here (couple days after testing some of the Miscellaneous stuff), had to add in this
			//eveything still seems to work as I need it to
			this.fileView.Enabled = false;
			this.fileView.Items.Clear();
			// The sorter is removed while items are added so the list is not re-sorted on every
			// Add; it is set again and sorted once afterwards.
			this.fileView.ListViewItemSorter = null;

			foreach (SystemFile file in this.AvailableFiles)
			{
				// SystemFileSorter orders the last-modified column by the file's own date, not by
				// this text.
				this.fileView.Items.Add(new ListViewItem(new string[] { file.Description, EnumToStringMapper.SystemFileTypeToTypeName[file.Type], file.LastModifiedDate.ToString("M/dd/yy h:mm tt") })
				{
					Tag = file
				});
			}

			this.fileView.ListViewItemSorter = this.Sorter;
			this.fileView.Sort();

			// Clear dropped all check marks, so files that already have a tree node are checked
			// again. The handler is detached, so no nodes are duplicated.
			for (int i = 0; i < this.fileView.Items.Count; i++)
			{
				ListViewItem item = this.fileView.Items[i];
				object fileByType = item.Tag;
				/* In LINQ chain, we want to use reference equals rather than user defined equal to for testing object equality
				 * so that we can find the exact file instance even if it was duplicated.
				 */
				SystemFile matchFile = selectedFiles.FirstOrDefault(f => object.ReferenceEquals(f, fileByType));
				if (matchFile != null)
				{
					item.Checked = true;
				}
			}

			this.fileView.ItemChecked += this.fileView_ItemChecked;
			//I was getting an error here (couple days after testing some of the Miscellaneous stuff), had to add in this
			//eveything still seems to work as I need it to
			this.fileView.Enabled = true;
			this.fileView.EndUpdate();
		}

		/// <summary>
		/// Checks every unchecked item currently displayed, not every file in AllFiles. It adds
		/// their nodes directly and raises a single batched event.
		/// </summary>
		public void CheckAllFiles()
		{
			if (this.AllFiles.Any())
			{
				// The node must be attached here, because the next line uses its TreeView.
				if (this.SystemFilesNode.TreeView == null) { this.SelectedView.Nodes.Add(this.SystemFilesNode); }

				this.SystemFilesNode.TreeView.Enabled = false;
				this.fileView.Enabled = false;

				//set checked to false because we are going to programmatically add them below
				this.fileView.ItemChecked -= this.fileView_ItemChecked;
				List<SystemFile> checkedFiles = new List<SystemFile>();
				foreach (ListViewItem item in this.fileView.Items)
				{
					if (item.Checked) { continue; }

					item.Checked = true;

					SystemFile file = item.Tag as SystemFile;
					checkedFiles.Add(file);

					TreeNode fileNode = this.SystemFilesNode.Nodes.Add(file.Description);
					fileNode.Tag = file;
				}
				// The count is updated immediately here rather than through the timer.
				this.SystemFilesNode.Text = $"System Files ({this.SystemFilesNode.Nodes.Count})";
				this.fileView.ItemChecked += this.fileView_ItemChecked;

				this.fileView.Enabled = true;
				this.SystemFilesNode.TreeView.Enabled = true;

				this.SystemFilesChecked?.Invoke(checkedFiles);
			}
		}

		/// <summary>
		/// Called from the tree side with the node to drop. It unchecks the matching list item, if
		/// one is shown, then detaches the parent node once it has no children left.
		/// </summary>
		public void UncheckFile(SystemFile file, TreeNode node)
		{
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

			node.Remove();

			if (this.SystemFilesNode.Nodes.Count > 0)
			{
				this.SystemFilesNode.Text = $"System Files ({this.SystemFilesNode.Nodes.Count})";
			}
			else
			{
				this.SystemFilesNode.Text = "System Files"; this.SystemFilesNode.Remove();
			}

			this.fileView.ItemChecked += this.fileView_ItemChecked;

			this.SystemFilesUnchecked?.Invoke(new[] { file });
		}

		private void moifiedDateCheck_CheckedChanged(object sender, EventArgs e)
		{
			if (this.modifiedDateCheck.Checked)
			{
				this.modifiedAfterPicker.Enabled = true;
			}
			else
			{
				this.modifiedAfterPicker.Enabled = false;
			}

			this.FilterFiles();
		}

		private void filter_CheckedChanged(object sender, EventArgs e)
		{
			this.FilterFiles();
		}

		private void modifiedAfterPicker_ValueChanged(object sender, EventArgs e)
		{
			this.FilterFiles();
		}

		/// <summary>
		/// Created lazily on the first check event, and created even if that event is ignored.
		/// </summary>
		private Timer UpdateTextTimer = null;

		private void fileView_ItemChecked(object sender, ItemCheckedEventArgs e)
		{
			//Timer is to try and keep the window from freezing when checking super large files
			if (this.UpdateTextTimer == null)
			{
				// Every check restarts this 300 ms timer, so a burst of checks updates the parent
				// node's text and attachment once, 300 ms after the last check. Each tick stops
				// the timer.
				this.UpdateTextTimer = new Timer();
				this.UpdateTextTimer.Interval = 300;
				this.UpdateTextTimer.Tick += (object s, EventArgs args) =>
				{
					if (this.SystemFilesNode.Nodes.Count > 0)
					{
						if (this.SystemFilesNode.TreeView == null) { this.SelectedView.Nodes.Add(this.SystemFilesNode); }

						this.SystemFilesNode.Text = $"System Files ({this.SystemFilesNode.Nodes.Count})";
					}
					else
					{
						this.SystemFilesNode.Text = "System Files";
						this.SystemFilesNode.Remove();
					}
					this.UpdateTextTimer.Stop();
				};
			}

			// If main handle is created later, we need to ignore the checked event because of a layout issue
			if (this.IsHandleBeingCreated) { return; }

			// The new node is tagged with the exact file instance. The parent node may still be
			// detached at this point; the timer tick attaches it.
			if (e.Item.Checked)
			{
				SystemFile file = e.Item.Tag as SystemFile;

				TreeNode fileNode = this.SystemFilesNode.Nodes.Add(file.Description);
				fileNode.Tag = file;

				this.UpdateTextTimer.Stop();
				this.UpdateTextTimer.Start();

				this.SystemFilesChecked?.Invoke(new[] { file });
			}
			else
			{
				SystemFile file = e.Item.Tag as SystemFile;

				TreeNode match = null;
				//find matching node in tag because if duplciates, we need to match to exact file
				foreach (TreeNode node in this.SystemFilesNode.Nodes)
				{
					if (node.Tag == file)
					{
						match = node;
						break;
					}
				}

				// If no node carries this instance, no event is raised.
				if (match != null)
				{
					match.Remove();

					this.UpdateTextTimer.Stop();
					this.UpdateTextTimer.Start();

					this.SystemFilesUnchecked?.Invoke(new[] { file });
				}
			}
		}

		/// <summary>
		/// AvailableFiles is null until FilterFiles has run. Items are checked first and their
		/// nodes are added in a second loop; then one batched event is raised.
		/// </summary>
		private void selectAllButton_Click(object sender, EventArgs e)
		{
			if (this.AvailableFiles.Any())
			{
				if (this.SystemFilesNode.TreeView == null) { this.SelectedView.Nodes.Add(this.SystemFilesNode); }
			}

			this.Cursor = Cursors.WaitCursor;
			List<SystemFile> selectedFiles = new List<SystemFile>();

			this.fileView.ItemChecked -= this.fileView_ItemChecked;
			foreach (ListViewItem item in this.fileView.Items)
			{
				if (!item.Checked)
				{
					item.Checked = true;

					selectedFiles.Add(item.Tag as SystemFile);
				}
			}

			foreach (SystemFile file in selectedFiles)
			{
				TreeNode fileNode = this.SystemFilesNode.Nodes.Add(file.Description);
				fileNode.Tag = file;
			}
			this.SystemFilesNode.Text = $"System Files ({this.SystemFilesNode.Nodes.Count})";
			this.fileView.ItemChecked += this.fileView_ItemChecked;

			this.SystemFilesChecked?.Invoke(selectedFiles);
			this.Cursor = Cursors.Arrow;
		}

		/// <summary>
		/// The counterpart of Select All. Nodes are found by reference, and the parent node is
		/// detached when it has no children left.
		/// </summary>
		private void unselectAllButton_Click(object sender, EventArgs e)
		{
			this.Cursor = Cursors.WaitCursor;
			List<SystemFile> unselectedFiles = new List<SystemFile>();

			this.fileView.ItemChecked -= this.fileView_ItemChecked;
			foreach (ListViewItem item in this.fileView.Items)
			{
				if (item.Checked)
				{
					item.Checked = false;

					unselectedFiles.Add(item.Tag as SystemFile);
				}
			}

			foreach (SystemFile file in unselectedFiles)
			{
				TreeNode match = null;
				foreach (TreeNode node in this.SystemFilesNode.Nodes)
				{
					if (node.Tag == file)
					{
						match = node;
						break;
					}
				}

				if (match != null) { this.SystemFilesNode.Nodes.Remove(match); }
			}

			if (this.SystemFilesNode.Nodes.Count > 0)
			{
				this.SystemFilesNode.Text = $"System Files ({this.SystemFilesNode.Nodes.Count})";
			}
			else
			{
				this.SystemFilesNode.Text = "System Files"; this.SystemFilesNode.Remove();
			}
			this.fileView.ItemChecked += this.fileView_ItemChecked;

			this.SystemFilesUnchecked?.Invoke(unselectedFiles);
			this.Cursor = Cursors.Arrow;
		}

		/// <summary>
		/// Clicking the current column flips the order, and a new column starts ascending.
		/// SortOrder starts as None, so a first click on column 0 gives Descending.
		/// </summary>
		private void fileView_ColumnClick(object sender, ColumnClickEventArgs e)
		{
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

		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Builds the layout. Database and scheduler filters start checked; the date filter starts
		/// unchecked with its picker disabled. The ListView's three columns are the indexes 0 to 2
		/// that SystemFileSorter reads.
		/// </summary>
		private void InitializeComponent()
		{
			this.fileView = new ListView();
			this.descriptionColumn = new ColumnHeader();
			this.typeColumn = new ColumnHeader();
			this.lastModifiedColumn = new ColumnHeader();
			this.flowLayoutPanel1 = new FlowLayoutPanel();
			this.dbCheck = new CheckBox();
			this.schedulerCheck = new CheckBox();
			this.modifiedDateCheck = new CheckBox();
			this.modifiedAfterPicker = new DateTimePicker();
			this.tableLayoutPanel2 = new TableLayoutPanel();
			this.unselectAllButton = new Button();
			this.selectAllButton = new Button();
			this.windowTextBorderGroupBox1 = new WindowTextBorderGroupBox();
			TableLayoutPanel tableLayoutPanel1 = new TableLayoutPanel();
			Label label1 = new Label();
			Label label2 = new Label();
			tableLayoutPanel1.SuspendLayout();
			this.flowLayoutPanel1.SuspendLayout();
			this.tableLayoutPanel2.SuspendLayout();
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
			tableLayoutPanel1.Controls.Add(this.tableLayoutPanel2, 0, 2);
			tableLayoutPanel1.Dock = DockStyle.Fill;
			tableLayoutPanel1.Location = new Point(3, 16);
			tableLayoutPanel1.Name = "tableLayoutPanel1";
			tableLayoutPanel1.RowCount = 4;
			tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 20F));
			tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 35F));
			tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 30F));
			tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
			tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 20F));
			tableLayoutPanel1.Size = new Size(615, 381);
			tableLayoutPanel1.TabIndex = 2;
			// 
			// fileView
			// 
			this.fileView.CheckBoxes = true;
			this.fileView.Columns.AddRange(new ColumnHeader[] { this.descriptionColumn, this.typeColumn, this.lastModifiedColumn });
			this.fileView.Dock = DockStyle.Fill;
			this.fileView.FullRowSelect = true;
			this.fileView.GridLines = true;
			this.fileView.Location = new Point(3, 88);
			this.fileView.Name = "fileView";
			this.fileView.Size = new Size(609, 290);
			this.fileView.TabIndex = 2;
			this.fileView.UseCompatibleStateImageBehavior = false;
			this.fileView.View = View.Details;
			this.fileView.ColumnClick += this.fileView_ColumnClick;
			this.fileView.ItemChecked += this.fileView_ItemChecked;
			// 
			// descriptionColumn
			// 
			this.descriptionColumn.Text = "File Description";
			this.descriptionColumn.Width = 254;
			// 
			// typeColumn
			// 
			this.typeColumn.Text = "File Type";
			this.typeColumn.Width = 132;
			// 
			// lastModifiedColumn
			// 
			this.lastModifiedColumn.Text = "Last Modified At";
			this.lastModifiedColumn.Width = 118;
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
			this.flowLayoutPanel1.Controls.Add(this.dbCheck);
			this.flowLayoutPanel1.Controls.Add(this.schedulerCheck);
			this.flowLayoutPanel1.Controls.Add(this.modifiedDateCheck);
			this.flowLayoutPanel1.Controls.Add(this.modifiedAfterPicker);
			this.flowLayoutPanel1.Dock = DockStyle.Fill;
			this.flowLayoutPanel1.Location = new Point(15, 23);
			this.flowLayoutPanel1.Margin = new Padding(15, 3, 3, 3);
			this.flowLayoutPanel1.Name = "flowLayoutPanel1";
			this.flowLayoutPanel1.Size = new Size(597, 29);
			this.flowLayoutPanel1.TabIndex = 0;
			// 
			// dbCheck
			// 
			this.dbCheck.Anchor = AnchorStyles.Left;
			this.dbCheck.AutoSize = true;
			this.dbCheck.Checked = true;
			this.dbCheck.CheckState = CheckState.Checked;
			this.dbCheck.Location = new Point(3, 4);
			this.dbCheck.Name = "dbCheck";
			this.dbCheck.Size = new Size(96, 17);
			this.dbCheck.TabIndex = 0;
			this.dbCheck.Text = "Database Files";
			this.dbCheck.UseVisualStyleBackColor = true;
			this.dbCheck.CheckedChanged += this.filter_CheckedChanged;
			// 
			// schedulerCheck
			// 
			this.schedulerCheck.Anchor = AnchorStyles.Left;
			this.schedulerCheck.AutoSize = true;
			this.schedulerCheck.Checked = true;
			this.schedulerCheck.CheckState = CheckState.Checked;
			this.schedulerCheck.Location = new Point(105, 4);
			this.schedulerCheck.Name = "schedulerCheck";
			this.schedulerCheck.Size = new Size(98, 17);
			this.schedulerCheck.TabIndex = 1;
			this.schedulerCheck.Text = "Scheduler Files";
			this.schedulerCheck.UseVisualStyleBackColor = true;
			this.schedulerCheck.CheckedChanged += this.filter_CheckedChanged;
			// 
			// modifiedDateCheck
			// 
			this.modifiedDateCheck.Anchor = AnchorStyles.Left;
			this.modifiedDateCheck.AutoSize = true;
			this.modifiedDateCheck.Location = new Point(209, 4);
			this.modifiedDateCheck.Name = "modifiedDateCheck";
			this.modifiedDateCheck.Size = new Size(118, 17);
			this.modifiedDateCheck.TabIndex = 2;
			this.modifiedDateCheck.Text = "Files Modified After:";
			this.modifiedDateCheck.UseVisualStyleBackColor = true;
			this.modifiedDateCheck.CheckedChanged += this.moifiedDateCheck_CheckedChanged;
			// 
			// modifiedAfterPicker
			// 
			this.modifiedAfterPicker.Anchor = AnchorStyles.Left;
			this.modifiedAfterPicker.Enabled = false;
			this.modifiedAfterPicker.Format = DateTimePickerFormat.Short;
			this.modifiedAfterPicker.Location = new Point(333, 3);
			this.modifiedAfterPicker.Name = "modifiedAfterPicker";
			this.modifiedAfterPicker.Size = new Size(99, 20);
			this.modifiedAfterPicker.TabIndex = 3;
			this.modifiedAfterPicker.ValueChanged += this.modifiedAfterPicker_ValueChanged;
			// 
			// tableLayoutPanel2
			// 
			this.tableLayoutPanel2.ColumnCount = 3;
			this.tableLayoutPanel2.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
			this.tableLayoutPanel2.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 80F));
			this.tableLayoutPanel2.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 80F));
			this.tableLayoutPanel2.Controls.Add(this.unselectAllButton, 0, 0);
			this.tableLayoutPanel2.Controls.Add(this.selectAllButton, 0, 0);
			this.tableLayoutPanel2.Controls.Add(label2, 0, 0);
			this.tableLayoutPanel2.Dock = DockStyle.Fill;
			this.tableLayoutPanel2.Location = new Point(0, 55);
			this.tableLayoutPanel2.Margin = new Padding(0);
			this.tableLayoutPanel2.Name = "tableLayoutPanel2";
			this.tableLayoutPanel2.RowCount = 1;
			this.tableLayoutPanel2.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
			this.tableLayoutPanel2.Size = new Size(615, 30);
			this.tableLayoutPanel2.TabIndex = 1;
			// 
			// unselectAllButton
			// 
			this.unselectAllButton.Location = new Point(538, 3);
			this.unselectAllButton.Name = "unselectAllButton";
			this.unselectAllButton.Size = new Size(74, 23);
			this.unselectAllButton.TabIndex = 1;
			this.unselectAllButton.Text = "&Unselect All";
			this.unselectAllButton.UseVisualStyleBackColor = true;
			this.unselectAllButton.Click += this.unselectAllButton_Click;
			// 
			// selectAllButton
			// 
			this.selectAllButton.Location = new Point(458, 3);
			this.selectAllButton.Name = "selectAllButton";
			this.selectAllButton.Size = new Size(74, 23);
			this.selectAllButton.TabIndex = 0;
			this.selectAllButton.Text = "Select &All";
			this.selectAllButton.UseVisualStyleBackColor = true;
			this.selectAllButton.Click += this.selectAllButton_Click;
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
			// windowTextBorderGroupBox1
			// 
			this.windowTextBorderGroupBox1.Controls.Add(tableLayoutPanel1);
			this.windowTextBorderGroupBox1.Dock = DockStyle.Fill;
			this.windowTextBorderGroupBox1.Location = new Point(0, 0);
			this.windowTextBorderGroupBox1.Name = "windowTextBorderGroupBox1";
			this.windowTextBorderGroupBox1.Size = new Size(621, 400);
			this.windowTextBorderGroupBox1.TabIndex = 0;
			this.windowTextBorderGroupBox1.TabStop = false;
			this.windowTextBorderGroupBox1.Text = "System Files";
			// 
			// SystemFilesControl
			// 
			this.AutoScaleDimensions = new SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.Controls.Add(this.windowTextBorderGroupBox1);
			this.Name = "SystemFilesControl";
			this.Size = new Size(621, 400);
			tableLayoutPanel1.ResumeLayout(false);
			tableLayoutPanel1.PerformLayout();
			this.flowLayoutPanel1.ResumeLayout(false);
			this.flowLayoutPanel1.PerformLayout();
			this.tableLayoutPanel2.ResumeLayout(false);
			this.tableLayoutPanel2.PerformLayout();
			this.windowTextBorderGroupBox1.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Compares two ListViewItems by SortColumn and applies SortOrder to the result.
		/// </summary>
		private class SystemFileSorter : IComparer
		{
			private CaseInsensitiveComparer StringCompare;

			public SystemFileSorter()
			{
				this.SortColumn = 0;
				this.SortOrder = SortOrder.None;
				this.StringCompare = new CaseInsensitiveComparer();
			}

			public int Compare(object x, object y)
			{
				int result;

				ListViewItem first = x as ListViewItem;
				ListViewItem second = y as ListViewItem;

				// Columns 0 and 1 compare as case-insensitive text; column 2 compares the files'
				// own dates.
				if (this.SortColumn != 2)
				{
					result = this.StringCompare.Compare(first.SubItems[this.SortColumn].Text, second.SubItems[this.SortColumn].Text);
				}
				else
				{
					result = ((SystemFile)first.Tag).LastModifiedDate.CompareTo(((SystemFile)second.Tag).LastModifiedDate);
				}

				// None treats every pair as equal; this is the state before any column click, so
				// the Sort in FilterFiles imposes no order then.
				if (this.SortOrder == SortOrder.Ascending) { return result; }
				else if (this.SortOrder == SortOrder.Descending) { return -result; }
				else { return 0; }
			}

			public int SortColumn { get; set; }
			public SortOrder SortOrder { get; set; }
		}

		/// <summary>
		/// Single changes are passed to handlers wrapped in a one-element array.
		/// </summary>
		public delegate void SystemFileHandler(IEnumerable<SystemFile> files);
	}
}
