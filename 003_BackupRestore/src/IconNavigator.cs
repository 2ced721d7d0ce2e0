using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace BackupRestore
{
    /// <summary>
    /// IconNavigator represents a list of items in a column-list fashion.
    /// Items can have a text label and an image associated with them.
    /// </summary>
    public class IconNavigator : UserControl
    {
        /// <summary>
        /// Container for all navigator items
        /// </summary>
        private FlowLayoutPanel itemPanel;
        
        /// <summary>
        /// Private collection of items
        /// </summary>
        private List<IconNavigatorItem> Items = new List<IconNavigatorItem>();

        /// <summary>
        /// Backing field for SelectedIndex property
        /// </summary>
        private int _SelectedIndex = -1;
        /// <summary>
        /// Backing field for SelectedItem property
        /// </summary>
        private IconNavigatorItem _SelectedItem = null;

        private IContainer components = null;

        /// <summary>
        /// Delegate used for the SelectedItemChanged event
        /// </summary>
        /// <param name="sender">Control sender</param>
        /// <param name="args">Event arguments</param>
        public delegate void SelectedItemChangedHandler(IconNavigator sender, EventArgs args);

        /// <summary>
        /// Event that is fired whenever the selected index/item changes
        /// </summary>
        public event SelectedItemChangedHandler SelectedItemChanged;

        /// <summary>
        /// Create an IconNavigator
        /// </summary>
        public IconNavigator()
        {
            InitializeComponent();
            this.TabStop = false;
        }

        /// <summary>
        /// Add an item to the control's list
        /// </summary>
        /// <param name="item">Item to add</param>
        public void AddItem(IconNavigatorItem item)
        {
            // set the size of the item to a square that's a little smaller than the panel that
            // contains it.  This ensures there will never be horizontal padding and ensures
            // there will almost always be a slight hint that there's more below to scroll to
            item.Width = item.Height = itemPanel.Width - 6;

            // This must be set before the item can be selected, because IsSelected reports
            // selection through NavigatorParent.
            item.NavigatorParent = this;
            
            Items.Add(item);
            itemPanel.Controls.Add(item);
        }

        /// <summary>
        /// Remove an item from the control's list
        /// </summary>
        /// <param name="item">Item to remove</param>
        public void RemoveItem(IconNavigatorItem item)
        {
            int index = Items.IndexOf(item);
            if (item == _SelectedItem)
                SelectedIndex = -1;
            else if (index >= 0 && index < _SelectedIndex)
                _SelectedIndex--;

            item.NavigatorParent = null;
            Items.Remove(item);
            itemPanel.Controls.Remove(item);
        }

        /// <summary>
        /// Index of the currently selected item, or -1 if none selected.
        /// Obtains or sets the value.
        /// </summary>
        public int SelectedIndex
        {
            get { return _SelectedIndex; }
            set 
            {
                int oldSelected = this.SelectedIndex;

                // Any out-of-range value, including -1, clears the selection instead of throwing.
                if (value >= Items.Count || value < 0)
                {
                    foreach (IconNavigatorItem i in Items)
                    {
                        i.IsSelected = false;
                    }

                    _SelectedIndex = -1;
                    _SelectedItem = null;
                }
                else
                {
                    // select the item at the selected index, and deselect the rest
                    // this is done one loop, since the cost of 2-3 reference comparisons is higher than
                    // the cost of a bool assignment to undo a selection
                    for (int i = 0; i < this.Items.Count; i++)
                    {
                        if (i != value)
                            this.Items[i].IsSelected = false;
                        else
                        {
                            // Setting IsSelected to true also calls back into SelectedItem through
                            // the item's parent, which runs that setter's loop as well.
                            _SelectedIndex = i;
                            _SelectedItem = this.Items[i];
                            this.Items[i].IsSelected = true;
                        }
                    }
                }

                // The event is raised only when the index actually changed. On a clear its args
                // carry -1 and null.
                if (oldSelected != this.SelectedIndex)
                    if (SelectedItemChanged != null)
                        SelectedItemChanged(this, new EventArgs(this.SelectedIndex, this.SelectedItem));
            }
        }

        /// <summary>
        /// Selected Item, or null if none selected.
        /// Obtains or sets the value.
        /// </summary>
        public IconNavigatorItem SelectedItem
        {
            get { return _SelectedItem; }
            set 
            {
                IconNavigatorItem oldItem = this.SelectedItem;

                // Items are matched by reference. A value that is not in the list leaves every
                // item deselected.
                if (value != null)
                {
                    // select the item provided and deselect all others
                    for (int i = 0; i < this.Items.Count; i++)
                    {
                        if (this.Items[i] == value)
                        {
                            _SelectedIndex = i;
                            _SelectedItem = value;
                            this.Items[i].IsSelected = true;
                        }
                        else
                            this.Items[i].IsSelected = false;
                    }
                }
                else
                {
                    foreach (IconNavigatorItem i in Items)
                    {
                        i.IsSelected = false;
                    }
                    _SelectedIndex = -1;
                    _SelectedItem = null;
                }

                // Compared by reference, so the event fires only when a different item (or null)
                // becomes selected.
                if (oldItem != this.SelectedItem)
                    if (SelectedItemChanged != null)
                        SelectedItemChanged(this, new EventArgs(this.SelectedIndex, this.SelectedItem));
            }
        }

        /// <summary>
        /// EventArgs for the SelectedItemChanged event
        /// </summary>
        public class EventArgs : System.EventArgs
        {
            /// <summary>
            /// Constructor
            /// </summary>
            /// <param name="index">Selected index</param>
            /// <param name="item">Selected item</param>
            public EventArgs(int index, IconNavigatorItem item)
            {
                this.Index = index;
                this.Item = item;
            }

            /// <summary>
            /// Selected index
            /// </summary>
            public int Index { get; private set; }

            /// <summary>
            /// Selected item
            /// </summary>
            public IconNavigatorItem Item { get; private set; }
        }

        /// <summary>
        /// Inside IconNavigator the name EventArgs means the nested class, so the base type is
        /// written out in full here.
        /// </summary>
        protected override void OnEnabledChanged(System.EventArgs e)
        {
            base.OnEnabledChanged(e);

            // Only items present at the time of the change get the new cursor.
            if (!this.Enabled)
            {
                foreach (IconNavigatorItem i in Items)
                {
                    i.Cursor = Cursors.Arrow;
                }
            }
            else
            {
                foreach (IconNavigatorItem i in Items)
                {
                    i.Cursor = Cursors.Hand;
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.itemPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.SuspendLayout();
            // 
            // itemPanel
            // 
            this.itemPanel.AutoScroll = true;
            this.itemPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.itemPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.itemPanel.Location = new System.Drawing.Point(6, 6);
            this.itemPanel.Name = "itemPanel";
            this.itemPanel.Size = new System.Drawing.Size(220, 539);
            this.itemPanel.TabIndex = 0;
            this.itemPanel.WrapContents = false;
            // 
            // IconNavigator
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Window;
            this.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.Controls.Add(this.itemPanel);
            this.Name = "IconNavigator";
            this.Padding = new System.Windows.Forms.Padding(6);
            this.Size = new System.Drawing.Size(232, 551);
            this.ResumeLayout(false);
        }
    }

    /// <summary>
    /// IconNavigatorItem represents an object to be displayed in an IconNavigator control.
    /// </summary>
    public class IconNavigatorItem : UserControl
    {
        private System.Windows.Forms.Label itemText;
        private System.Windows.Forms.PictureBox itemPicture;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;

        /// <summary>
        /// Backing field for IsSelected property
        /// </summary>
        private bool _IsSelected = false;

        /// <summary>
        /// Backing field for MouseInside property
        /// </summary>
        private bool _MouseInside = false; 

        private IContainer components = null;

        /// <summary>
        /// Gets or sets the parent navigator control.  Should only be set from the 
        /// parent navigator control.  If value is incorrect, behavior will be undefined.
        /// </summary>
        public IconNavigator NavigatorParent { get; internal set; }
        
        /// <summary>
        /// Create an IconNavigatorItem
        /// </summary>
        public IconNavigatorItem()
        {
            InitializeComponent();
            this.TabStop = false;
        }

        /// <summary>
        /// Create an IconNavigatorItem with a label on the image and an image to display
        /// </summary>
        /// <param name="label">Label text</param>
        /// <param name="image">Image to display</param>
        public IconNavigatorItem(string label, Image image)
        {
            InitializeComponent();
            this.Label = label;
            this.Image = image;
        }

        #region Unnecessary Properties
        /// <summary>
        /// Label for the IconNavigatorItem.  Obtains or sets the value.
        /// Unnecessary because the label component already implements this property.
        /// </summary>
        public string Label
        {
            get { return itemText.Text; }
            set { itemText.Text = value; }
        }

        /// <summary>
        /// Image for the IconNavigatorItem.  Obtains or sets the value.
        /// Unnecessary because the PictureBox component already implements this property.
        /// </summary>
        public Image Image
        {
            get { return itemPicture.Image; }
            set { itemPicture.Image = value; }
        }
        #endregion

        /// <summary>
        /// Return or set whether this item is selected
        /// </summary>
        internal bool IsSelected
        {
            get { return _IsSelected; }
            set 
            {
                // don't do anything if nothing is changing
                if (!(_IsSelected == value))
                {
                    // The field is updated before the parent is notified. When the parent's loop
                    // sets IsSelected back to true on this item, the value has not changed, so the
                    // setter does nothing and the recursion stops.
                    _IsSelected = value;

                    // if it is being marked as selected, notify the parent
                    // if it is being deselected, no need to notify or set
                    // the parent's selected item value, as that will already
                    // be set by the other navigator item upon selection
                    if (value)
                        NavigatorParent.SelectedItem = this;
                    else
                        MouseInside = false; // deselecting item should also remove mouse hover notation

                    // force a repaint
                    this.Refresh();
                }
            }
        }

        /// <summary>
        /// Mark this IconNavigatorItem as selected in the navigator's list
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void content_Click(object sender, EventArgs e)
        {
            // A click on the picture, caption or panel selects the item. Clicking an item that is
            // already selected changes nothing.
            if (!IsSelected)
                IsSelected = true;
        }

        /// <summary>
        /// Flag whether the mouse is in the control's hit area or not
        /// </summary>
        /// <returns>True if there is mouse contact</returns>
        private bool MouseInside
        {
            get { return _MouseInside; }
            // Repaints only when the flag actually changes.
            set { if (value != _MouseInside) { this._MouseInside = value; this.Refresh(); } }
        }

        /// <summary>
        /// MouseEnter and MouseLeave come from the child controls, so moving between the picture
        /// and the caption fires Leave and then Enter.
        /// </summary>
        private void content_Enter(object sender, EventArgs e)
        {
            if (!IsSelected)
                this.MouseInside = true;
        }

        private void content_Leave(object sender, EventArgs e)
        {
            if (!IsSelected)
                this.MouseInside = false;
        }

        protected override void OnPaintBackground(PaintEventArgs e)
        {
            // clear the background, always draw rectangle border only, fill background only if selected
            Graphics g = e.Graphics;
            // Clearing to the window colour first removes the filled background left from an
            // earlier selected state.
            g.Clear(SystemColors.Window);
            Rectangle r = e.ClipRectangle;

            if (this.IsSelected)
            {
                g.FillRectangle(SystemBrushes.Control, r);
                // The size is reduced by one because a one-pixel pen covers Width + 1 columns. For
                // a 214-wide clip, the border spans columns 0 through 213.
                g.DrawRectangle(SystemPens.WindowText, 
                    new Rectangle(
                        new Point(0, 0),
                        new Size(r.Width - 1, r.Height - 1)
                    )
                );
            }
            else if (this.MouseInside)
                g.DrawRectangle(SystemPens.WindowText,
                    new Rectangle(
                        new Point(0, 0),
                        new Size(r.Width - 1, r.Height - 1)
                    )
                );
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.itemText = new System.Windows.Forms.Label();
            this.itemPicture = new System.Windows.Forms.PictureBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            ((System.ComponentModel.ISupportInitialize)(this.itemPicture)).BeginInit();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // itemText
            // 
            this.itemText.AutoSize = true;
            this.itemText.Dock = System.Windows.Forms.DockStyle.Fill;
            this.itemText.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.itemText.Location = new System.Drawing.Point(3, 132);
            this.itemText.Margin = new System.Windows.Forms.Padding(3);
            this.itemText.Name = "itemText";
            this.itemText.Size = new System.Drawing.Size(144, 15);
            this.itemText.TabIndex = 0;
            this.itemText.Text = "label1";
            this.itemText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.itemText.Click += new System.EventHandler(this.content_Click);
            this.itemText.MouseEnter += new System.EventHandler(this.content_Enter);
            this.itemText.MouseLeave += new System.EventHandler(this.content_Leave);
            // 
            // itemPicture
            // 
            this.itemPicture.Dock = System.Windows.Forms.DockStyle.Fill;
            this.itemPicture.Location = new System.Drawing.Point(17, 3);
            this.itemPicture.Margin = new System.Windows.Forms.Padding(17, 3, 17, 3);
            this.itemPicture.Name = "itemPicture";
            this.itemPicture.Size = new System.Drawing.Size(116, 123);
            this.itemPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.itemPicture.TabIndex = 1;
            this.itemPicture.TabStop = false;
            this.itemPicture.Click += new System.EventHandler(this.content_Click);
            this.itemPicture.MouseEnter += new System.EventHandler(this.content_Enter);
            this.itemPicture.MouseLeave += new System.EventHandler(this.content_Leave);
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.BackColor = System.Drawing.Color.Transparent;
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.itemText, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.itemPicture, 0, 0);
            this.tableLayoutPanel1.Cursor = System.Windows.Forms.Cursors.Hand;
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 2;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(150, 150);
            this.tableLayoutPanel1.TabIndex = 1;
            this.tableLayoutPanel1.Click += new System.EventHandler(this.content_Click);
            this.tableLayoutPanel1.MouseEnter += new System.EventHandler(this.content_Enter);
            this.tableLayoutPanel1.MouseLeave += new System.EventHandler(this.content_Leave);
            // 
            // IconNavigatorItem
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "IconNavigatorItem";
            ((System.ComponentModel.ISupportInitialize)(this.itemPicture)).EndInit();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
