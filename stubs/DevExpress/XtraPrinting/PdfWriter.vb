' Stand-in helper (no DevExpress counterpart of its own): writes laid-out pages as a PDF file (Helvetica text, WinAnsi).
Imports System.IO
Imports System.Text

Namespace DevExpress.XtraPrinting
    Friend NotInheritable Class PdfWriter
        Public Shared Sub Write(pages As IList(Of PrintedPage), stream As Stream)
            Dim enc = Encoding.GetEncoding(1252)
            Dim objs As New List(Of String)
            ' 1 catalog, 2 pages, 3 font, then per page: page object and content stream
            Dim kids As New StringBuilder()
            Dim pageObjs As New List(Of String)
            For i = 0 To pages.Count - 1
                Dim p = pages(i)
                Dim w = p.Size.Width * 0.72F, h = p.Size.Height * 0.72F
                Dim sb As New StringBuilder()
                If Not String.IsNullOrEmpty(p.Watermark) Then sb.AppendFormat(Globalization.CultureInfo.InvariantCulture, "BT /F1 60 Tf 0.9 0.5 0.5 rg 72 {0} Td ({1}) Tj ET 0 g{2}", h / 2, Esc(p.Watermark), vbLf)
                ' Box width, alignment, font family and style are ignored here: each line starts
                ' at the box's left edge in Helvetica, whereas DevExpress PDF export keeps each
                ' control's font and alignment.
                For Each b In p.Boxes
                    Dim size = b.Font.SizeInPoints
                    Dim y = h - (b.Bounds.Y * 0.72F) - size
                    For Each line In b.Text.Replace(vbCr, "").Split(ChrW(10))
                        sb.AppendFormat(Globalization.CultureInfo.InvariantCulture, "BT /F1 {0} Tf {1} {2} Td ({3}) Tj ET{4}", size, b.Bounds.X * 0.72F, y, Esc(line), vbLf)
                        y -= size * 1.2F
                    Next
                Next
                Dim content = sb.ToString()
                Dim pageNo = 4 + i * 2
                kids.Append(pageNo).Append(" 0 R ")
                pageObjs.Add(String.Format(Globalization.CultureInfo.InvariantCulture, "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 {0} {1}] /Resources << /Font << /F1 3 0 R >> >> /Contents {2} 0 R >>", w, h, pageNo + 1))
                pageObjs.Add("<< /Length " & enc.GetByteCount(content) & " >>" & vbLf & "stream" & vbLf & content & "endstream")
            Next
            objs.Add("<< /Type /Catalog /Pages 2 0 R >>")
            objs.Add("<< /Type /Pages /Kids [" & kids.ToString() & "] /Count " & pages.Count & " >>")
            objs.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>")
            objs.AddRange(pageObjs)
            Dim ms As New MemoryStream()
            Dim put = Sub(s As String)
                          Dim bytes = enc.GetBytes(s)
                          ms.Write(bytes, 0, bytes.Length)
                      End Sub
            put("%PDF-1.4" & vbLf)
            Dim offsets As New List(Of Long)
            For i = 0 To objs.Count - 1
                offsets.Add(ms.Position)
                put((i + 1) & " 0 obj" & vbLf & objs(i) & vbLf & "endobj" & vbLf)
            Next
            Dim xref = ms.Position
            put("xref" & vbLf & "0 " & (objs.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
            For Each o In offsets
                put(o.ToString("0000000000") & " 00000 n " & vbLf)
            Next
            put("trailer" & vbLf & "<< /Size " & (objs.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF")
            ms.Position = 0
            ms.CopyTo(stream)
        End Sub

        Public Shared Sub Write(pages As IList(Of PrintedPage), path As String)
            Using fs = File.Create(path)
                Write(pages, fs)
            End Using
        End Sub

        Private Shared Function Esc(s As String) As String
            Return s.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")
        End Function
    End Class
End Namespace
