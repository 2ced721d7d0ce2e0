Imports System.IO
Imports System.Text
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

''' <summary>
''' Writes the exported appointment tables: an .xlsx workbook (one sheet per table, the title in
''' the first row, the column names in the second) or an HTML report of the same layout.
''' </summary>
Public Class CreateExcelFile

    ''' <summary>Writes the workbook to fileName and opens it, as Excel would show it.</summary>
    Public Shared Sub CreateExcelDocument(ByVal ds As DataSet, ByVal fileName As String, ByVal title As String)
        ' The Using block closes the package, which must happen before the file is opened at the
        ' end.
        Using document As SpreadsheetDocument = SpreadsheetDocument.Create(fileName, SpreadsheetDocumentType.Workbook)
            Dim workbookPart As WorkbookPart = document.AddWorkbookPart()
            workbookPart.Workbook = New Workbook()
            Dim sheets As Sheets = workbookPart.Workbook.AppendChild(New Sheets())
            ' Sheet IDs start at 1 and rise by one per table. An unnamed table becomes "Sheet"
            ' plus its ID, so the third unnamed table is "Sheet3".
            Dim sheetId As UInteger = 1
            For Each dt As DataTable In ds.Tables
                Dim worksheetPart As WorksheetPart = workbookPart.AddNewPart(Of WorksheetPart)()
                Dim data As New SheetData()
                ' Each sheet gets the title row first, then the column names, then one row per
                ' data row. All cells are text.
                data.AppendChild(TextRow(New String() {title}))
                data.AppendChild(TextRow(dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)))
                For Each dr As DataRow In dt.Rows
                    ' CellText turns DBNull and Nothing into "", so empty database values give
                    ' empty cells.
                    data.AppendChild(TextRow(dr.ItemArray.Select(Function(v) CellText(v))))
                Next
                worksheetPart.Worksheet = New Worksheet(data)
                sheets.AppendChild(New Sheet() With {.Id = workbookPart.GetIdOfPart(worksheetPart), .SheetId = sheetId,
                                   .Name = If(String.IsNullOrEmpty(dt.TableName), "Sheet" & sheetId, dt.TableName)})
                sheetId += 1UI
            Next
            ' The workbook is saved before the document is disposed, so the sheet list is written
            ' to the file.
            workbookPart.Workbook.Save()
        End Using
        ObroLin.Desktop.OpenDocument(fileName)
    End Sub

    ''' <summary>Writes the tables as an HTML report (title, then one table each) to fileName.</summary>
    Public Shared Sub CreateXMLDocument(ByVal ds As DataSet, ByVal fileName As String, ByVal folder As String, ByVal title As String)
        Dim html As New StringBuilder
        html.AppendLine("<!DOCTYPE html><html><head><meta charset=""utf-8""><title>Appointments</title>")
        html.AppendLine("<style>table{border-collapse:collapse}td,th{border:1px solid #888;padding:2px 6px;vertical-align:top}</style></head><body>")
        ' The title, headers and cells are HTML-encoded, so characters such as < and & appear as
        ' text.
        html.Append("<h1>").Append(Net.WebUtility.HtmlEncode(title)).AppendLine("</h1>")
        For Each dt As DataTable In ds.Tables
            html.Append("<table><tr>")
            For Each c As DataColumn In dt.Columns
                html.Append("<th>").Append(Net.WebUtility.HtmlEncode(c.ColumnName)).Append("</th>")
            Next
            html.AppendLine("</tr>")
            For Each dr As DataRow In dt.Rows
                html.Append("<tr>")
                For Each v In dr.ItemArray
                    html.Append("<td>").Append(Net.WebUtility.HtmlEncode(CellText(v))).Append("</td>")
                Next
                html.AppendLine("</tr>")
            Next
            html.AppendLine("</table>")
        Next
        html.AppendLine("</body></html>")
        File.WriteAllText(fileName, html.ToString)
    End Sub

    Private Shared Function CellText(ByVal v As Object) As String
        ' DBNull and Nothing both give empty text. Any other value uses its ToString.
        If IsDBNull(v) OrElse v Is Nothing Then Return ""
        Return v.ToString
    End Function

    Private Shared Function TextRow(ByVal values As IEnumerable(Of String)) As Row
        Dim r As New Row()
        For Each v In values
            ' Inline strings store the text in the cell itself, so no shared-string table part is
            ' needed.
            r.AppendChild(New Cell() With {.DataType = CellValues.InlineString, .InlineString = New InlineString(New Text(v))})
        Next
        Return r
    End Function
End Class
