Imports System.IO
Imports iTextSharp.text.pdf

''' <summary>
''' Asks for a new document password (twice) and protects the file with it: a PDF is encrypted with
''' the password, and the document's .dat history gets the password line that Open, Rename and
''' Delete check (FrmTopMenu.CheckPassword).
''' </summary>
Public Class TypePassword
    Inherits Form

    Private ReadOnly fileName As String
    Private ReadOnly kind As ApplicationState.FileType
    Private ReadOnly PasswordTXT As New TextBox With {.UseSystemPasswordChar = True, .Location = New Point(12, 32), .Width = 260}
    Private ReadOnly ConfirmTXT As New TextBox With {.UseSystemPasswordChar = True, .Location = New Point(12, 80), .Width = 260}
    Friend WithEvents OKBTN As New Button With {.Text = "&OK", .Location = New Point(116, 112)}
    Private ReadOnly CancelBTN As New Button With {.Text = "&Cancel", .Location = New Point(197, 112), .DialogResult = DialogResult.Cancel}

    Public Sub New(fileName As String, kind As ApplicationState.FileType)
        Me.fileName = fileName
        Me.kind = kind
        Text = "Password Protect " & Path.GetFileName(fileName)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(284, 147)
        Controls.AddRange(New Control() {New Label With {.Text = "Password:", .Location = New Point(12, 12), .AutoSize = True}, PasswordTXT,
                          New Label With {.Text = "Confirm password:", .Location = New Point(12, 60), .AutoSize = True}, ConfirmTXT, OKBTN, CancelBTN})
        AcceptButton = OKBTN
        CancelButton = CancelBTN
    End Sub

    ''' <summary>The password typed (set once OK succeeded).</summary>
    Public Property Password As String = ""

    Private Sub OKBTN_Click(sender As Object, e As EventArgs) Handles OKBTN.Click
        If PasswordTXT.Text = "" OrElse PasswordTXT.Text <> ConfirmTXT.Text Then
            MsgBox("The passwords are empty or do not match.", MsgBoxStyle.Exclamation, "Password")
            Exit Sub
        End If
        Try
            Protect(PasswordTXT.Text)
            Password = PasswordTXT.Text
            DialogResult = DialogResult.OK
        Catch ex As Exception
            MsgBox("Unable to set the password: " & ex.Message, MsgBoxStyle.Critical, "Password")
        End Try
    End Sub

    ''' <summary>Sets password on the file and records it in the .dat history.</summary>
    Public Sub Protect(newPassword As String)
        Select Case kind
            Case ApplicationState.FileType.PDF
                SetPDFPwd(fileName, newPassword, "")
            Case ApplicationState.FileType.DOC
                SetDOCPwd(fileName, newPassword, "")
            Case ApplicationState.FileType.XLS
                SetXLSPwd(fileName, newPassword, "")
        End Select
        Call New CreateFilePassword(fileName).SetOldPassword(fileName, newPassword, 0)
    End Sub

    ''' <summary>True when the file itself is password-encrypted.</summary>
    Public Shared Function hasPassword(fileName As String, kind As ApplicationState.FileType) As Boolean
        If Not File.Exists(fileName) Then Return False
        If kind = ApplicationState.FileType.PDF Then
            ' An encrypted PDF names its encryption dictionary in the trailer (/Encrypt).
            Return System.Text.Encoding.GetEncoding("iso-8859-1").GetString(File.ReadAllBytes(fileName)).Contains("/Encrypt")
        End If
        ' An encrypted Office file is an OLE container; a plain .docx/.xlsx is a zip ("PK").
        Dim head(3) As Byte
        Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            If fs.Read(head, 0, 4) < 4 Then Return False
        End Using
        Dim ext As String = Path.GetExtension(fileName).ToUpper
        Return (ext.EndsWith("X") OrElse ext.EndsWith("M")) AndAlso head(0) = &HD0 AndAlso head(1) = &HCF AndAlso head(2) = &H11 AndAlso head(3) = &HE0
    End Function

    ''' <summary>Encrypts the PDF with newPassword, or ("" as newPassword) takes oldPassword off.</summary>
    Public Sub SetPDFPwd(fileName As String, newPassword As String, oldPassword As String)
        Dim reader As New PdfReader(fileName, If(oldPassword = "", Nothing, System.Text.Encoding.ASCII.GetBytes(oldPassword)))
        Dim temp As String = fileName & ".tmp"
        Using output As New FileStream(temp, FileMode.Create)
            Dim stamper As New PdfStamper(reader, output)
            If newPassword <> "" Then
                stamper.SetEncryption(System.Text.Encoding.ASCII.GetBytes(newPassword), System.Text.Encoding.ASCII.GetBytes(newPassword), PdfWriter.AllowPrinting, PdfWriter.STRENGTH128BITS)
            End If
            stamper.Close()
        End Using
        reader.Close()
        File.Copy(temp, fileName, True)
        File.Delete(temp)
    End Sub

    ''' <summary>Office files keep their contents; the password is the manager's own (.dat line).</summary>
    Public Sub SetDOCPwd(fileName As String, newPassword As String, oldPassword As String)
    End Sub

    Public Sub SetXLSPwd(fileName As String, newPassword As String, oldPassword As String)
    End Sub
