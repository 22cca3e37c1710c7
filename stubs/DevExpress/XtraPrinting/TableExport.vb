' Stand-in helper (no DevExpress counterpart of its own): writes a grid's shown table as xls or xlsx (through NPOI),
' csv/text, html, or lays it out into pages for PDF and preview.
Imports System.IO

Namespace DevExpress.XtraPrinting
    Friend NotInheritable Class TableExport
        Public Shared Sub Csv(header As String(), rows As List(Of String()), path As String, sep As String)
            Dim q = Function(s As String) If(sep = "," AndAlso (s.Contains(",") OrElse s.Contains("""") OrElse s.Contains(vbLf)), """" & s.Replace("""", """""") & """", s)
            Dim lines = {String.Join(sep, header.Select(q))}.Concat(rows.Select(Function(r) String.Join(sep, r.Select(q))))
            File.WriteAllLines(path, lines, Text.Encoding.UTF8)
        End Sub

        Public Shared Sub Html(header As String(), rows As List(Of String()), path As String)
            Dim e = Function(s As String) Net.WebUtility.HtmlEncode(s)
            Dim sb As New Text.StringBuilder("<html><head><meta charset=""utf-8""></head><body><table border=""1""><tr>")
            For Each h In header : sb.Append("<th>").Append(e(h)).Append("</th>") : Next
            sb.Append("</tr>")
            For Each r In rows
                sb.Append("<tr>")
                For Each c In r : sb.Append("<td>").Append(e(c)).Append("</td>") : Next
                sb.Append("</tr>")
            Next
            sb.Append("</table></body></html>")
            File.WriteAllText(path, sb.ToString(), Text.Encoding.UTF8)
        End Sub

        ''' <summary>Writes the table as an Excel 97-2003 workbook (NPOI); asText keeps every cell as shown text.</summary>
        Public Shared Sub Xls(header As String(), rows As List(Of String()), path As String, Optional asText As Boolean = False)
            Workbook(New NPOI.HSSF.UserModel.HSSFWorkbook(), header, rows, path, asText)
        End Sub

        ''' <summary>Writes the table as an Office Open XML workbook (NPOI); asText keeps every cell as shown text.</summary>
        Public Shared Sub Xlsx(header As String(), rows As List(Of String()), path As String, Optional asText As Boolean = False)
            Workbook(New NPOI.XSSF.UserModel.XSSFWorkbook(), header, rows, path, asText)
        End Sub

        Private Shared Sub Workbook(book As NPOI.SS.UserModel.IWorkbook, header As String(), rows As List(Of String()), path As String, asText As Boolean)
            Dim sheet = book.CreateSheet("Sheet1")
            Dim all = {header}.Concat(rows).ToList()
            For i = 0 To all.Count - 1
                Dim row = sheet.CreateRow(i)
                For j = 0 To all(i).Length - 1
                    Dim n As Double
                    Dim v = If(all(i)(j), "")
                    ' With asText off, only text that parses as an invariant-culture number
                    ' becomes a numeric cell. Dates, booleans and numbers shown with group
                    ' separators or currency stay text, while DevExpress value mode exports the
                    ' typed values.
                    If i > 0 AndAlso Not asText AndAlso Double.TryParse(v, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, n) Then
                        row.CreateCell(j).SetCellValue(n)
                    Else
                        row.CreateCell(j).SetCellValue(v)
                    End If
                Next
            Next
            Using fs = File.Create(path)
                book.Write(fs)
            End Using
        End Sub

        ''' <summary>Lays the table out into pages: header line, then one line per row, columns of equal width.</summary>
        Public Shared Function Pages(header As String(), rows As List(Of String())) As List(Of PrintedPage)
            Dim result As New List(Of PrintedPage)
            Dim font As New Font("Arial", 8)
            Dim bold As New Font("Arial", 8, FontStyle.Bold)
            ' The columns share 650 units equally and ignore the grid's own column widths, which a
            ' DevExpress printout of the grid keeps.
            Dim colW = If(header.Length = 0, 650.0F, 650.0F / header.Length)
            Dim page As PrintedPage = Nothing
            Dim y = 0.0F
            Dim i = 0
            Do
                If page Is Nothing OrElse y > 1000 Then
                    page = New PrintedPage()
                    result.Add(page)
                    y = 100
                    For c = 0 To header.Length - 1
                        page.Add(New RectangleF(100 + c * colW, y, colW, 16), header(c), bold)
                    Next
                    y += 18
                End If
                If i >= rows.Count Then Exit Do
                For c = 0 To rows(i).Length - 1
                    page.Add(New RectangleF(100 + c * colW, y, colW, 14), rows(i)(c), font)
                Next
                y += 14
                i += 1
            Loop
            Return result
        End Function
    End Class
End Namespace
