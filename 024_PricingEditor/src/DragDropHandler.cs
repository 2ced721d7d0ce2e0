/*
 * Lets the user drag the selected rows of a DataGrid to a new position and reports the move
 * through events. Mouse-down copies the grid's selection and pointer position, moving with the
 * button held starts a move drag of that copy, each row's DragOver marks the row under the
 * pointer, and the drop raises itemsReordered with the copy and the target row's index. The actual
 * reordering is up to the itemsReordered subscriber.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System;
using System.Linq;

namespace PricingEditor
{
	public class DragDropHandler
	{
		public event Action<object> startingDragging;
		public event Action<object> endingDragging;
		public event Action<object, List<object>, int> itemsReordered;

		/// <summary>
		/// Copy of the grid's selection taken at mouse-down; this is what gets dragged and reported
		/// on drop.
		/// </summary>
		private List<object> selectedItems = new List<object>();

		public DragDropHandler(DataGrid recordGrid, object source)
		{
			this.recordGrid = recordGrid;
			this.source = source;
			recordGrid.Drop += record_Drop;
			recordGrid.MouseMove += recordGrid_MouseMove;
			recordGrid.PreviewMouseLeftButtonDown += recordGrid_PreviewMouseLeftButtonDown;
			recordGrid.LoadingRow += recordGrid_LoadingRow;
		}

		public void record_Drop(object sender, DragEventArgs e)
		{
			e.Handled = true;
			// A negative index means the row has no valid position, so nothing is raised.
			if (lastDragRow != null && lastDragRow.GetIndex() >= 0)
			{
				int newIndex = lastDragRow.GetIndex();
				itemsReordered?.Invoke(source, selectedItems, newIndex);

                // Clearing and refreshing redraws the grid after the subscriber has reordered the
                // items.
                recordGrid.SelectedItems.Clear();
                recordGrid.Items.Refresh();
            }
        }
		object source { get; set; }

		void record_DragOver(object sender, DragEventArgs e)
		{
			this.recordGrid.CommitEdit();
			this.recordGrid.CommitEdit();
			e.Handled = true;
			if (lastDragRow != null)
			{
				int newIndex = recordGrid.Items.IndexOf(((DataGridRow)sender).Item);
				int oldIndex = recordGrid.Items.IndexOf(lastDragRow.Item);
				// Scroll three rows past the target in the direction of travel, clamped to the
				// first and last item, so rows beyond the pointer come into view.
				if (oldIndex > newIndex)
				{
					recordGrid.ScrollIntoView(recordGrid.Items[Math.Max(0, newIndex - 3)]);
				}
				else if (oldIndex < newIndex)
				{
					recordGrid.ScrollIntoView(recordGrid.Items[Math.Min(recordGrid.Items.Count - 1, newIndex + 3)]);
				}
				// Restore the previous row's border before marking the new one.
				lastDragRow.BorderThickness = lastBorderThickness;
			}
			lastDragRow = (DataGridRow)sender;
			lastBorderThickness = lastDragRow.BorderThickness;
			// The border grows with the dragged count: 2 items give a 40-pixel top border, and 5
			// or more cap at 100.
			lastDragRow.BorderThickness = new Thickness(0, Math.Min(20 * selectedItems.Count, 100), 0, 0);
		}

		public void recordGrid_MouseMove(object sender, MouseEventArgs e)
		{
			Point position = e.GetPosition(recordGrid);
			// Drags only when the button is held, the pointer has moved since mouse-down, and the
			// current selection is in the copied list.
			if (e.LeftButton == MouseButtonState.Pressed && !position.Equals(startPosition) && selectedItems.Contains(recordGrid.SelectedItem))
			{
				// A press over the scrollbar area sets inScrollBar, which blocks dragging until
				// the next mouse-down clears it.
				if (position.X < recordGrid.ActualWidth - SystemParameters.VerticalScrollBarWidth
					&& position.Y < recordGrid.ActualHeight - SystemParameters.HorizontalScrollBarHeight
					&& !inScrollBar)
				{
					object oldValue = selectedItems.Count > 0 ? selectedItems.First() : null;
					if (oldValue != null)
					{
						DataGridRow row = (DataGridRow)recordGrid.ItemContainerGenerator.ContainerFromItem(oldValue);
						if (row != null)
						{
							selectedItems.ForEach(x => recordGrid.SelectedItems.Add(x));
							startingDragging?.Invoke(source);
							// DoDragDrop runs until the drag ends, so the border reset and
							// endingDragging happen after the drop.
							DragDrop.DoDragDrop(row, selectedItems, DragDropEffects.Move);
							if (lastDragRow != null)
							{
								lastDragRow.BorderThickness = lastBorderThickness;
								lastDragRow = null;
							}
							endingDragging?.Invoke(source);
						}
					}

				}
				else
				{
					inScrollBar = true;
				}
			}
		}

		DataGrid recordGrid;
		DataGridRow lastDragRow;
		Thickness lastBorderThickness;
		Point startPosition;
		bool inScrollBar = false;

		public void recordGrid_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
		{
			inScrollBar = false;
			selectedItems.Clear();
			foreach (object oldValue in recordGrid.SelectedItems)
			{
				selectedItems.Add(oldValue);
			}
			startPosition = e.GetPosition(recordGrid);
		}

		public void recordGrid_LoadingRow(object sender, DataGridRowEventArgs e)
		{
			e.Row.DragOver += record_DragOver;
		}
	}
}
