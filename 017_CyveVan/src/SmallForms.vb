Imports System.IO
Imports System.Runtime.CompilerServices

''' <summary>"Loading..." window shown while the client tree is read from the name index.</summary>
Public Class LoadingWindow
    Inherits Form

    Public Sub New()
        Text = "Contoso Documents"
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(260, 60)
        ' No close logic of its own: whoever shows it must close it once the tree is loaded.
        ShowInTaskbar = False
        Controls.Add(New Label With {.Text = "Loading clients, please wait...", .AutoSize = True, .Location = New Point(20, 22)})
    End Sub
End Class

''' <summary>A short message that shows for timeToDisplay milliseconds and closes by itself.</summary>
Public Class NotifyMsg
    Implements IDisposable

    Public Property MessageText As String = ""
    ''' <summary>
    ''' Milliseconds; Display raises values below 1 to 1, because a Timer interval must be positive.
    ''' </summary>
    Public Property timeToDisplay As Integer = 2000
    Private window As Form

    Public Sub Display()
        ' Each Display builds a new window; the field keeps only the latest one.
        window = New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.CenterScreen, .ShowInTaskbar = False,
                                .TopMost = True, .BackColor = SystemColors.ControlDarkDark, .ClientSize = New Size(420, 60)}
        window.Controls.Add(New Label With {.Text = MessageText, .Dock = DockStyle.Fill, .ForeColor = SystemColors.ControlLightLight,
                                            .TextAlign = ContentAlignment.MiddleCenter, .Font = New Font("Helvetica", 12)})
        ' A Windows Forms timer, so Tick runs on the thread that called Display and owns its
        ' message loop.
        Dim timer As New Timer With {.Interval = Math.Max(1, timeToDisplay)}
        ' The handler captures this local, so it closes the window this call made even if a later
        ' Display replaces the field.
        Dim shown As Form = window
        AddHandler timer.Tick, Sub()
                                   ' Stopped first so the handler runs only once.
                                   timer.Stop()
                                   shown.Close()
                               End Sub
        ' Show, not ShowDialog, so Display returns at once and the caller carries on while the
        ' message stays up.
        window.Show()
        timer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only drops the reference; a window already shown still closes when its timer ticks.
        window = Nothing
    End Sub
End Class

Public Module StringExtensions
    ''' <summary>True for a plain address such as name@example.com.</summary>
    <Extension>
    Public Function IsValidEmail(s As String) As Boolean
        ' Null, empty and whitespace-only strings are never valid.
        If String.IsNullOrWhiteSpace(s) Then Return False
        Return System.Text.RegularExpressions.Regex.IsMatch(s.Trim(), "^[^@\s]+@[^@\s]+\.[^@\s]+$")
    End Function
End Module

