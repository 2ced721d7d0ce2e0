''' <summary>
''' Grid column whose cells show and edit dates with a DateTimePicker instead of free text.
''' </summary>
Public Class CalendarColumn : Inherits DataGridViewColumn

    Public Sub New()
        MyBase.New (New CalendarCell())
    End Sub

    Public Overrides Property CellTemplate() As System.Windows.Forms.DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridViewCell)
            ' Ensure that the cell used for the template is a CalendarCell.
            If value IsNot Nothing AndAlso value.GetType().IsAssignableFrom(GetType(CalendarCell)) = False Then
                Throw New InvalidCastException("Must be a CalendarCell")
            End If
            ' A null template is passed through to the base.
            MyBase.CellTemplate = value
        End Set
    End Property

End Class

''' <summary>
''' Text cell that holds a Date value and uses CalendarEditingControl as its editor.
''' </summary>
Public Class CalendarCell : Inherits DataGridViewTextBoxCell

    'Changes the format because the default datagrid calendar format includes time which is 12:00:00 AM which is confusing.
    Public Sub New()
        ' Use the short date format.
        Me.Style.Format = "MM/dd/yyyy"
    End Sub


    ''' <summary>
    ''' The grid has already created and assigned the editing control by the time this runs, so the
    ''' cast reads the shared editor, not a new one.
    ''' </summary>
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle)
        ' Set the value of the editing control to the current cell value.
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        ' Under Mono the base call makes its own text box the editor, and the editor learns its grid only afterwards: a picker goes back in, given its grid.
        If TypeOf DataGridView.EditingControl IsNot CalendarEditingControl Then GetType(DataGridView).GetProperty("EditingControlInternal", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(DataGridView, New CalendarEditingControl With {.EditingControlDataGridView = DataGridView})
        Dim ctl As CalendarEditingControl = CType(DataGridView.EditingControl, CalendarEditingControl)
        ' Use the default row value when Value property is null.
        If (Me.Value Is Nothing) Then
            ctl.Value = CDate(Me.DefaultNewRowValue)
        Else
            ctl.Value = CDate(Me.Value)
        End If
    End Sub

    Public Overrides ReadOnly Property EditType() As System.Type
        Get ' Return the type of the editing control that CalendarCell uses.
            Return GetType(CalendarEditingControl)
        End Get
    End Property

    Public Overrides ReadOnly Property ValueType() As System.Type
        Get ' Return the type of the value that CalendarCell contains.
            Return GetType(Date)
        End Get
    End Property

    ''' <summary>
    ''' Includes the time of day, which the MM/dd/yyyy display hides.
    ''' </summary>
    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get ' Use the current date and time as the default value.
            Return DateTime.Now
        End Get
    End Property
End Class

''' <summary>
''' Editor the grid hosts for CalendarCell. One instance is reused across cells, so all state here
''' is reset by the grid on each edit.
''' </summary>
Friend Class CalendarEditingControl : Inherits DateTimePicker : Implements IDataGridViewEditingControl

    Dim dataGridViewControl As DataGridView
    Dim valueIsChanged As Boolean = False
    Dim rowIndexNum As Integer

    Public Sub New()
        Me.Format = DateTimePickerFormat.Short
    End Sub

    Public Property EditingControlFormattedValue() As Object Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            ' Uses the culture's short date, which can differ from the cell's fixed MM/dd/yyyy
            ' display format.
            Return Me.Value.ToShortDateString()
        End Get
        Set(ByVal value As Object)
            ' Unparseable input falls back to now, so the picker never holds an invalid value.
            Try
                ' This will throw an exception of the string is 
                ' null, empty, or not in the format of a date.
                Me.Value = DateTime.Parse(CStr(value))
            Catch
                ' In the case of an exception, just use the default
                ' value so we're not left with a null value.
                Me.Value = DateTime.Now
            End Try
        End Set
    End Property

    Public Function GetEditingControlFormattedValue(ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object Implements System.Windows.Forms.IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Me.Value.ToShortDateString
    End Function

    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle) Implements System.Windows.Forms.IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.Font = dataGridViewCellStyle.Font
        Me.CalendarForeColor = dataGridViewCellStyle.ForeColor
        Me.CalendarMonthBackground = dataGridViewCellStyle.BackColor
    End Sub

    Public Property EditingControlRowIndex() As Integer Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return rowIndexNum
        End Get
        Set(ByVal value As Integer)
            rowIndexNum = value
        End Set
    End Property

    ''' <summary>
    ''' Arrow, Home, End and page keys always stay with the picker for changing date parts. Other
    ''' keys go to the grid when it asks for them.
    ''' </summary>
    Public Function EditingControlWantsInputKey(ByVal key As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlWantsInputKey
        ' Let the DateTimePicker handle the keys listed.
        Select Case key And Keys.KeyCode
            Case Keys.Left, Keys.Up, Keys.Down, Keys.Right, Keys.Home, Keys.End, Keys.PageDown, Keys.PageUp
                Return True
            Case Else
                Return Not dataGridViewWantsInputKey
        End Select
    End Function

    ''' <summary>
    ''' The selectAll flag is ignored.
    ''' </summary>
    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements System.Windows.Forms.IDataGridViewEditingControl.PrepareEditingControlForEdit
        ' No preparation needs to be done.
    End Sub

    ''' <summary>
    ''' The picker keeps its size whatever date it shows, so the grid need not re-lay it out.
    ''' </summary>
    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property

    Public Property EditingControlDataGridView() As System.Windows.Forms.DataGridView Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return dataGridViewControl
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridView)
            dataGridViewControl = value
        End Set
    End Property

    Public Property EditingControlValueChanged() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return valueIsChanged
        End Get
        Set(ByVal value As Boolean)
            valueIsChanged = value
        End Set
    End Property

    Public ReadOnly Property EditingPanelCursor() As System.Windows.Forms.Cursor Implements System.Windows.Forms.IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property

    ''' <summary>
    ''' Without the dirty notice the grid would not treat the cell as edited and could drop the new
    ''' date when focus leaves.
    ''' </summary>
    Protected Overrides Sub OnValueChanged(ByVal eventargs As EventArgs)
        ' Notify the DataGridView that the contents of the cell have changed.
        valueIsChanged = True
        Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)
        MyBase.OnValueChanged(eventargs)
    End Sub

End Class
