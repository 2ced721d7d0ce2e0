' Dialog that lists scanner source names in a combo box and remembers the chosen one in the
' current user's registry. On load, a background worker calls EZTwain.GetSourceList. When it
' finishes, and only if that call returned True, the names are read one at a time and the stored
' default is preselected. Select saves the combo text to scannerName and to the registry, then
' closes.
Imports System.Text
Imports Microsoft.Win32

Public Class SelectScanner
    Dim selectedscanner As String

    Public Property scannerName() As String
        Get
            Return selectedscanner
        End Get
        Set(ByVal value As String)
            selectedscanner = value
        End Set
    End Property

    Private Sub SelectScanner_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Only GetSourceList runs off the UI thread; the combo box is filled in
        ' RunWorkerCompleted.
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub backgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Dim sb As StringBuilder
        Dim Indx As Long = -1
        Dim DefScanner As String = ""

        sb = New StringBuilder(33)
        Try
            ' GetValue returns Nothing when the key itself is missing, which the next check turns
            ' into an empty string.
            DefScanner = CType(Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\BridaVia\Belritec DDM\Scanners", "Default Scanner", ""), String)
            If IsNothing(DefScanner) Then
                DefScanner = ""
            End If
        Catch exc As Exception
            MsgBox("DefScanner: " + exc.Message)
        End Try
        Try
            If CType(e.Result, Boolean) Then
                Do While EZTwain.GetNextSourceName(sb)
                    ' Both sides are trimmed, so padding does not stop a match. If several names
                    ' match, the last one is selected.
                    If sb.ToString.Trim = DefScanner.Trim Then
                        Indx = ScannersCMB.Items.Add(sb.ToString())
                    Else
                        ScannersCMB.Items.Add(sb.ToString())
                    End If
                Loop
                ' Indx stays -1 when no name matches, so no item is preselected.
                If (Indx <> -1) Then
                    ScannersCMB.SelectedIndex = CInt(Indx)
                End If
            End If

        Catch exc As Exception
            MsgBox("Adding: " + exc.Message)
        End Try
    End Sub

    Private Sub backgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        e.Result = EZTwain.GetSourceList()
    End Sub

    Private Sub SelectBTN_Click(sender As System.Object, e As System.EventArgs) Handles SelectBTN.Click
        Try
            ' Any exception is swallowed, and the dialog still closes.
            scannerName = ScannersCMB.Text
            Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\BridaVia\Belritec DDM\Scanners", "Default Scanner", ScannersCMB.Text)
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub

    Private Sub CancelBTN_Click(sender As System.Object, e As System.EventArgs) Handles CancelBTN.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
