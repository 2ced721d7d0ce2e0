''' <summary>
''' A message box with up to three buttons and up to three radio choices. After ShowDialog,
''' DialogBoxResult names the button that closed it and DialogRadioResult the checked choice.
''' </summary>
Public Class MsgBoxCustom
    Inherits Form

    Private ReadOnly messageLabel As New Label
    Private ReadOnly iconBox As New PictureBox
    ''' <summary>
    ''' There are always three radios, hidden until SetRadio1, SetRadio2 or SetRadio3 shows one.
    ''' </summary>
    Private ReadOnly radios As RadioButton() = {New RadioButton, New RadioButton, New RadioButton}
    Private ReadOnly buttonPanel As New FlowLayoutPanel
    Private ReadOnly choicePanel As New FlowLayoutPanel

    ''' <summary>
    ''' Only Button_Click changes this, so closing through the title bar leaves Cancel.
    ''' </summary>
    Public Property DialogBoxResult As DialogBoxResult = DialogBoxResult.Cancel
    ''' <summary>
    ''' This stays RadioButton1 unless a visible radio is checked when a button is clicked.
    ''' </summary>
    Public Property DialogRadioResult As DialogRadioResult = DialogRadioResult.RadioButton1
    ''' <summary>Pixels taken off the client height after layout.</summary>
    Public Property ShrinkClientSize As Integer

    Public Sub New(ByVal text As String, ByVal caption As String, ByVal icon As MessageBoxIcon)
        Me.Text = caption
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        Padding = New Padding(10)

        ' The grid puts the icon in the top left cell, the message to its right, the choices under
        ' the message, and the buttons in row 2 across both columns.
        Dim layout As New TableLayoutPanel With {.AutoSize = True, .ColumnCount = 2, .RowCount = 3, .Dock = DockStyle.Fill}
        Select Case icon
            Case MessageBoxIcon.Warning
                iconBox.Image = SystemIcons.Warning.ToBitmap
            Case MessageBoxIcon.Error
                iconBox.Image = SystemIcons.Error.ToBitmap
            Case MessageBoxIcon.Question
                iconBox.Image = SystemIcons.Question.ToBitmap
            ' None leaves the box empty; any icon not named above gets the information icon.
            Case MessageBoxIcon.None
            Case Else
                iconBox.Image = SystemIcons.Information.ToBitmap
        End Select
        iconBox.SizeMode = PictureBoxSizeMode.AutoSize
        messageLabel.Text = text
        messageLabel.AutoSize = True
        ' A height of 0 leaves the height free, so long text wraps at 520 pixels and grows
        ' downward.
        messageLabel.MaximumSize = New Size(520, 0)
        choicePanel.FlowDirection = FlowDirection.TopDown
        choicePanel.AutoSize = True
        buttonPanel.FlowDirection = FlowDirection.RightToLeft
        buttonPanel.AutoSize = True
        buttonPanel.Dock = DockStyle.Fill
        For Each r In radios
            r.AutoSize = True
            r.Visible = False
            choicePanel.Controls.Add(r)
        Next
        layout.Controls.Add(iconBox, 0, 0)
        layout.Controls.Add(messageLabel, 1, 0)
        layout.Controls.Add(choicePanel, 1, 1)
        layout.Controls.Add(buttonPanel, 0, 2)
        layout.SetColumnSpan(buttonPanel, 2)
        Controls.Add(layout)
    End Sub

    ''' <summary>Button1 is the first caption (the accept button), Button2 and Button3 follow.</summary>
    Public Sub SetButtons(ByVal captions() As String)
        buttonPanel.Controls.Clear()
        ' Captions are added from last to first into a right-to-left panel, so they read in array
        ' order from left to right. For example, {"Yes","No"} shows Yes on the left. Tag keeps
        ' each caption's index for Button_Click.
        For i As Integer = captions.Length - 1 To 0 Step -1
            Dim b As New Button With {.Text = captions(i), .Tag = i, .AutoSize = True}
            AddHandler b.Click, AddressOf Button_Click
            buttonPanel.Controls.Add(b)
            If i = 0 Then AcceptButton = b
        Next
    End Sub

    Public Sub SetRadio1(ByVal text As String, ByVal checked As Boolean)
        SetRadio(0, text, checked)
    End Sub

    Public Sub SetRadio2(ByVal text As String, ByVal checked As Boolean)
        SetRadio(1, text, checked)
    End Sub

    Public Sub SetRadio3(ByVal text As String, ByVal checked As Boolean)
        SetRadio(2, text, checked)
    End Sub

    Private Sub SetRadio(ByVal index As Integer, ByVal text As String, ByVal checked As Boolean)
        radios(index).Text = text
        radios(index).Visible = True
        ' Radios in the same panel uncheck each other, so checking one here clears a radio checked
        ' earlier.
        radios(index).Checked = checked
    End Sub

    Public Sub SetMinSize(ByVal width As Integer, ByVal height As Integer)
        MinimumSize = New Size(width, height)
    End Sub

    Private Sub Button_Click(sender As Object, e As EventArgs)
        DialogBoxResult = CType(CInt(CType(sender, Button).Tag), DialogBoxResult)
        For i As Integer = 0 To radios.Length - 1
            ' Only one radio in the panel can be checked, so at most one index is taken.
            If radios(i).Visible AndAlso radios(i).Checked Then DialogRadioResult = CType(i, DialogRadioResult)
        Next
        ' Every button closes with OK, so callers tell the buttons apart by DialogBoxResult.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        ' This runs after auto-size layout and never goes below MinimumSize.Height. For example, a
        ' client height of 200 with a shrink of 30 and a minimum height of 150 gives 170.
        If ShrinkClientSize > 0 Then ClientSize = New Size(ClientSize.Width, Math.Max(MinimumSize.Height, ClientSize.Height - ShrinkClientSize))
    End Sub
End Class

''' <summary>A small notice that shows MessageText for timeToDisplay milliseconds, then goes.</summary>
Public Class NotifyMsg
    Inherits Form

    Private ReadOnly messageLabel As New Label With {.AutoSize = True, .Padding = New Padding(12)}

    Public Property MessageText As String
    ''' <summary>
    ''' The default display time is 2000 milliseconds.
    ''' </summary>
    Public Property timeToDisplay As Integer = 2000

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ShowInTaskbar = False
        TopMost = True
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        StartPosition = FormStartPosition.CenterScreen
        Controls.Add(messageLabel)
    End Sub

    ''' <summary>Shows the notice and returns when its time is up.</summary>
    Public Sub Display()
        messageLabel.Text = MessageText
        ' Show is not modal, and Refresh paints the label at once, before the wait starts.
        Show()
        Refresh()
        Dim watch = Stopwatch.StartNew
        ' This blocks the caller for at least timeToDisplay milliseconds while DoEvents keeps
        ' windows painting. The 20 ms sleep keeps the loop from spinning the processor.
        While watch.ElapsedMilliseconds < timeToDisplay
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        ' The notice is hidden rather than closed, so the same instance can be displayed again.
        Hide()
    End Sub
End Class
