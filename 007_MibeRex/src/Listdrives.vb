''' <summary>
''' Searches every logical drive for a prior-year and a current-year folder that holds an expected
''' file, and cuts a path back to its year folder. The folder and file name fields must be set
''' before ListAllDrives, since each candidate path is the drive root concatenated with them.
''' Matches come back as ClientFileList records.
''' </summary>
Public Class ListDrives
    Public DrivePath As String
    Public DrivePathFile As String
    Public Index As Integer
    Public BelritecPrevYear As String
    Public BelritecCurrentYear As String
    Public BelritecPrevYearFile As String
    Public BelritecCurrentYearFile As String

    Public Function ListAllDrives() As List(Of ClientFileList)

        Dim AllDrives As List(Of ClientFileList) = New List(Of ClientFileList)

        Dim drives() As String

        drives = System.IO.Directory.GetLogicalDrives()

        Dim c As Integer = 0

        ' On each drive the prior-year match is added before the current-year one, and c numbers
        ' matches 0, 1, 2 across all drives in that order.
        For Each drive As String In drives
             ' Paths are plain concatenation, e.g. drive "C:\" and folder "data18" give
             ' "C:\data18", so any separator between folder and file must come from one of the two
             ' fields.
             If System.IO.Directory.Exists(drive & BelritecPrevYear) Then
                If System.IO.File.Exists(drive & BelritecPrevYear & BelritecPrevYearFile) Then
                    Dim NewDrive As New ClientFileList
                    NewDrive.DriveOnly = drive
                    NewDrive.DrivePath = drive & BelritecPrevYear
                    NewDrive.DrivePathFile = drive & BelritecPrevYear & BelritecPrevYearFile
                    NewDrive.Index = c
                    AllDrives.Add(NewDrive)
                    c = c + 1
                End If
            End If
            If System.IO.Directory.Exists(drive & BelritecCurrentYear) Then
                If System.IO.File.Exists(drive & BelritecCurrentYear & BelritecCurrentYearFile) Then
                    Dim NewDrive As New ClientFileList
                    NewDrive.DriveOnly = drive
                    NewDrive.DrivePath = drive & BelritecCurrentYear
                    NewDrive.DrivePathFile = drive & BelritecCurrentYear & BelritecCurrentYearFile
                    NewDrive.Index = c
                    AllDrives.Add(NewDrive)
                    c = c + 1
                End If
            End If
        Next

        Return AllDrives
      
    End Function

    ''' <summary>
    ''' Cuts the path back to the end of the year folder, e.g. TaxYearSet "19" and
    ''' "C:\belritec18\data" give "C:\belritec18". The path must contain one of the two names, or
    ''' IndexOf gives -1 and Substring throws.
    ''' </summary>
    Public Function GetDefaultYear(sDefaultPath As String) As String

        Dim sPathString As String = sDefaultPath

        Dim sDefaultYear As String = ""

        ' Val reads leading digits, so TaxYearSet "19" gives prior year 18; a non-numeric value
        ' gives 0 and a prior year of -1.
        Dim sPriorYear As Integer = CInt(Val(ApplicationState.TaxYearSet) - 1)
        Dim sPriorBelritec As String = "belritec" & sPriorYear.ToString
        Dim sCurrentyBelritec As String = "belritec" & ApplicationState.TaxYearSet

        ' The prior-year name is tested first, so a path containing both names is cut at the prior
        ' one.
        Dim PriorYear As Boolean = sPathString.Contains(sPriorBelritec)

        If PriorYear = True Then
            Dim indexOfSearch As Integer = sDefaultPath.IndexOf(sPriorBelritec)
            sDefaultYear = sDefaultPath.Substring(0, indexOfSearch) & sPriorBelritec
        Else
            Dim CurrentYear As Boolean = sPathString.Contains(sCurrentyBelritec)
            Dim indexOfSearch As Integer = sDefaultPath.IndexOf(sCurrentyBelritec)
            sDefaultYear = sDefaultPath.Substring(0, indexOfSearch) & sCurrentyBelritec
        End If

        Return sDefaultYear

    End Function

    ''' <summary>
    ''' One match: the drive root, the year folder path, the full file path, and its position in the
    ''' returned list.
    ''' </summary>
    Public Class ClientFileList
        Public DriveOnly As String
        Public DrivePath As String
        Public DrivePathFile As String
        Public Index As Integer
    End Class

End Class
