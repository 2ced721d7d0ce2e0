''' <summary>
''' Holds one folder entry's name, type, size and upload date, filled from a dictionary keyed by
''' those four property names.
''' </summary>
Public Class FolderContentModel
    Public Property Name As String
    Set(value As String)
        m_Name = Value
    End Set
    Get 
        Return m_Name
    End Get
    End Property
    Private m_Name As String

    Public Property Type As String
    Set(value As String)
        m_Type = value
    End Set
    Get 
        Return m_Type
    End Get
    End Property
    Private m_Type As String

    Public Property Size As Long
    Set(value As Long)
        m_Size = value
    End Set
    Get 
        Return m_Size
    End Get
    End Property
    Private m_Size As Long


    Public Property UploadDate As DateTime
    Set(value As DateTime)
        m_UploadDate = value
    End Set
    Get 
        Return m_UploadDate 
    End Get
    End Property
    Private m_UploadDate As DateTime

    ''' <summary>
    ''' A missing key throws KeyNotFoundException, and DirectCast needs Name and Type to hold actual
    ''' strings or Nothing. Size and UploadDate go through Convert, so numeric or date strings are
    ''' accepted, and Nothing becomes 0 or DateTime.MinValue.
    ''' </summary>
    Public Sub New(dict As Dictionary(Of String, Object))
        Name = DirectCast(dict("Name"), String)
        Type = DirectCast(dict("Type"), String)
        Size = Convert.ToInt64(dict("Size"))
        UploadDate = Convert.ToDateTime(dict("UploadDate"))
    End Sub
End Class
