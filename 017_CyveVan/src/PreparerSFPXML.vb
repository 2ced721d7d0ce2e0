' Keeps a list of preparer logins in an encrypted XML file next to the executable. The constructor
' decrypts and parses the file, then fills the in-memory list from it; if the file is missing, the
' list starts empty. Add and remove change that list and then rewrite the whole file through
' SaveSFPPrepList, so the file matches the list after each change. Load and save use the same
' path, key and text encoding.
Option Compare Text

Public Class PreparerSFPXML
    Dim sfpFile As String
    Dim filePath As String = "SCODES.DAT"
    Public Const FileKey As String = "KEY_HERE"

    Dim xDoc As XDocument = New XDocument
    Dim DDMPrepList As List(Of SFPPreparer)
    Sub New()
        ' Trimming the trailing backslash before adding one leaves exactly one separator, e.g.
        ' exeDir "C:\App\" gives "C:\App\SCODES.DAT".
        If My.Computer.FileSystem.FileExists(ApplicationState.exeDir.TrimEnd("\") & "\" & filePath) Then
            Dim fs As New System.IO.FileStream(ApplicationState.exeDir.TrimEnd("\") & "\" & filePath, IO.FileMode.Open)

            Dim mstream As New IO.MemoryStream

            SFP.FileEncryption.DecryptMemoryStream(
                    fs, mstream, FileKey)
            fs.Close()
            sfpFile = System.Text.Encoding.Default.GetString(mstream.ToArray)

            mstream.Dispose()
            Using strreader As New IO.StringReader(sfpFile)
                xDoc = XDocument.Load(strreader)
                strreader.Dispose()
            End Using
            DDMPrepList = getDDMPreparerList()
        Else
            DDMPrepList = New List(Of SFPPreparer)
        End If


    End Sub
    Public Function getDDMPreparerList() As List(Of SFPPreparer)
        Dim preparerList = New List(Of SFPPreparer)
        Try
            ' Reads Preparer elements at any depth. If any element lacks name, login or pwd,
            ' .Value throws, the assignment never completes, and the empty list from the line
            ' above is returned.
            preparerList = (From sfpprep In xDoc.Descendants("Preparer")
                            Select New SFPPreparer(sfpprep.Attribute("name").Value,
                                                   sfpprep.Attribute("login").Value,
                                                   sfpprep.Attribute("pwd").Value)).ToList()
        Catch ex As Exception
        End Try

        Return preparerList
    End Function
    Public Function LookupSFPPreparer(ByVal prepName As String)
        Dim prep As SFPPreparer
        Try
            ' Lowering both sides makes the match case-insensitive; Find returns the first hit, or
            ' Nothing if no name matches.
            prep = DDMPrepList.Find(Function(n) n.name.ToLower() = prepName.ToLower())
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return prep
    End Function

    Public Sub RemoveSFPPreparer(ByVal pName As String)
        Dim prep As SFPPreparer = LookupSFPPreparer(pName)
        ' The file is saved even when no entry matched, which rewrites it unchanged.
        If prep IsNot Nothing Then DDMPrepList.Remove(prep)
        SaveSFPPrepList()
    End Sub
    Public Sub AddSFPPreparer(ByVal newPrep As SFPPreparer)
        Dim prep As SFPPreparer = LookupSFPPreparer(newPrep.name)
        ' This acts as an upsert keyed on name, so names stay unique; a replaced entry moves to
        ' the end of the list.
        If prep Is Nothing Then
            DDMPrepList.Add(newPrep)
        Else
            DDMPrepList.Remove(prep)
            DDMPrepList.Add(newPrep)
        End If
        SaveSFPPrepList()

    End Sub

    Public Sub SaveSFPPrepList()
        ' Writes a root element named Preparers; the loader uses Descendants, so this shape loads
        ' back.
        Dim xd = New XElement("Preparers", From sfpPrep In DDMPrepList
                                             Select New XElement("Preparer",
                                                                 New XAttribute("name", sfpPrep.name),
                                                                 New XAttribute("login", sfpPrep.login),
                                                                 New XAttribute("pwd", sfpPrep.pwd)
                                                                 )
                                             )
        SFP.FileEncryption.EncryptMemoryStream(New IO.MemoryStream(System.Text.Encoding.Default.GetBytes(xd.ToString)), ApplicationState.exeDir.TrimEnd("\") & "\" & filePath, FileKey)

    End Sub
End Class
