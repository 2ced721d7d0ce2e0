''' <summary>Sort direction for the list views' column sorters (GWLVWSort).</summary>
Public Module ListViewExtensions
    Public Enum SortOrder
        None = 0
        Ascending = 1
        Descending = 2
    End Enum
End Module

''' <summary>The kinds of documents a password check knows.</summary>
Public Enum FileType
    PDF
    DOC
    XLS
End Enum

''' <summary>Tells whether a document is password-protected (the service takes unprotected PDFs only).</summary>
Public Class TypePassword
    ''' <summary>True when the file itself is password-encrypted.</summary>
    Public Shared Function hasPassword(fileName As String, kind As FileType) As Boolean
        If Not File.Exists(fileName) Then Return False
        ' An encrypted PDF names its encryption dictionary in the trailer (/Encrypt).
        Return System.Text.Encoding.GetEncoding("iso-8859-1").GetString(File.ReadAllBytes(fileName)).Contains("/Encrypt")
    End Function
End Class

''' <summary>How to prepare a client's documents for a DorteMex job.</summary>
Public Class GWInstructions
    Inherits Form

    Public Sub New()
        Text = "DorteMex Instructions"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(420, 200)
        Controls.Add(New Label With {.Dock = DockStyle.Fill, .Padding = New Padding(12),
            .Text = "1. Pick the client." & vbCrLf & "2. Add the client's source documents (unprotected PDFs, up to 10) or scan them." & vbCrLf &
                    "3. Pick the job type and the e-mail address to notify." & vbCrLf & "4. Save the job, or mark it Ready and submit it." & vbCrLf &
                    "5. On the Status tab, download finished jobs into the client's DorteMex folder."})
    End Sub
End Class