''' <summary>Reads and writes keys of a Windows-style INI file ([section] key=value).</summary>
Public Class IniFile
    Public Shared Function Read(file As String, section As String, key As String, Optional defaultValue As String = "") As String
        ' A missing file gives the default rather than an error.
        If Not IO.File.Exists(file) Then Return defaultValue
        ' Empty until the first header, so keys above any header are found only when section is
        ' "".
        Dim current As String = ""
        For Each line As String In IO.File.ReadAllLines(file)
            Dim t As String = line.Trim()
            If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                ' Only the brackets are stripped; "[ X ]" gives " X ", which does not match "X".
                current = t.Substring(1, t.Length - 2)
            ElseIf current.Equals(section, StringComparison.OrdinalIgnoreCase) AndAlso t.Contains("=") AndAlso
                   t.Substring(0, t.IndexOf("=")).Trim().Equals(key, StringComparison.OrdinalIgnoreCase) Then
                ' First match wins, compared case-insensitively; the value is everything after the
                ' first "=", trimmed, so "a = b=c" gives "b=c". A key with an empty value returns
                ' "", not the default.
                Return t.Substring(t.IndexOf("=") + 1).Trim()
            End If
        Next
        Return defaultValue
    End Function

    Public Shared Sub Write(file As String, section As String, key As String, value As String)
        ' With no file the list starts empty, and the section and key are then created.
        Dim lines As New List(Of String)(If(IO.File.Exists(file), IO.File.ReadAllLines(file), New String() {}))
        Dim current As String = ""
        ' Index just after the last non-blank line of the section (or after its header), where a
        ' new key goes; -1 means the section was not found.
        Dim sectionEnd As Integer = -1
        For i As Integer = 0 To lines.Count - 1
            Dim t As String = lines(i).Trim()
            If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                current = t.Substring(1, t.Length - 2)
                If current.Equals(section, StringComparison.OrdinalIgnoreCase) Then sectionEnd = i + 1
            ElseIf current.Equals(section, StringComparison.OrdinalIgnoreCase) Then
                If t.Contains("=") AndAlso t.Substring(0, t.IndexOf("=")).Trim().Equals(key, StringComparison.OrdinalIgnoreCase) Then
                    ' The whole line is replaced, so original spacing and key casing give way to
                    ' the caller's.
                    lines(i) = key & "=" & value
                    IO.File.WriteAllLines(file, lines)
                    Exit Sub
                End If
                ' Blank lines don't move sectionEnd: for "[A]", "x=1", "", "[B]" a new key for A
                ' is inserted at 2, before the blank line that separates the sections.
                If t <> "" Then sectionEnd = i + 1
            End If
        Next
        ' Section not found: its header is appended at the end of the file and the key follows it.
        If sectionEnd < 0 Then
            lines.Add("[" & section & "]")
            sectionEnd = lines.Count
        End If
        lines.Insert(sectionEnd, key & "=" & value)
        IO.File.WriteAllLines(file, lines)
    End Sub
End Class

''' <summary>
''' Setup > Options: the DorteMex account number and password (PatchManager.INI beside the program)
''' and the scanner's duplex setting (the manager's INI file).
''' </summary>
Public Class SetupOptions
    Inherits Form

    ''' <summary>The cabinet whose options are shown.</summary>
    Public Property WhichDDM As ApplicationState.WhichDDM
    Private ReadOnly AcctTXT As New TextBox With {.Location = New Point(140, 12), .Width = 160}
    Private ReadOnly PwdTXT As New TextBox With {.Location = New Point(140, 42), .Width = 160, .UseSystemPasswordChar = True}
    Private ReadOnly DuplexCHK As New CheckBox With {.Text = "Scan both sides (duplex)", .Location = New Point(12, 74), .AutoSize = True}
    ''' <summary>
    ''' No DialogResult here: OKBTN_Click sets it after the three writes, so the dialog closes only
    ''' once they are done.
    ''' </summary>
    Friend WithEvents OKBTN As New Button With {.Text = "&OK", .Location = New Point(144, 108)}
    Private ReadOnly CancelBTN As New Button With {.Text = "&Cancel", .Location = New Point(225, 108), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Setup Options"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(312, 143)
        Controls.AddRange(New Control() {New Label With {.Text = "DorteMex account:", .Location = New Point(12, 15), .AutoSize = True}, AcctTXT,
                          New Label With {.Text = "DorteMex password:", .Location = New Point(12, 45), .AutoSize = True}, PwdTXT, DuplexCHK, OKBTN, CancelBTN})
        AcceptButton = OKBTN
        CancelButton = CancelBTN
    End Sub

    Private ReadOnly Property PatchManagerIni As String
        Get
            ' A trailing backslash is trimmed first, so exeDir with or without one gives a single
            ' separator.
            Return ApplicationState.exeDir.TrimEnd("\"c) & "\PatchManager.INI"
        End Get
    End Property

    Private Sub SetupOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AcctTXT.Text = IniFile.Read(PatchManagerIni, "PatchManager", "ACCT")
        ' A stored value that is not valid Base64 shows as an empty box.
        PwdTXT.Text = UnencryptPW(IniFile.Read(PatchManagerIni, "PatchManager", "PWD"))
        ' Any value other than "0" counts as checked; a missing key falls back to "0" and leaves
        ' it unchecked.
        DuplexCHK.Checked = IniFile.Read(ApplicationState.DMSSetup, "CyveVan", "Duplex", "0") <> "0"
    End Sub

    Private Sub OKBTN_Click(sender As Object, e As EventArgs) Handles OKBTN.Click
        ' The account is trimmed, the password is not, so spaces in it are kept.
        IniFile.Write(PatchManagerIni, "PatchManager", "ACCT", AcctTXT.Text.Trim())
        IniFile.Write(PatchManagerIni, "PatchManager", "PWD", EncryptPW(PwdTXT.Text))
        IniFile.Write(ApplicationState.DMSSetup, "CyveVan", "Duplex", If(DuplexCHK.Checked, "1", "0"))
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>The stored form of a password in PatchManager.INI.</summary>
    Public Function EncryptPW(pw As String) As String
        ' An empty password is stored as an empty value.
        If pw = "" Then Return ""
        Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(pw))
    End Function

    Public Function UnencryptPW(stored As String) As String
        If stored = "" Then Return ""
        Try
            Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(stored))
        Catch ex As FormatException
            ' Text that is not valid Base64 reads back as an empty password.
            Return ""
        End Try
    End Function
End Class

