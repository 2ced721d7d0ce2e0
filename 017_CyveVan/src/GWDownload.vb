Option Compare Text

Imports System.ComponentModel
Imports Microsoft.VisualBasic.FileIO
Imports System.Xml
Imports Ionic.Zip
Imports System.IO
Imports Microsoft.Office.Interop

''' <summary>
''' Downloads completed jobs from the DorteMex service for the list items the caller checked,
''' unpacks each returned zip into that job's folder and, when a taxpayer number can be found,
''' copies the XML or trades spreadsheet into an import folder under an encoded name. On load the
''' form copies the checked rows into its own list, takes a named mutex and starts the background
''' worker. The worker runs DownloadGWJobs, reporting plain percentages for the progress bar and 200
''' plus a row index to mark a row downloaded. readXML and readXLS find the number by matching the
''' last four digits in the client folder text, and encryptSSN turns it into the file name prefix.
''' When the worker ends the mutex is closed, and the public downloaded array holds one "job|tokens"
''' entry per successful job.
''' </summary>
Public Class GWDownload
    Private login As String
    Private pw As String
    ''' <summary>
    ''' Starts as the caller's checked items, but GWDownload_Load replaces it with this form's own
    ''' rows, so index 3 in DoWork is the folder copied from the caller's column 7.
    ''' </summary>
    Dim checkedlvi() As ListViewItem
    ''' <summary>
    ''' Starts empty (upper bound -1), so the first ReDim Preserve gives it exactly one slot.
    ''' </summary>
    Public downloaded() As String = {}
    Public Sub New(checked() As ListViewItem, ByVal username As String, ByVal password As String)

        ' This call is required by the designer.
        InitializeComponent()
        checkedlvi = checked
        login = username
        pw = password

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub DownloadGWJobs(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' One client, with the user's credentials, serves every job in this run.
        Dim gwclient As New DorteMex.PrimaryServicesClient
        gwclient.ClientCredentials.UserName.UserName = login
        gwclient.ClientCredentials.UserName.Password = pw

        Dim jobIndex As Integer = 0
        ' Each job is handled in its own Try, so a failed download shows a message and the loop
        ' moves on to the next row.
        For Each downloadjob As ListViewItem In checkedlvi
            ' Cancellation is only checked between jobs, so the current job always finishes before
            ' the worker stops.
            If BackgroundWorker1.CancellationPending Then
                e.Cancel = True
                Exit For
            End If
            Dim gwjob As New DorteMex.job()
            gwjob.id = downloadjob.SubItems(0).Text

            Dim dlr As New DorteMex.downloadResult()
            dlr.job = gwjob
            Try


                Dim dlrsp As DorteMex.downloadResultRsp
                dlrsp = gwclient.downloadResult(gwjob)
                ' A service error skips this job's files; jobIndex still advances, and the row
                ' keeps its "Initiated..." status.
                If dlrsp.error = True Then
                    MsgBox("Error code: " & dlrsp.errorCode.ToString & " Error Summary: " & dlrsp.errorSummary.ToString & " Error Detail: " & dlrsp.errorDetails.ToString)
                Else
                    Dim pathstring As String = downloadjob.SubItems(3).Text.TrimEnd("\")

                    If Not My.Computer.FileSystem.DirectoryExists(pathstring) Then
                        Dim cp As String = ""
                        Dim j As Long = 0
                        ' Splitting the path gives the pieces to rebuild step by step, e.g.
                        ' "C:\Jobs\Client" is rebuilt as "C:\" (skipped), then "C:\Jobs" and
                        ' "C:\Jobs\Client".
                        Dim pstrings() As String = pathstring.Split("\")
                        For Each ps As String In pstrings
                            cp = cp & ps & "\"
                            ' Every level below the drive is made; those that exist fail quietly.
                            If j > 0 Then
                                Try
                                    MkDir(cp.TrimEnd("\"))
                                Catch ex As Exception

                                End Try
                            End If

                            j += 1
                        Next
                        cp = ""
                    End If
                    Dim zippath As String = pathstring & "\gwreturn.zip"
                    ' The returned document bytes are the zip itself and overwrite any earlier
                    ' gwreturn.zip in the folder.
                    File.WriteAllBytes(zippath, dlrsp.completedJob.document)
                    Dim xmlpath As String = ""
                    Dim xlspath As String = ""
                    Using zip As ZipFile = ZipFile.Read(zippath)
                        For Each entry As ZipEntry In zip
                            ' Entries whose resolved path would fall outside the job folder are
                            ' not extracted and cannot set xmlpath or xlspath.
                            If Not IsInsideFolder(pathstring, entry.FileName) Then Continue For
                            entry.Extract(pathstring, ExtractExistingFileAction.OverwriteSilently)
                            ' If the zip holds several matching entries, the last one read wins.
                            If Path.GetExtension(entry.FileName).ToUpper = ".XML" Then xmlpath = entry.FileName
                            If entry.FileName.ToUpper.EndsWith("TRADESHEET.XLS") Then xlspath = entry.FileName
                            If Path.GetExtension(entry.FileName).ToUpper = ".PDF" Then
                                Dim pdfpath As String = entry.FileName
                            End If
                        Next
                    End Using
                    ' The import folder sits beside the data folder, e.g. "C:\App\DT\" becomes
                    ' "C:\App\IMPORT"; Replace changes every "\DT" in the path, matching case
                    ' exactly.
                    Dim importdir As String = ApplicationState.FrmMain.dataPath.TrimEnd("\").Replace("\DT", "\IMPORT")
                    ' An XML file takes precedence; the trades spreadsheet is only copied
                    ' alongside it, and is used alone only when no XML came back.
                    If xmlpath <> "" Then
                        Dim taxIDnum As String = readXML(pathstring.TrimEnd("\") & "\" & xmlpath, downloadjob.SubItems(1).Text)
                        If taxIDnum <> "" Then
                            Try
                                ' readXML returns the number as written, dashes included, so they
                                ' are stripped before encoding.
                                taxIDnum = taxIDnum.Replace("-", "")
                                taxIDnum = encryptSSN(taxIDnum)
                                If Not My.Computer.FileSystem.DirectoryExists(importdir) Then
                                    MkDir(importdir)
                                End If
                                ' Import files are named by the encoded number and the tax year,
                                ' e.g. "CE000000-<TAXYEAR>.xml", and FileCopy replaces an existing
                                ' file of the same name.
                                FileCopy(pathstring.TrimEnd("\") & "\" & xmlpath, importdir & "\" & taxIDnum & "-" & ApplicationState.TAXYEAR & ".xml")
                                If xlspath <> "" Then
                                    FileCopy(pathstring.TrimEnd("\") & "\" & xlspath, importdir & "\" & taxIDnum & "-" & ApplicationState.TAXYEAR & ".xls")
                                End If
                            Catch
                                Throw
                            End Try
                        End If
                    Else 'TRADES DOCUMENT USED
                        If xlspath <> "" Then 'TRADES XLS EXISTS, LETS USE THAT
                            Dim taxIDnum As String = readXLS(pathstring.TrimEnd("\") & "\" & xlspath, downloadjob.SubItems(1).Text)
                            ' "ERROR" means Excel could not open or read the workbook, and nothing
                            ' is imported. An empty or Nothing result compares equal to "" here
                            ' and leads to the prompt.
                            If taxIDnum <> "ERROR" Then
                                If taxIDnum <> "" Then
                                    taxIDnum = encryptSSN(taxIDnum)
                                Else
                                    Dim resp As String
                                    Dim isValid As Boolean = False
                                    ' The user gets up to three tries. A blank answer stops
                                    ' asking, and any answer that is not nine numeric characters
                                    ' is rejected; after three rejections resp is cleared so
                                    ' nothing is copied.
                                    For lp = 1 To 3
                                        resp = InputBox("No SSN found in trades document.  In order for the Belritec Tax Software to automatically import the trades, please enter the SSN for " & downloadjob.SubItems(1).Text & ".  If an SSN is not entered you can import the trades data by going to Import>DorteMex Trades from the Data Entry screen for this return.", "No SSN Found", "")
                                        If resp = "" Then Exit For
                                        If resp.Length = 9 And IsNumeric(resp) Then
                                            resp = encryptSSN(resp)
                                            isValid = True
                                            Exit For
                                        Else
                                            MsgBox("Invalid SSN.", MsgBoxStyle.Critical, "Invalid SSN")
                                        End If
                                    Next
                                    If isValid = False Then
                                        resp = ""
                                    End If
                                    taxIDnum = resp
                                End If
                                If taxIDnum <> "" Then
                                    Try
                                        If Not My.Computer.FileSystem.DirectoryExists(importdir) Then
                                            MkDir(importdir)
                                        End If
                                        FileCopy(pathstring.TrimEnd("\") & "\" & xlspath, importdir & "\" & taxIDnum & "-" & ApplicationState.TAXYEAR & ".xls")
                                    Catch
                                        Throw
                                    End Try
                                End If
                            End If
                        End If
                    End If
                    Try
                        ' Both the downloaded zip and a gwtosend.zip in the same folder are
                        ' removed; a missing file or a failed delete is ignored.
                        Kill(zippath)
                        Kill(zippath.Replace("gwreturn.zip", "gwtosend.zip"))
                    Catch ex As Exception

                    End Try
                    ' Values of 200 and up tell ProgressChanged which row to mark, keeping them
                    ' apart from the 0 to 100 percentages.
                    BackgroundWorker1.ReportProgress(200 + jobIndex)
                    ReDim Preserve downloaded(downloaded.GetUpperBound(0) + 1)
                    ' Each entry is the job id from column 0 and the tokens the service reports as
                    ' used, joined by "|".
                    downloaded(downloaded.GetUpperBound(0)) = downloadjob.Text & "|" & dlrsp.completedJob.tokensUsed.ToString
                End If
            Catch es As ServiceModel.ProtocolException
                MsgBox("Error downloading job (possibly because MTOM is not supported by this client yet))")
            Catch ex As Exception
                MsgBox("Error downloading job : " & ex.Message & " " & ex.StackTrace)
            End Try
            jobIndex += 1
            ' VB's "/" gives a Double that is rounded to an Integer, e.g. job 1 of 3 reports 33.
            BackgroundWorker1.ReportProgress(jobIndex * 100 / DownloadJobsLVW.Items.Count)
        Next
    End Sub
    Private Sub GWDownload_Load(sender As Object, e As EventArgs) Handles Me.Load
        For Each di As ListViewItem In checkedlvi
            Dim newlvi As New ListViewItem
            newlvi.Text = di.SubItems(0).Text
            newlvi.SubItems.Add(di.SubItems(1).Text)
            newlvi.SubItems.Add("Initiated...")
            ' Column 7 of the caller's row becomes column 3 here, which DoWork reads as the
            ' download folder.
            newlvi.SubItems.Add(di.SubItems(7).Text)
            DownloadJobsLVW.Items.Add(newlvi)
        Next
        ' Rebuilding the array from this form's rows makes DoWork's jobIndex match the row index
        ' that ProgressChanged updates.
        ReDim checkedlvi(DownloadJobsLVW.Items.Count - 1)
        Dim i As Long = 0
        For Each li As ListViewItem In DownloadJobsLVW.Items
            checkedlvi(i) = li
            i = i + 1
        Next
        ' The mutex name is the upper-cased program folder with ":" and "\" removed plus "BUSY".
        ' It is taken (initially owned) before the worker starts and closed in RunWorkerCompleted.
        ApplicationState.FrmMain.busyMutex = New Threading.Mutex(True, ApplicationState.FrmMain.exeDir.ToUpper.Replace(":", "").Replace("\", "") & "BUSY")
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub backgroundWorker1_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ' After a cancel request, no row or bar updates are made.
        If BackgroundWorker1.CancellationPending Then Return
        If e.ProgressPercentage < 101 Then
            TotalPB.Value = e.ProgressPercentage
        Else
            DownloadJobsLVW.Items.Item((e.ProgressPercentage - 200)).SubItems(2).Text = "Downloaded"
        End If
    End Sub

    Private Sub backgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' Only a normal finish fills the bar and switches the labels; a cancel or an error leaves
        ' them as they were.
        If DirectCast(e, System.ComponentModel.RunWorkerCompletedEventArgs).Cancelled = True Then
        ElseIf DirectCast(e, System.ComponentModel.RunWorkerCompletedEventArgs).Error IsNot Nothing Then
        Else
            TotalPB.Value = TotalPB.Maximum
            DownloadLBL.Text = "Download Complete"
            CancelBTN.Text = "&Close"
        End If
        ' Runs on every outcome, so the mutex taken in GWDownload_Load is always closed.
        ApplicationState.FrmMain.busyMutex.Close()
    End Sub

    Private Function readXLS(ByVal xmlFile As String, ByVal clientFolder As String) As String
        Dim appExcel As Excel.Application = Nothing
        Dim workbooks As Excel.Workbooks = Nothing
        Dim workbook As Excel.Workbook = Nothing
        Dim worksheets As Excel.Sheets = Nothing
        Dim worksheet As Excel.Worksheet = Nothing
        Try
            appExcel = New Excel.Application
            workbooks = appExcel.Workbooks
            workbook = workbooks.Open(xmlFile)
            worksheets = workbook.Worksheets
            worksheet = worksheets.Item("Trades")
            Dim cellvalue As String = ""
            Dim pos As Long = 2
            ' The folder text must contain " (" followed by at least five more characters. For
            ' "Client (1234)", " (" is at 6, 13 - 6 = 7 > 5, and lastFour is "1234". Otherwise the
            ' Try ends without a Return and the function returns Nothing.
            If clientFolder.IndexOf(" (") >= 0 AndAlso clientFolder.Length - clientFolder.IndexOf(" (") > 5 Then
                Dim lastFour As String = clientFolder.Substring(clientFolder.IndexOf(" (") + 2, 4)
                ' Column 28 is scanned downward from row 2 until a blank cell, which ends the loop
                ' with an empty value meaning no match.
                cellvalue = worksheet.Cells(pos, 28).value
                Do While cellvalue <> ""
                    cellvalue = cellvalue.Replace("-", "")
                    ' A match is returned with its dashes already removed.
                    If cellvalue.EndsWith(lastFour) And cellvalue.Length = 9 And IsNumeric(cellvalue) Then
                        Exit Do
                    End If
                    pos += 1
                    cellvalue = worksheet.Cells(pos, 28).value
                Loop

                Return cellvalue
            End If

        Catch
            Return "ERROR"
        Finally
            ' Excel is closed and quit before the COM wrappers are released, in the reverse order
            ' they were obtained.
            If workbook IsNot Nothing Then workbook.Close()
            If appExcel IsNot Nothing Then appExcel.Quit()

            If worksheet IsNot Nothing Then releaseObject(worksheet)
            If worksheets IsNot Nothing Then releaseObject(worksheets)
            If workbook IsNot Nothing Then releaseObject(workbook)
            If workbooks IsNot Nothing Then releaseObject(workbooks)
            If appExcel IsNot Nothing Then releaseObject(appExcel)
        End Try

    End Function

    Private Shared Function IsInsideFolder(ByVal baseFolder As String, ByVal entryName As String) As Boolean
        Try
            ' The trailing separator stops a sibling such as "C:\Jobs\AB" from passing as inside
            ' "C:\Jobs\A".
            Dim basePath As String = Path.GetFullPath(baseFolder).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            ' Resolving the combined path collapses "..", e.g. entry "..\B\x.xml" under
            ' "C:\Jobs\A\" becomes "C:\Jobs\B\x.xml" and is rejected. Any path error returns
            ' False.
            Dim target As String = Path.GetFullPath(Path.Combine(basePath, entryName))
            Return target.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function

    Private Sub releaseObject(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' A garbage collection follows each release, whether or not ReleaseComObject
            ' succeeded.
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Read values from XML, return value from first field with dataType = Social Security Number
    ''' </summary>
    Private Function readXML(ByVal xmlFile As String, ByVal clientFolder As String) As String
        Dim xmlDoc As New XmlDocument
        Dim cval As String = ""
        ' Uses the same folder-text rule as readXLS. When it fails, or no field matches, the
        ' result is "".
        If clientFolder.IndexOf(" (") >= 0 AndAlso clientFolder.Length - clientFolder.IndexOf(" (") > 5 Then
            Dim lastFour As String = clientFolder.Substring(clientFolder.IndexOf(" (") + 2, 4)

            xmlDoc.Load(xmlFile)
            Dim xnl As XmlNodeList = xmlDoc.SelectNodes("//field")
            For Each xd As XmlNode In xnl
                ' Option Compare Text makes this comparison case-insensitive.
                If xd.SelectSingleNode("dataType").InnerText = "Social Security Number" Then
                    Dim ssn As String = xd.SelectSingleNode("data").InnerText
                    ssn = ssn.Replace("-", "")
                    If ssn.EndsWith(lastFour) And ssn.Length = 9 And IsNumeric(ssn) Then
                        ' The number is returned as stored, dashes included; the caller strips
                        ' them.
                        cval = xd.SelectSingleNode("data").InnerText
                        Return cval
                    End If
                End If
            Next
        End If
        Return cval
    End Function
    'Encrypt taxpayer SSN using reverse of old belritec algorithm and return string
    Public Shared Function encryptSSN(ByVal ssn As String) As String
        ' Val reads the leading digits as a number. "000000001" gives 1 + 235 = 236, hex "EC",
        ' padded "000000EC", reversed "CE000000". A nine-digit value plus 235 stays below 2^32, so
        ' the hex never exceeds eight digits.
        Dim encval As Long = Val(ssn) + 235
        Dim hexVal As String = Hex(encval).PadLeft(8, "0")
        Dim cArray() As Char = hexVal.ToCharArray()
        Array.Reverse(cArray)
        Return New String(cArray)
    End Function

    Delegate Function UpdateDelegate() As Object
    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click
        ' Only sets the request; DoWork sees it at the start of the next job.
        If BackgroundWorker1.IsBusy Then BackgroundWorker1.CancelAsync()
    End Sub
    'DECRYPT TAXPAYER ID (NOT CALLED FROM THIS SCREEN, USED IN MAIN SCREEN)
    Public Shared Function decryptSSN(ByVal encSSN As String) As String
        ' Reverses encryptSSN, e.g. "CE000000" becomes "000000EC", which is 236, minus 235, giving
        ' "1". Leading zeros of the original number are not restored.
        Dim cArray() As Char = encSSN.ToCharArray()
        Array.Reverse(cArray)
        Dim hexVal As String = New String(cArray)
        Return (Val("&H" & hexVal) - 235).ToString
    End Function
End Class
