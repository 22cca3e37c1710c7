' Part of the Crystal Reports stand-in: writes lines of text as a plain PDF (Helvetica, A4 pages).
Namespace CrystalDecisions.CrystalReports.Engine
    Friend NotInheritable Class PdfTextWriter
        Private Const LinesPerPage As Integer = 60

        Public Shared Sub Write(fileName As String, lines As List(Of String))
            Dim pages As New List(Of List(Of String))
            For i As Integer = 0 To Math.Max(lines.Count - 1, 0) Step LinesPerPage
                pages.Add(lines.Skip(i).Take(LinesPerPage).ToList())
            Next
            Dim objs As New List(Of String) From {"<< /Type /Catalog /Pages 2 0 R >>", Nothing, "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>"}
            Dim kids As New List(Of String)
            For Each page In pages
                Dim content As New Text.StringBuilder("BT /F1 9 Tf 40 800 Td 12 TL" & vbLf)
                For Each l In page
                    content.Append("(" & l.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)") & ") '" & vbLf)
                Next
                content.Append("ET")
                objs.Add(String.Format("<< /Length {0} >>" & vbLf & "stream" & vbLf & "{1}" & vbLf & "endstream", Latin1.GetByteCount(content.ToString()), content))
                objs.Add(String.Format("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents {0} 0 R >>", objs.Count))
                kids.Add(objs.Count & " 0 R")
            Next
            objs(1) = String.Format("<< /Type /Pages /Kids [{0}] /Count {1} >>", String.Join(" ", kids), kids.Count)
            Using fs As New IO.FileStream(fileName, IO.FileMode.Create)
                Dim offsets As New List(Of Long)
                Dim put = Sub(s As String)
                              Dim b = Latin1.GetBytes(s)
                              fs.Write(b, 0, b.Length)
                          End Sub
                put("%PDF-1.4" & vbLf)
                For i As Integer = 0 To objs.Count - 1
                    offsets.Add(fs.Position)
                    put(String.Format("{0} 0 obj" & vbLf & "{1}" & vbLf & "endobj" & vbLf, i + 1, objs(i)))
                Next
                Dim xref As Long = fs.Position
                put(String.Format("xref" & vbLf & "0 {0}" & vbLf & "0000000000 65535 f " & vbLf, objs.Count + 1))
                For Each o In offsets
                    put(o.ToString("0000000000") & " 00000 n " & vbLf)
                Next
                put(String.Format("trailer" & vbLf & "<< /Size {0} /Root 1 0 R >>" & vbLf & "startxref" & vbLf & "{1}" & vbLf & "%%EOF", objs.Count + 1, xref))
            End Using
        End Sub

        Private Shared ReadOnly Property Latin1 As Text.Encoding
            Get
                Return Text.Encoding.GetEncoding(1252)
            End Get
        End Property
    End Class
End Namespace
