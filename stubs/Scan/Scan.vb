' Stand-in for the TWAIN scanner and its scan dialog (a device that can't be had here), compiled into
' 017 (CyveVan) and 020 (DorteMex). It writes blank PDF pages, two a sheet when scanning both sides.
Imports System.IO
Imports System.Text

''' <summary>
''' Stand-in for the TWAIN scanner dialog (a device: no scanner here). It "scans" one blank page
''' per sheet into a new PDF in the chosen folder, under the name the user types (sScanFileName is
''' its file name, which the callers join to the folder), as the scanner driver would hand the pages over.
''' </summary>
Public Class Scan
    Inherits Form

    ''' <summary>The name of the PDF written by the last scan ("" when none).</summary>
    Public sScanFileName As String = ""
    Private ReadOnly folder As String
    Private ReadOnly NameTXT As New TextBox With {.Location = New Point(12, 32), .Width = 260, .Text = "Scan"}
    Private ReadOnly PagesNUD As New NumericUpDown With {.Location = New Point(12, 78), .Minimum = 1, .Maximum = 50, .Value = 1}
    Friend WithEvents ScanBTN As New Button With {.Text = "&Scan", .Location = New Point(116, 110)}
    Private ReadOnly CancelBTN As New Button With {.Text = "&Cancel", .Location = New Point(197, 110), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Me.New(0, "")
    End Sub

    ''' <param name="scanType">0 flatbed, 1 document feeder (or the .dat action of a rescan).</param>
    ''' <param name="target">The folder, or a document whose folder is used.</param>
    Public Sub New(scanType As Long, target As String)
        folder = If(File.Exists(target), Path.GetDirectoryName(target), target)
        Text = If(scanType = 1, "Scan - Document Feeder", "Scan - Scanner Bed")
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(284, 145)
        Controls.AddRange(New Control() {New Label With {.Text = "Document name:", .Location = New Point(12, 12), .AutoSize = True}, NameTXT,
                          New Label With {.Text = "Pages:", .Location = New Point(12, 60), .AutoSize = True}, PagesNUD, ScanBTN, CancelBTN})
        AcceptButton = ScanBTN
        CancelButton = CancelBTN
    End Sub

    Private Sub ScanBTN_Click(sender As Object, e As EventArgs) Handles ScanBTN.Click
        Dim name As String = NameTXT.Text.Trim()
        If name = "" OrElse name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then
            MsgBox("Please enter a valid document name.", MsgBoxStyle.Exclamation, "Scan")
            Exit Sub
        End If
        If Not name.ToUpper.EndsWith(".PDF") Then name &= ".pdf"
        Dim target As String = Path.Combine(folder, name)
        If File.Exists(target) Then
            MsgBox(name & " already exists.", MsgBoxStyle.Exclamation, "Scan")
            Exit Sub
        End If
#If CYVEVAN Then
        ' Both sides as chosen in 017's Setup > Options (its DMSSetup.INI); 020 opens no scan dialog.
        Dim duplex As Boolean = IniFile.Read(ApplicationState.DMSSetup, "CyveVan", "Duplex", "0") <> "0"
#Else
        Dim duplex As Boolean = False
#End If
        If StartScan(CInt(PagesNUD.Value), target, duplex) = 0 Then
            DialogResult = DialogResult.OK
        End If
    End Sub

    ''' <summary>Scans pages sheets into the PDF target; 0 when done, -1 on failure.</summary>
    Public Function StartScan(pages As Integer, target As String, duplex As Boolean) As Long
        Try
            Dim sides As Integer = Math.Max(1, pages) * If(duplex, 2, 1)
            File.WriteAllBytes(target, BlankPdf(sides))
            sScanFileName = Path.GetFileName(target)
            Return 0
        Catch ex As Exception
            MsgBox("The scan could not be saved: " & ex.Message, MsgBoxStyle.Critical, "Scan")
            Return -1
        End Try
    End Function

    ''' <summary>A PDF of pageCount blank letter-size pages.</summary>
    Public Shared Function BlankPdf(pageCount As Integer) As Byte()
        Dim objects As New List(Of String)
        Dim kids As New StringBuilder
        For i As Integer = 0 To pageCount - 1
            kids.Append((3 + i).ToString() & " 0 R ")
        Next
        objects.Add("<< /Type /Catalog /Pages 2 0 R >>")
        objects.Add("<< /Type /Pages /Kids [" & kids.ToString().Trim() & "] /Count " & pageCount & " >>")
        For i As Integer = 0 To pageCount - 1
            objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] >>")
        Next
        Dim sb As New StringBuilder("%PDF-1.4" & vbLf)
        Dim offsets As New List(Of Integer)
        For i As Integer = 0 To objects.Count - 1
            offsets.Add(sb.Length)
            sb.Append((i + 1).ToString() & " 0 obj" & vbLf & objects(i) & vbLf & "endobj" & vbLf)
        Next
        Dim xref As Integer = sb.Length
        sb.Append("xref" & vbLf & "0 " & (objects.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
        For Each o As Integer In offsets
            sb.Append(o.ToString("0000000000") & " 00000 n " & vbLf)
        Next
        sb.Append("trailer" & vbLf & "<< /Size " & (objects.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
        Return Encoding.ASCII.GetBytes(sb.ToString())
    End Function
End Class
