Imports Ionic.Zip
Imports ObroLin
Imports System.IO

Public Class GWDownload
    ''' <summary>
    ''' Delegate type for a UI callback that returns a value; none of the code here calls or invokes
    ''' it.
    ''' </summary>
    Public Delegate Function UpdateDelegate() As Object
    ''' <summary>
    ''' Service credentials from the constructor, applied to the client for every download in the
    ''' background worker.
    ''' </summary>
    Dim login, pw As String
    ''' <summary>
    ''' Holds the caller's checked rows until the Load event swaps it for this form's own rows, so
    ''' the worker reads this form's column layout.
    ''' </summary>
    Dim checkedlvi() As ListViewItem

    ''' <summary>
    ''' Matches setTargetDIR so the worker can marshal that call onto the UI thread through
    ''' Me.Invoke.
    ''' </summary>
    Public Delegate Function getPathDel(ByVal encSSN As String) As String
    ''' <summary>
    ''' Grows by one entry per successful job, each in the form "itemText|credits". It starts empty,
    ''' so GetUpperBound(0) is -1 before the first job.
    ''' </summary>
    Public downloaded() As String = {}
    Private Declare Ansi Function EDMMGR Lib "..\FT\EDMMGR.DLL" (ByVal idNum As String) As String
    ''' <summary>
    ''' Written by setTargetDIR on the UI thread and read straight after by the worker. The worker
    ''' clears it after each job so the next job cannot reuse the old folder.
    ''' </summary>
    Private gTargetdir As String
    Public Sub New(ByVal checked As ListViewItem(), ByVal username As String, ByVal password As String)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        checkedlvi = checked
        login = username
        pw = password
    End Sub

    ''' <summary>
    ''' Looks up the client folder for an encoded client id and stores it in gTargetdir rather than
    ''' returning it; callers read the field afterwards.
    ''' </summary>
    Public Function setTargetDIR(ByVal encSSN As String) As String
        gTargetdir = DortemexStatus.getPathFromSSN(encSSN)
    End Function

    ''' <summary>
    ''' Runs on the worker thread and processes the rows one at a time: it fetches the result,
    ''' unpacks the zip into the client folder, copies trade files into the import folder, records
    ''' credits and reports progress. A failed job shows a message and the loop moves on to the next
    ''' row.
    ''' </summary>
    Private Sub DownloadGWJobs(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork


        Dim Client As New DorteMex.PrimaryServicesClient
        Client.ClientCredentials.UserName.UserName = login
        Client.ClientCredentials.UserName.Password = pw
        Dim ctr As Integer = 0

        ' Cancellation is only checked here, so a job already in progress always finishes first.
        For Each lvi As ListViewItem In checkedlvi
            If BackgroundWorker1.CancellationPending Then
                e.Cancel = True
                Exit For
            End If
            Dim djob As New DorteMex.job
            djob.id = lvi.SubItems(0).Text
            Dim dresult As New DorteMex.downloadResult
            dresult.job = djob
            Try
                Dim dresultrsp As DorteMex.downloadResultRsp = Client.downloadResult(djob)
                If dresultrsp.error = True Then
                    MsgBox("Error code: " & dresultrsp.errorCode.ToString & " Error Summary: " & dresultrsp.errorSummary.ToString & " Error Detail: " & dresultrsp.errorDetails.ToString)
                    ' Marks the run as failed for RunWorkerCompleted. No later successful job
                    ' clears this value.
                    e.Result = -1
                Else
                    'get the client id which should be the ssn
                    Dim cid As String = dresultrsp.completedJob.clientId
                    ' InStr is 1-based, so the substring keeps the first word plus its trailing
                    ' space, which Trim then removes. For example, "ABC DEF" gives InStr 4, then
                    ' "ABC ", then "ABC".
                    If InStr(cid, " ") > 0 Then cid = cid.Substring(0, InStr(cid, " "))
                    cid = cid.Trim()

                    ' Invoke blocks until setTargetDIR has run on the UI thread, so gTargetdir is
                    ' ready on the next line.
                    Me.Invoke(New getPathDel(AddressOf setTargetDIR), cid)
                    If gTargetdir <> "" Then gTargetdir = gTargetdir.TrimEnd("\") & "\DorteMex"
                    Dim target_path As String = gTargetdir
                    gTargetdir = ""
                    ' If no folder is found for the client id, the path column that Load copied
                    ' into sub-item 3 is used instead.
                    If target_path = "" Then target_path = lvi.SubItems(3).Text.TrimEnd("\")
                    If Not My.Computer.FileSystem.DirectoryExists(target_path) Then
                        Dim tdlen As Long = 0
                        Dim tdir As String = ""
                        ' Builds the path one part at a time and only creates levels after the
                        ' first four, which must already exist. For "C:\a\b\c\d\e", only
                        ' "C:\a\b\c\d" and "C:\a\b\c\d\e" are created. Errors such as an existing
                        ' folder are ignored.
                        For Each tdirpart As String In target_path.Split("\")
                            tdir = tdir & tdirpart & "\"
                            If tdlen > 3 Then
                                Try
                                    MkDir(tdir.TrimEnd("\"))
                                Catch ex As Exception

                                End Try
                            End If
                            tdlen += 1
                        Next
                        tdir = ""
                    End If
                    Dim zpath As String = target_path & "\gwreturn.zip"
                    Dim tsXLS As String = ""
                    Dim tsXML As String = ""
                    Dim tsPDF As String = ""
                    Dim diagXLS As String = ""
                    IO.File.WriteAllBytes(zpath, dresultrsp.completedJob.document)
                    Using zip As ZipFile = ZipFile.Read(zpath)
                        ' Both the base and each entry are resolved to full paths. Any entry that
                        ' would land outside target_path (for example a name containing "..\") is
                        ' skipped rather than extracted.
                        Dim extractBase As String = IO.Path.GetFullPath(target_path.Replace("\"c, IO.Path.DirectorySeparatorChar)).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
                        For Each e_ As ZipEntry In zip
                            Dim entryFull As String = IO.Path.GetFullPath(IO.Path.Combine(target_path, e_.FileName).Replace("\"c, IO.Path.DirectorySeparatorChar))
                            If Not entryFull.StartsWith(extractBase, StringComparison.OrdinalIgnoreCase) Then Continue For
                            e_.Extract(target_path, ExtractExistingFileAction.OverwriteSilently)
                            ' When several entries match a kind, the last one in the zip wins.
                            If IO.Path.GetExtension(e_.FileName).ToUpper = ".XML" Then tsXML = e_.FileName
                            If e_.FileName.ToUpper.EndsWith("TRADESHEET.XLS") Then tsXLS = e_.FileName
                            If e_.FileName.ToUpper.EndsWith("DIAGNOSTICS.XLS") Then diagXLS = e_.FileName
                            If IO.Path.GetExtension(e_.FileName).ToUpper = ".PDF" Then tsPDF = e_.FileName
                        Next
                    End Using
                    Dim dtPath As String = DortemexStatus.dataPath
                    dtPath = dtPath.TrimEnd("\")
                    ' The import folder sits next to the data folder, obtained by replacing "\DT"
                    ' with "\IMPORT" in the data path.
                    Dim importFolder As String = dtPath.Replace("\DT", "\IMPORT")
                    If tsXML <> "" Then
                        Dim ssn As String = decryptSSN(cid)
                        ' The decoded id must be exactly nine numeric characters. A negative
                        ' result formats to ten characters and is dropped.
                        If ssn.Length <> 9 OrElse Not IsNumeric(ssn) Then ssn = ""
                        If ssn <> "" Then
                            Try
                                ssn = ssn.Replace("-", "")
                                ' The copied file is named after the encoded id, not the plain
                                ' number.
                                ssn = encryptSSN(ssn)
                                If Not My.Computer.FileSystem.DirectoryExists(importFolder) Then
                                    MkDir(importFolder)
                                End If
                                FileCopy(target_path.TrimEnd("\") & "\" & tsXML, importFolder & "\" & ssn & "-2019.xml")

                                If tsXLS <> "" Then
                                    FileCopy(target_path.TrimEnd("\") & "\" & tsXLS, importFolder & "\" & ssn & "-2019.xls")
                                End If
                            Catch ex As Exception
                                ' Rethrown to the outer Catch, which shows the message and
                                ' continues with the next row.
                                Throw
                            End Try
                        End If
                    Else
                        If tsXLS <> "" Then
                            ' With no XML in the zip, the trade sheet is also saved as a CSV
                            ' beside it.
                            createCSV(target_path.TrimEnd("\") & "\" & tsXLS, target_path.TrimEnd("\") & "\" & IO.Path.ChangeExtension(tsXLS, ".csv"))
                            Dim ssn As String = decryptSSN(cid)
                            If ssn.Length <> 9 OrElse Not IsNumeric(ssn) Then ssn = ""
                            If ssn <> "ERROR" Then
                                If ssn = "" Then
                                    Dim bGotSSN As Boolean = False
                                    ' Gives the user up to three tries at a nine-digit entry. A
                                    ' blank entry stops at once and skips the import copy.
                                    For tries As Integer = 1 To 3
                                        ssn = InputBox("No SSN found in trades document.  In order for the Fernhollow Tax Software to automatically import the trades, please enter the SSN for " & lvi.SubItems(1).Text & ".  If an SSN is not entered you can import the trades data by going to Import>DorteMex Trades from the Data Entry screen for this return.", "No SSN Found")
                                        If ssn = "" Then Exit For
                                        If ssn.Length = 9 And IsNumeric(ssn) Then
                                            ssn = encryptSSN(ssn)
                                            bGotSSN = True
                                            Exit For
                                        Else
                                            MsgBox("Invalid SSN.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Invalid SSN")
                                        End If
                                    Next
                                    If bGotSSN = False Then ssn = ""
                                End If
                                If ssn <> "" Then
                                    Try
                                        If Not My.Computer.FileSystem.DirectoryExists(importFolder) Then
                                            MkDir(importFolder)
                                        End If
                                        FileCopy(target_path.TrimEnd("\") & "\" & tsXLS, importFolder & "\" & ssn & "-2019.xls")
                                    Catch ex As Exception
                                        Throw
                                    End Try
                                End If
                            End If
                        End If
                    End If
                    If diagXLS <> "" Then
                        'cant figure out how to read this with OLEDB connection
                        Try

                        Catch ex As Exception
                        End Try

                    End If
                    Try
                        Kill(zpath)
                        ' Also removes a gwtosend.zip in the same folder. Any failure in either
                        ' delete is ignored.
                        Kill(zpath.Replace("gwreturn.zip", "gwtosend.zip"))
                    Catch ex As Exception
                    End Try
                    ' Values of 200 and above mean "row ctr finished". ctr counts every row,
                    ' including failed ones, so it matches the row's index in DownloadJobsLVW.
                    BackgroundWorker1.ReportProgress(200 + ctr)
                    ReDim Preserve downloaded(downloaded.GetUpperBound(0) + 1)
                    Dim credits As String
                    ' Credits are shown as a token count, or as a dollar amount when no tokens
                    ' were used.
                    If dresultrsp.completedJob.tokensUsed <> 0 Then
                        credits = dresultrsp.completedJob.tokensUsed.ToString
                    Else
                        credits = "$" & dresultrsp.completedJob.dollarsSpent.ToString
                    End If
                    downloaded(downloaded.GetUpperBound(0)) = lvi.Text & "|" & credits
                End If
            Catch ex As ServiceModel.ProtocolException
                MsgBox("Error downloading job (possibly because MTOM is not supported by this client yet))")
            Catch ex As Exception
                MsgBox("Error downloading job : " & ex.Message & " " & ex.StackTrace)
            End Try
            ctr += 1
            ' Overall percentage is based on rows processed so far. With three rows, the first one
            ' reports 100/3, which becomes 33.
            BackgroundWorker1.ReportProgress(ctr * 100 / DownloadJobsLVW.Items.Count)
        Next

    End Sub


    Private Sub GWDownload_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Copies the job id, name and sub-item 8 (the folder path) into this form's list, with a
        ' status column in between. This makes the path sub-item 3.
        For Each lvi As ListViewItem In checkedlvi
            Dim nLVI As New ListViewItem
            nLVI.Text = lvi.SubItems(0).Text
            nLVI.SubItems.Add(lvi.SubItems(1).Text)
            nLVI.SubItems.Add("Initiated...")
            nLVI.SubItems.Add(lvi.SubItems(8).Text)
            DownloadJobsLVW.Items.Add(nLVI)
        Next
        ' Replaces the caller's rows with this form's rows, in the same order, so the worker's
        ' indexes line up with DownloadJobsLVW.
        ReDim checkedlvi(DownloadJobsLVW.Items.Count - 1)
        Dim ctr As Long = 0
        For Each lvi1 As ListViewItem In DownloadJobsLVW.Items
            checkedlvi(ctr) = lvi1
            ctr += 1
        Next
        ' Started only after the list is filled, because the worker reads its item count.
        BackgroundWorker1.RunWorkerAsync()
    End Sub
    Private Sub backgroundWorker1_ProgressChanged(ByVal sender As Object, _
      ByVal e As System.ComponentModel.ProgressChangedEventArgs) _
      Handles BackgroundWorker1.ProgressChanged
        ' Drops updates once cancel is requested, so the bar and status no longer change.
        If BackgroundWorker1.CancellationPending Then Return
        ' Values 0–100 are the overall percent, 101 passes UserState to setTargetDIR, and 200+n
        ' marks row n as downloaded.
        If e.ProgressPercentage < 101 Then
            TotalPB.Value = e.ProgressPercentage
        ElseIf e.ProgressPercentage = 101 Then
            setTargetDIR(e.UserState.ToString)
        Else
            DownloadJobsLVW.Items(e.ProgressPercentage - 200).SubItems(2).Text = "Downloaded"
        End If
    End Sub
    Private Sub backgroundWorker1_RunWorkerCompleted(ByVal sender As Object, _
      ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
      Handles BackgroundWorker1.RunWorkerCompleted

        ' Only a clean run updates the label and button. Cancelled, faulted or failed runs leave
        ' the form as it was.
        If e.Cancelled = True Then

        ElseIf e.Error IsNot Nothing OrElse e.Result = -1 Then

        Else
            TotalPB.Value = TotalPB.Maximum
            DownloadLBL.Text = "Download Complete"
            CancelBTN.Text = "&Close"
        End If
    End Sub

    ''' <summary>
    ''' Opens the workbook through Excel and scans column 28 of the "Trades" sheet from row 2 until
    ''' it hits an empty cell. It returns the first nine-digit value that ends in the last four
    ''' digits taken from the folder name. Any exception returns "ERROR".
    ''' </summary>
    Private Function readXLS(ByVal xmlFile As String, ByVal clientFolder As String) As String
        Try
            Dim ssn As String = ""
            Dim oExcel As New Microsoft.Office.Interop.Excel.Application
            Dim oBooks As Microsoft.Office.Interop.Excel.Workbook = oExcel.Workbooks.Open(xmlFile)
            Dim xlSht As Microsoft.Office.Interop.Excel.Worksheet = oBooks.Worksheets("Trades")
            Dim tscid As String = ""
            Dim iRow As Long = 2
            ' Needs a "(" that is not the first character and has at least four characters after
            ' it. For "Smith (1234)", the four characters after " (" are "1234".
            If clientFolder.IndexOf("(") > 0 AndAlso clientFolder.Length - clientFolder.IndexOf("(") > 4 Then
                Dim lastfour As String = clientFolder.Substring(clientFolder.IndexOf(" (") + 2, 4)
                tscid = xlSht.Cells(iRow, 28).value
                While tscid <> ""
                    tscid = tscid.Replace("-", "")
                    If tscid.EndsWith(lastfour) Then
                        If tscid.Length = 9 And IsNumeric(tscid) Then
                            ssn = tscid
                            readXLS = ssn
                            Exit Function
                        End If
                    End If
                    iRow += 1
                    tscid = xlSht.Cells(iRow, 28).value
                End While
                oBooks.Close()
                oExcel.Quit()
                releaseObject(xlSht)
                releaseObject(oBooks)
                releaseObject(oExcel)
                ' Reached after an empty cell, so this returns the value that stopped the scan.
                readXLS = tscid
                Exit Function

            End If
        Catch ex As Exception
            readXLS = "ERROR"
        End Try
    End Function
    ''' <summary>
    ''' Releases the COM reference and then forces a collection so Excel's objects are freed.
    ''' </summary>
    Private Sub releaseObject(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Finds the first "field" node whose dataType is the SSN label and whose dash-free data is
    ''' nine digits ending in the folder's last four. It returns that data text with its dashes
    ''' kept.
    ''' </summary>
    Private Function readXML(ByVal xmlFile As String, ByVal clientFolder As String) As String
        Dim mysdoc As New Xml.XmlDocument
        Dim ssn As String = ""
        If clientFolder.IndexOf("(") > 0 AndAlso clientFolder.Length - clientFolder.IndexOf("(") > 4 Then
            Dim lastfour As String = clientFolder.Substring(clientFolder.IndexOf(" (") + 2, 4)
            mysdoc.Load(xmlFile)
            Dim nodelist As Xml.XmlNodeList
            nodelist = mysdoc.SelectNodes("//field")
            For Each n As Xml.XmlNode In nodelist
                If n.SelectSingleNode("dataType").InnerText = "Social Security Number" Then
                    Dim tscid As String = n.SelectSingleNode("data").InnerText.Replace("-", "")
                    If tscid.EndsWith(lastfour) Then
                        If tscid.Length = 9 And IsNumeric(tscid) Then
                            ssn = n.SelectSingleNode("data").InnerText
                            Return ssn
                        End If
                    End If
                End If
            Next
        End If
        Return ssn
    End Function
    ''' <summary>
    ''' Adds 235, converts to hex, pads to eight digits and reverses the string. For example,
    ''' "123456789" gives 123457024, which is "75BCE00" in hex, padded to "075BCE00" and reversed to
    ''' "00ECB570".
    ''' </summary>
    Public Shared Function encryptSSN(ByVal ssn As String) As String
        Dim numeric_ssn As Long = Val(ssn) + 235
        Dim hexSSN As String = Hex(numeric_ssn)
        hexSSN = hexSSN.PadLeft(8, "0")
        Dim xarr() As Char = hexSSN.ToCharArray()
        Array.Reverse(xarr)
        Dim newVal As String = New String(xarr)
        Return newVal
    End Function
    ''' <summary>
    ''' Reverses the steps of encryptSSN: it reverses the string, reads it as hex, subtracts 235 and
    ''' pads to nine digits. "00ECB570" gives back "123456789".
    ''' </summary>
    Public Shared Function decryptSSN(ByVal encSSN As String) As String
        Dim xarr() As Char = encSSN.ToCharArray()
        Array.Reverse(xarr)
        Dim newVal As String = New String(xarr)
        Dim decVal As Double = Val("&H" & newVal) - 235
        Dim DecSSN As String = decVal.ToString("000000000")
        Return DecSSN
    End Function
    Private Sub createCSV(ByVal xlsIn As String, ByVal csvOut As String)

        ' HDR=NO makes the first sheet row a data row, and IMEX=1 reads mixed-type columns as
        ' text.
        Dim provider As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & xlsIn & ";Extended Properties=""Excel 8.0;IMEX=1;HDR=NO""", xlsIn)
        Dim conn As New System.Data.OleDb.OleDbConnection(provider)
        Dim dt As New DataTable()
        Try
            conn.Open()
            'Get the schema information for the sheets within
            'this spreadsheet
            Dim sheets As DataTable = conn.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

            'The sheet name would then be available in:
            Dim sheetIndex As Integer = 1
            ' Uses the first table listed in the schema. Quotes are removed from the name because
            ' it is wrapped in brackets in the query.
            Dim sheetName As String = sheets.Rows(sheetIndex - 1)("table_name").ToString().Replace("'", "")
            Dim query As String = String.Format("select * from [{0}]", sheetName)
            Dim adapter As New System.Data.OleDb.OleDbDataAdapter(query, conn)
            adapter.Fill(dt)

            Using writer As New StreamWriter(csvOut)
                For Each dr As DataRow In dt.Rows
                    Dim bFirstRecord As Boolean = True
                    For Each dc As DataColumn In dt.Columns
                        If Not bFirstRecord Then
                            writer.Write(",")
                        Else
                            bFirstRecord = False
                        End If
                        Dim field As String = dr(dc.ColumnName).ToString()
                        ' Every field is quoted and inner quotes are doubled, so He said "hi"
                        ' becomes "He said ""hi""".
                        writer.Write("""" & field.Replace("""", """""") & """")
                    Next
                    writer.WriteLine()
                Next
            End Using
        Catch ex As Exception
            ' Errors are only shown to the user. The caller still goes on to copy the XLS file.
            MsgBox("An error occurd: " & ex.Message)
        Finally
            conn.Close()
        End Try
    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        ' Only requests a stop. The worker sees it before the next row and then sets e.Cancel.
        If BackgroundWorker1.IsBusy Then BackgroundWorker1.CancelAsync()
    End Sub
End Class
