' Holds one job to send, in two shapes. The five-argument constructor fills client ID, folder
' path, job type, file and tokens, which are read back through the Get properties. A second set of
' fields, from encSSN to readyToSend, round-trips through one "!"-joined string: toFilename writes
' those six fields in a fixed order and the savedFilename constructor splits them back in that
' same order, so any change to one must match the other.
Option Compare Text

Public Class GWJobToSend
    Dim delim As String = "!"
    Dim clientID As String
    Dim folderPath As String
    Dim filetoSend As String
    Dim tokens As String
    Public Sub New(ByVal cID As String, ByVal fPath As String, ByVal jType As Long, ByVal fToSend As String, ByVal sTokens As String)
        clientID = cID
        folderPath = fPath
        jobType = jType
        filetoSend = fToSend
        tokens = sTokens
    End Sub

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Expects at least six "!"-separated parts in toFilename's order. For example,
    ''' "abc!3!a@b!joe!x!True" gives jobType "3", userName "joe" and readyToSend True.
    ''' </summary>
    Sub New(savedFilename As String)
        Dim bits() As String
        bits = Split(savedFilename, delim)
        encSSN = bits(0)
        jobType = bits(1)
        emailAddress = bits(2)
        userName = bits(3)
        createdDate = bits(4)
        readyToSend = CType(bits(5), Boolean)

    End Sub

    Public Function toFilename() As String
        ' readyToSend.ToString writes "True" or "False", which the CType in the savedFilename
        ' constructor reads back.
        Return encSSN & delim & jobType.ToString & delim & emailAddress & delim & userName & delim & createdDate & delim & readyToSend.ToString
    End Function

    Public ReadOnly Property GetClientID As String

        Get
            Return clientID
        End Get
    End Property

    Public ReadOnly Property GetFolderPath As String
        Get
            Return folderPath
        End Get
    End Property

    Public ReadOnly Property GetJobType As Long
        Get
            Return jobType
        End Get

    End Property

    Public ReadOnly Property GetFileToSend As String
        Get
            Return filetoSend
        End Get
    End Property

    Public ReadOnly Property GetJobTokens As String
        Get
            Return tokens
        End Get
    End Property


    Public Property encSSN As String
    ''' <summary>
    ''' Held as text, so the Long passed to the first constructor is stored as its digits, and
    ''' GetJobType converts it back to Long.
    ''' </summary>
    Public Property jobType As String
    Public Property emailAddress As String
    Public Property userName As String
    Public Property createdDate As String
    Public Property readyToSend As Boolean
    Public Property ZipFile As String
    Public Property clientName As String
    Public Property downloadFolder As String
    ''' <summary>False when the service must keep the page order (020's "Do not re-order pages").</summary>
    Public Property PageReorder As Boolean = True

End Class