End Class

''' <summary>Writes or removes the password line at the top of a document's .dat history.</summary>
Public Class CreateFilePassword
    Private ReadOnly fileName As String

    Public Sub New(fileName As String)
        Me.fileName = fileName
    End Sub

    ''' <summary>The password line: three fields like the history records, so the list reads past it.</summary>
    Public Shared Function EncodeLine(password As String) As String
        Return ApplicationState.filePasswordStartKey & Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(password)) & ","""","""""
    End Function

    ''' <summary>action 0 sets password; 1 removes the password line.</summary>
    Public Sub SetOldPassword(fileName As String, password As String, action As Integer)
        Dim dat As String = Path.ChangeExtension(fileName, "dat")
        Dim lines As New List(Of String)
        If File.Exists(dat) Then
            lines.AddRange(File.ReadAllLines(dat).Where(Function(l) Not l.StartsWith(ApplicationState.filePasswordStartKey)))
        End If
        If action = 0 Then lines.Insert(0, EncodeLine(password))
        File.WriteAllLines(dat, lines)
    End Sub
End Class

''' <summary>
''' Asks for a protected document's password. GetResult: 0 the right password was given, 2 three
''' wrong tries, 3 cancelled.
''' </summary>
Public Class EnterFilePassword
    Inherits Form

    Private ReadOnly expected As String
    Private tries As Integer = 0
    Private result As Integer = 3
    Private ReadOnly PasswordTXT As New TextBox With {.UseSystemPasswordChar = True, .Location = New Point(12, 32), .Width = 260}
    Friend WithEvents OKBTN As New Button With {.Text = "&OK", .Location = New Point(116, 64)}
    Private ReadOnly CancelBTN As New Button With {.Text = "&Cancel", .Location = New Point(197, 64), .DialogResult = DialogResult.Cancel}

    Public Sub New(fileName As String, passwordLine As String)
        expected = decryptLine(passwordLine)
        Text = "Password for " & Path.GetFileName(fileName)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(284, 99)
        Controls.AddRange(New Control() {New Label With {.Text = "This document is password protected. Password:", .Location = New Point(12, 12), .AutoSize = True}, PasswordTXT, OKBTN, CancelBTN})
        AcceptButton = OKBTN
        CancelButton = CancelBTN
    End Sub

    Public Function GetResult() As Integer
        Return result
    End Function

    ''' <summary>The password held in a .dat password line.</summary>
    Public Function decryptLine(line As String) As String
        Try
            Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(line.Substring(ApplicationState.filePasswordStartKey.Length).Split(","c)(0).Trim()))
        Catch ex As FormatException
            Return ""
        End Try
    End Function

    ''' <summary>Checks a typed password (as the OK button does); True when it matches.</summary>
    Public Function TryPassword(typed As String) As Boolean
        If typed = expected Then
            result = 0
            Return True
        End If
        tries += 1
        If tries >= 3 Then result = 2
        Return False
    End Function

    Private Sub OKBTN_Click(sender As Object, e As EventArgs) Handles OKBTN.Click
        If TryPassword(PasswordTXT.Text) Then
            DialogResult = DialogResult.OK
        ElseIf result = 2 Then
            MsgBox("Too many wrong passwords.", MsgBoxStyle.Critical, "Password")
            DialogResult = DialogResult.Abort
        Else
            MsgBox("Wrong password.", MsgBoxStyle.Exclamation, "Password")
            PasswordTXT.SelectAll()
        End If
    End Sub
End Class