''' <summary>
''' Backs a cabinet folder up: its files and subfolders are copied into the chosen backup folder
''' (by default the cabinet's BACKUP folder). A file already there is overwritten only when the
''' user says so (BackupOverwrite: Yes, Yes to all, No, No to all).
''' </summary>
Public Class Backup
    Inherits Form

    Private ReadOnly nodePath As String
    Private ReadOnly TargetTXT As New TextBox With {.Location = New Point(12, 52), .Width = 330}
    Friend WithEvents BrowseBTN As New Button With {.Text = "...", .Location = New Point(348, 50), .Width = 30}
    Friend WithEvents OKBTN As New Button With {.Text = "&Backup", .Location = New Point(222, 84)}
    Friend WithEvents CancelBTN As New Button With {.Text = "&Close", .Location = New Point(303, 84), .DialogResult = DialogResult.Cancel}
    Private ReadOnly StatusLBL As New Label With {.Location = New Point(12, 88), .AutoSize = True}

    ''' <summary>Asks whether an existing file is overwritten; the dialog by default.</summary>
    Public Property AskOverwrite As Func(Of String, BackupOverwrite.OverwriteResult) =
        Function(f)
            Using dlg As New BackupOverwrite(f)
                dlg.ShowDialog()
                Return dlg.result
            End Using
        End Function

    ''' <param name="nodePath">The tree path of the folder (below the data path).</param>
    Public Sub New(nodePath As String)
        Me.nodePath = nodePath
        Text = "Backup " & nodePath
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(390, 119)
        Controls.AddRange(New Control() {New Label With {.Text = "Back up " & nodePath & " to the folder:", .Location = New Point(12, 30), .AutoSize = True}, TargetTXT, BrowseBTN, OKBTN, CancelBTN, StatusLBL})
        CancelButton = CancelBTN
        ' The default target is dataPath\BACKUP, with one separator whatever dataPath ends with.
        TargetTXT.Text = ApplicationState.FrmMain.dataPath.TrimEnd("\"c) & "\BACKUP"
    End Sub

    ''' <summary>The folder being backed up.</summary>
    Public ReadOnly Property SourceFolder As String
        Get
            Dim tree As DDMTree = ApplicationState.FrmTreeView.DdmTree1
            ' When the selected node is this folder, the tree's own path mapping is used;
            ' otherwise the path is dataPath\nodePath.
            If tree.SelectedNode IsNot Nothing AndAlso tree.SelectedNode.FullPath = nodePath Then Return tree.getPathFromNode(tree.SelectedNode)
            Return ApplicationState.FrmMain.dataPath.TrimEnd("\"c) & "\" & nodePath
        End Get
    End Property

    ''' <summary>The window is shown modeless (beside the manager), so Close closes it itself.</summary>
    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click
        Close()
    End Sub

    Private Sub BrowseBTN_Click(sender As Object, e As EventArgs) Handles BrowseBTN.Click
        Using dlg As New FolderBrowserDialog With {.SelectedPath = TargetTXT.Text}
            ' A cancelled browse leaves the target unchanged.
            If dlg.ShowDialog(Me) = DialogResult.OK Then TargetTXT.Text = dlg.SelectedPath
        End Using
    End Sub

    ''' <summary>Copies SourceFolder into target\(the tree folder's name, e.g. the client); returns the number of files written.</summary>
    Public Function RunBackup(target As String) As Integer
        ' Trailing separators are trimmed so Substring(source.Length) later removes exactly the
        ' source prefix.
        Dim source As String = SourceFolder.TrimEnd("\"c, "/"c)
        ' Stays Nothing until YesToAll or NoToAll is given; after that it answers every later
        ' conflict without asking.
        Dim answerAll As BackupOverwrite.OverwriteResult? = Nothing
        Dim count As Integer = 0
        ' The copy goes into a folder named after the last segment of nodePath: "A\B" with target
        ' "D:\Bk" gives "D:\Bk\B". A nodePath with no segments makes Last throw.
        Dim dest As String = Path.Combine(target, nodePath.Split({"\"c}, StringSplitOptions.RemoveEmptyEntries).Last())
        ' Only files drive the copy, so empty subfolders are not recreated.
        For Each f As String In Directory.GetFiles(source, "*", SearchOption.AllDirectories)
            ' Keeps the path below the source: source\X\y.pdf goes to dest\X\y.pdf.
            Dim t As String = Path.Combine(dest, f.Substring(source.Length).TrimStart("\"c, "/"c))
            Directory.CreateDirectory(Path.GetDirectoryName(t))
            If File.Exists(t) Then
                ' Asks only while no "to all" answer has been given.
                Dim answer As BackupOverwrite.OverwriteResult = If(answerAll, AskOverwrite(t))
                If answer = BackupOverwrite.OverwriteResult.YesToAll OrElse answer = BackupOverwrite.OverwriteResult.NoToAll Then answerAll = answer
                ' No and NoToAll skip the file; Yes and YesToAll fall through to the copy.
                If answer = BackupOverwrite.OverwriteResult.No OrElse answer = BackupOverwrite.OverwriteResult.NoToAll Then Continue For
            End If
            ' Overwrite is True because an existing file only reaches this point once the user has
            ' approved it.
            File.Copy(f, t, True)
            ' Skipped files are not counted.
            count += 1
        Next
        Return count
    End Function

    Private Sub OKBTN_Click(sender As Object, e As EventArgs) Handles OKBTN.Click
        Try
            Cursor = Cursors.WaitCursor
            ' An exception from any file ends the backup; files already copied stay, and no count
            ' is shown.
            Dim n As Integer = RunBackup(TargetTXT.Text)
            StatusLBL.Text = n & " files backed up."
        Catch ex As Exception
            MsgBox("Backup failed: " & ex.Message, MsgBoxStyle.Critical, "Backup")
        Finally
            ' Restores the cursor after both success and failure.
            Cursor = Cursors.Default
        End Try
    End Sub
End Class
