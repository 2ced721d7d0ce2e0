using System;
using System.Windows.Forms;
using System.Drawing;

namespace CyveVan
{
    /// <summary>
    /// With AllowMultiRowDrag set, a left press on a row is held back from the base grid until
    /// release, so the existing multi-row selection survives to be dragged.
    /// </summary>
    public class multigrid : DataGridView
    {
        public bool AllowMultiRowDrag { get; set; }
        private Rectangle dragBoxFromMouseDown;
        private int rowIndexFromMouseDown;
        private MouseEventArgs lastLeftMouseDownArgs;

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if ((e.Button & MouseButtons.Left) == MouseButtons.Left)
            {
                rowIndexFromMouseDown = HitTest(e.X, e.Y).RowIndex;
                if (rowIndexFromMouseDown != -1)
                {
                    // Remember the point where the mouse down occurred. The DragSize indicates the size that the mouse can move before a drag event should be started                
                    Size dragSize = SystemInformation.DragSize;

                    // Create a rectangle using the DragSize, with the mouse position being at the center of the rectangle
                    dragBoxFromMouseDown = new Rectangle(new Point(e.X - (dragSize.Width / 2),
                                                                    e.Y - (dragSize.Height / 2)),
                                                        dragSize);
                    lastLeftMouseDownArgs = e;
                    if (AllowMultiRowDrag)
                    {
                        // Skipping the base handler keeps the current selection; the base would
                        // reset it to the clicked row.
                        return;
                    }
                }
                else
                {
                    // Reset the rectangle if the mouse is not over an item in the DataGridView the next time the mouse moves                
                    dragBoxFromMouseDown = Rectangle.Empty;
                    // Cleared so a later move cannot start a drag from a press outside any row.
                    lastLeftMouseDownArgs = null;
                }
            }
            base.OnMouseDown(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            if (lastLeftMouseDownArgs != null && (e.Button & MouseButtons.Left) == MouseButtons.Left)
            {
                if (AllowMultiRowDrag)
                    base.OnMouseDown(lastLeftMouseDownArgs);
            }
            base.OnMouseUp(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            if (lastLeftMouseDownArgs != null && (e.Button & MouseButtons.Left) == MouseButtons.Left)
            {
                if (dragBoxFromMouseDown != Rectangle.Empty && !dragBoxFromMouseDown.Contains(e.X, e.Y))
                {
                    // rowIndexFromMouseDown is a valid row here because lastLeftMouseDownArgs is
                    // set only when the press hit a row.
                    DataGridViewRow row = this.Rows[rowIndexFromMouseDown];
                    // Ensures the pressed row is in SelectedRows even if it was not selected
                    // before.
                    row.Selected = true;
                    if (AllowMultiRowDrag)
                    {
                        // The drop target receives a DataGridViewSelectedRowCollection here and a
                        // single DataGridViewRow in the other branch.
                        DragDropEffects dropEffect = DoDragDrop(this.SelectedRows, DragDropEffects.Move);
                    }
                    else
                    {
                        DragDropEffects dropEffect = DoDragDrop(row, DragDropEffects.Move);
                    }
                }
            }
            base.OnMouseMove(e);
        }
    }
}
