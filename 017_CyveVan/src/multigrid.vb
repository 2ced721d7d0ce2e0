Public Class multigrid
    Inherits DataGridView

    Public Property AllowMultiRowDrag As Boolean = False
    '    This is just for a user selected the ability to disable the multi-select when the grid is receiving the drag.
    '    This might be useful when the grid can only recieve one row at a time. An example, of multiple 
    '    selecitn would be a listbox, when its source file(?) only recieves single rows.
    '    We want to select all the rows, then move all rows at once.

    private dragBoxFromMouseDown As Rectangle         'This is defined as a rectange, not a block of cells as in a selection block.
    'dragBoxFromMouseDown is only the area the cursor can move around the mouse down point before a drag starts.
    'It is centered on the point established in OnMouseDown and has the size of SystemInformation.DragSize.
    'Points are not cells, they are just a point on the grid, that may contain a cell.
    Private rowIndexFromMouseDown As Integer
    'This is just the first hit's index,
    'that so we know what the first row was.
    Private lastLeftMouseDownArgs As MouseEventArgs
    'This is stored for the MouseUp Event

    ' The following methods are overriden to support drag and drop of multiple rows ....
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        'Main Test for a left click with mouse.
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            rowIndexFromMouseDown = Me.HitTest(e.X, e.Y).RowIndex
            'Need to get the current row from where the mouse was clicked.
            'Store this current row in a variable. (This is just first hit's index, that so we know
            'what the first row was.)
            'if, (rowIndexFromMouseDown <> -1), then a row was hit, else nothing is.
            If rowIndexFromMouseDown <> -1 Then          'Make sure we have a row that was acutally selected.
                Dim dragSize As Size = SystemInformation.DragSize
                ' Example: with a 4x4 drag size, a click at (100,50) gives the box (98,48) to
                ' (102,52). The drag starts once the pointer leaves it.
                dragBoxFromMouseDown = New Rectangle(New Point(CInt((e.X - (dragSize.Width / 2))), CInt((e.Y - (dragSize.Height / 2)))), dragSize)
                'This is just the width and height for the drag drop operation. The mouse pointer
                'can move up to half of the drag size in any direction around the mouse down point.
                'If the pointer moves less than that, nothing moves. dragBox... defines where the
                'pointer can go before a drag happens.
                lastLeftMouseDownArgs = e
                ' Skipping the base mouse-down keeps the current multi-row selection. Otherwise
                ' the click would shrink the selection to the clicked row before the drag begins.
                If AllowMultiRowDrag = True Then
                    Return
                    'We do not want to allow simple selection here while we are dragging,
                    'So return and ignore the selecting! (Not call base.OnMouseDown(e)).
                End If
            Else
                'Otherwise, reset the Rectangle to empty.
                dragBoxFromMouseDown = Rectangle.Empty
                ' Clearing this means the following mouse move and mouse up neither start a drag
                ' nor replay the click.
                lastLeftMouseDownArgs = Nothing
            End If
        End If
        'If Not re-selected a row, return to normal mouse operation,
        '... highlighting only the cell pointed at.
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        If lastLeftMouseDownArgs IsNot Nothing Then
            If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
                If AllowMultiRowDrag = True Then
                    ' If no drag happened, the deferred mouse-down is replayed here, so a plain
                    ' click still selects the clicked row.
                    MyBase.OnMouseDown(lastLeftMouseDownArgs)
                End If
            End If
        End If
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)          'As mouse button is down, and mouse is now moving ...
        'lastLeftMouseDownArgs = Nothing until, something is selected.
        'So, Main Test - Is the mouse down after selecting something?
        If lastLeftMouseDownArgs IsNot Nothing Then
            'Inner Mouse Down Test - Is the mouse movement taking the complete box outside
            'of the mouse's down click physical area? If, Yes,
            'then initialize the DoDragDrop.
            If (e.Button And MouseButtons.Left) = MouseButtons.Left AndAlso dragBoxFromMouseDown <> Rectangle.Empty AndAlso _
   Not dragBoxFromMouseDown.Contains(e.X, e.Y) Then
                Dim currentRow As DataGridViewRow = Me.Rows(rowIndexFromMouseDown)
                currentRow.Selected = True                                              ' Make sure we stay selected
                'This is the multiple rowes drop ...
                If AllowMultiRowDrag = True Then
                    ' The drop target receives a DataGridViewSelectedRowCollection here but a
                    ' single DataGridViewRow in the other branch, so it must handle both.
                    DoDragDrop(SelectedRows, DragDropEffects.Move)
                Else
                    DoDragDrop(currentRow, DragDropEffects.Move)
                End If
            End If
        End If

        ' The base handler always runs, so the grid keeps its normal mouse-move behaviour during
        ' and after a drag.
        MyBase.OnMouseMove(e)
    End Sub
    
End Class
