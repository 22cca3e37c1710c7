' Stand-in helper (no DevExpress counterpart of its own): writes a grid's shown table as xls (SpreadsheetML),
' xlsx (Office Open XML), csv/text, html, or lays it out into pages for PDF and preview.
Imports System.IO
Imports System.IO.Compression
Imports System.Security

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

        Public Shared Sub Xls(header As String(), rows As List(Of String()), path As String)
            Dim sb As New Text.StringBuilder("<?xml version=""1.0""?><?mso-application progid=""Excel.Sheet""?><Workbook xmlns=""urn:schemas-microsoft-com:office:spreadsheet"" xmlns:ss=""urn:schemas-microsoft-com:office:spreadsheet""><Worksheet ss:Name=""Sheet1""><Table>")
            For Each r In {header}.Concat(rows)
                sb.Append("<Row>")
                For Each c In r
                    Dim n As Double
                    Dim isNum = Double.TryParse(c, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, n)
                    sb.Append("<Cell><Data ss:Type=""").Append(If(isNum, "Number", "String")).Append(""">").Append(SecurityElement.Escape(c)).Append("</Data></Cell>")
                Next
                sb.Append("</Row>")
            Next
            sb.Append("</Table></Worksheet></Workbook>")
            File.WriteAllText(path, sb.ToString(), Text.Encoding.UTF8)
        End Sub

        Public Shared Sub Xlsx(header As String(), rows As List(Of String()), path As String)
            Dim sheet As New Text.StringBuilder("<?xml version=""1.0"" encoding=""UTF-8""?><worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData>")
            Dim all = {header}.Concat(rows).ToList()
            For i = 0 To all.Count - 1
                sheet.Append("<row r=""").Append(i + 1).Append(""">")
                For j = 0 To all(i).Length - 1
                    Dim n As Double
                    Dim v = all(i)(j)
                    If i > 0 AndAlso Double.TryParse(v, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, n) Then
                        sheet.Append("<c><v>").Append(n.ToString(Globalization.CultureInfo.InvariantCulture)).Append("</v></c>")
                    Else
                        sheet.Append("<c t=""inlineStr""><is><t>").Append(SecurityElement.Escape(v)).Append("</t></is></c>")
                    End If
                Next
                sheet.Append("</row>")
            Next
            sheet.Append("</sheetData></worksheet>")
            Dim parts As New Dictionary(Of String, String) From {
                {"[Content_Types].xml", "<?xml version=""1.0"" encoding=""UTF-8""?><Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/><Override PartName=""/xl/worksheets/sheet1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/></Types>"},
                {"_rels/.rels", "<?xml version=""1.0"" encoding=""UTF-8""?><Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""xl/workbook.xml""/></Relationships>"},
                {"xl/workbook.xml", "<?xml version=""1.0"" encoding=""UTF-8""?><workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships""><sheets><sheet name=""Sheet1"" sheetId=""1"" r:id=""rId1""/></sheets></workbook>"},
                {"xl/_rels/workbook.xml.rels", "<?xml version=""1.0"" encoding=""UTF-8""?><Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet1.xml""/></Relationships>"},
                {"xl/worksheets/sheet1.xml", sheet.ToString()}}
            If File.Exists(path) Then File.Delete(path)
            Using z = ZipFile.Open(path, ZipArchiveMode.Create)
                For Each p In parts
                    Using w As New StreamWriter(z.CreateEntry(p.Key).Open(), New Text.UTF8Encoding(False))
                        w.Write(p.Value)
                    End Using
                Next
            End Using
        End Sub

        ''' <summary>Lays the table out into pages: header line, then one line per row, columns of equal width.</summary>
        Public Shared Function Pages(header As String(), rows As List(Of String())) As List(Of PrintedPage)
            Dim result As New List(Of PrintedPage)
            Dim font As New Font("Arial", 8)
            Dim bold As New Font("Arial", 8, FontStyle.Bold)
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
