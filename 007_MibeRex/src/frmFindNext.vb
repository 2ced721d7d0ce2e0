' Shows a modal picker that lists a preparer's unoccupied time slots five at a time and returns
' the ItemCount of the slot the user chose. ShowDialog resets the paging counters and calls
' setTimeSlots. setTimeSlots fills up to five radio buttons from the free slots, starting at the
' 1-based position in iRealStartCount, and stores each slot's ItemCount in the button's Tag. Next
' and Prev move that position by five and redraw the buttons. On OK, the checked button's Tag is
' returned cast to a DialogResult.
Imports System.Text
Public Class frmFindNext
    Dim ToolTip1 As New ToolTip
    Dim myItems As List(Of PreparerTimeSlots)
    Dim iStart As Integer
    ''' <summary>
    ''' 1-based position, counted among unoccupied slots only, of the first slot on the current
    ''' page. It is 0 before the first fill.
    ''' </summary>
    Dim iRealStartCount As Integer
    Dim iRealEndCount As Integer
    Public Overloads Function ShowDialog(ByVal items As List(Of PreparerTimeSlots), ByVal sPrepName As String) As DialogResult
        myItems = items
        Me.GroupBox1.Text = "Select A Time Slot For: " & sPrepName

        ToolTip1.SetToolTip(Me.btnNext, "Show the next 5 available time slots.")
        ToolTip1.SetToolTip(Me.btnPrev, "Show the previous 5 available time slots.")

        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ToolTipIcon = ToolTipIcon.Info
        Me.ToolTip1.UseAnimation = True

        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel

        iRealStartCount = 0
        iRealEndCount = 0
        iStart = 1

        setTimeSlots()

        ' The returned value carries the chosen slot's ItemCount rather than a button code, so
        ' callers read it as a number. Cancel or closing the form yields DialogResult.None, which
        ' has the value 0.
        If MyBase.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim iType As Integer = 0
            For Each oGroupBox As GroupBox In Me.Controls.OfType(Of GroupBox)()
                For Each oRadioButton As RadioButton In oGroupBox.Controls.OfType(Of RadioButton)()
                    If oRadioButton.Checked Then
                        iType = CInt(oRadioButton.Tag)
                        ' Exit For leaves only the inner loop, so the outer loop still visits any
                        ' remaining group boxes.
                        Exit For
                    End If
                Next
            Next
            Return CType(iType, DialogResult)
        Else
            Return DialogResult.None
        End If
    End Function
    Private Sub setTimeSlots()
        Dim iTimeSlotCounter As Integer = 1
        Dim iTimeSlotItemCount As Integer = 1
        Dim oSbDisplayText As New StringBuilder
        ' The buttons are hidden first so that a short last page shows only the slots it filled.
        ' With an empty list, the buttons keep their earlier state.
        If myItems.Count > 0 Then
            Me.rbTimeSlot1.Visible = False
            Me.rbTimeSlot2.Visible = False
            Me.rbTimeSlot3.Visible = False
            Me.rbTimeSlot4.Visible = False
            Me.rbTimeSlot5.Visible = False
            For Each t As PreparerTimeSlots In myItems
                If Not t.Occupied Then
                    ' iTimeSlotItemCount counts the free slots seen so far, starting at 1. Slots
                    ' before iRealStartCount are skipped and only counted by the Else branch.
                    If iTimeSlotItemCount >= iRealStartCount Then
                        iTimeSlotItemCount += 1
                        oSbDisplayText.Append(t.StartTime.ToShortDateString)
                        oSbDisplayText.Append(" From ")
                        oSbDisplayText.Append(t.StartTime.ToShortTimeString)
                        oSbDisplayText.Append(" To ")
                        oSbDisplayText.Append(t.Endtime.ToShortTimeString)
                        Select Case iTimeSlotCounter
                            Case 1
                                Me.rbTimeSlot1.Text = oSbDisplayText.ToString
                                Me.rbTimeSlot1.Visible = True
                                Me.rbTimeSlot1.Tag = t.ItemCount
                                ' The first shown slot is checked by default, so a page with any
                                ' slot has a selection when OK is pressed.
                                Me.rbTimeSlot1.Checked = True
                            Case 2
                                Me.rbTimeSlot2.Text = oSbDisplayText.ToString
                                Me.rbTimeSlot2.Visible = True
                                Me.rbTimeSlot2.Tag = t.ItemCount
                            Case 3
                                Me.rbTimeSlot3.Text = oSbDisplayText.ToString
                                Me.rbTimeSlot3.Visible = True
                                Me.rbTimeSlot3.Tag = t.ItemCount
                            Case 4
                                Me.rbTimeSlot4.Text = oSbDisplayText.ToString
                                Me.rbTimeSlot4.Visible = True
                                Me.rbTimeSlot4.Tag = t.ItemCount
                            Case 5
                                Me.rbTimeSlot5.Text = oSbDisplayText.ToString
                                Me.rbTimeSlot5.Visible = True
                                Me.rbTimeSlot5.Tag = t.ItemCount
                        End Select
                        iTimeSlotCounter += 1
                        oSbDisplayText.Length = 0
                        ' After five slots, the start is set to the count minus five. A page
                        ' starting at 6 ends with the count at 11, so the start stays 6. The first
                        ' fill from 0 ends at 6 and sets the start to 1. A page with fewer than
                        ' five slots leaves the start unchanged.
                        If iTimeSlotCounter >= 6 Then
                            iRealStartCount = iTimeSlotItemCount - 5
                            iRealEndCount = iTimeSlotItemCount
                            Exit For
                        End If
                    Else
                        iTimeSlotItemCount += 1
                    End If
                End If
            Next
        End If
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Setting DialogResult before Close makes the base ShowDialog return Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        ' With 12 free slots, pages start at 1, 6 and 11. From 11, the check 16 <= 12 fails, so
        ' the user is told there are no more.
        If iRealStartCount + 5 <= myItems.Where(Function(t) Not t.Occupied).Count Then
            iRealStartCount += 5
            setTimeSlots()
        Else
            MsgBox("No more time slots")
        End If
    End Sub
    Private Sub btnPrev_Click(sender As Object, e As EventArgs) Handles btnPrev.Click
        ' The first page has a start of 1, or 0 if it held fewer than five slots, so any value
        ' above 5 means an earlier page exists.
        If iRealStartCount > 5 Then
            iRealStartCount -= 5
            setTimeSlots()
        Else
            MsgBox("You are at the start of the time slot list.")
        End If
    End Sub
End Class
