' Stand-in for DevExpress.Pdf.PdfDocumentProcessor: loads a PDF (read with the PdfPig package) and gives its pages'
' text, embedded images and a picture of each page (its words drawn at their places).
Imports System.IO
Imports UglyToad.PdfPig

Namespace DevExpress.Pdf
    Public Class PdfDocumentProcessor
        Implements IDisposable

        Private _pig As UglyToad.PdfPig.PdfDocument
        Public ReadOnly Property Document As PdfDocument

        Public Sub LoadDocument(path As String)
            Open(UglyToad.PdfPig.PdfDocument.Open(path))
        End Sub

        Public Sub LoadDocument(stream As Stream)
            Dim ms As New MemoryStream()
            stream.CopyTo(ms)
            Open(UglyToad.PdfPig.PdfDocument.Open(ms.ToArray()))
        End Sub

        Private Sub Open(doc As UglyToad.PdfPig.PdfDocument)
            CloseDocument()
            _pig = doc
            _Document = New PdfDocument()
            For n = 1 To doc.NumberOfPages
                Dim p = doc.GetPage(n)
                Dim page As New PdfPage With {.TrimBox = New PdfRectangle(0, 0, p.Width, p.Height)}
                For Each a In p.ExperimentalAccess.GetAnnotations()
                    page.Annotations.Add(New PdfAnnotation With {.Contents = a.Content})
                Next
                _Document.Pages.Add(page)
            Next
        End Sub

        Public Sub CloseDocument()
            _pig?.Dispose()
            _pig = Nothing
            _Document = Nothing
        End Sub

        Public Function GetPageText(pageNumber As Integer) As String
            ' Words in reading order: a new line where a word sits lower than the line before.
            Dim sb As New System.Text.StringBuilder()
            Dim lastBottom = Double.NaN
            For Each w In _pig.GetPage(pageNumber).GetWords().OrderByDescending(Function(x) Math.Round(x.BoundingBox.Bottom)).ThenBy(Function(x) x.BoundingBox.Left)
                If Not Double.IsNaN(lastBottom) Then sb.Append(If(Math.Abs(lastBottom - Math.Round(w.BoundingBox.Bottom)) > 0, vbCrLf, " "))
                sb.Append(w.Text)
                lastBottom = Math.Round(w.BoundingBox.Bottom)
            Next
            Return sb.ToString()
        End Function

        Public Function GetImages(area As PdfDocumentArea) As IList(Of Bitmap)
            Dim result As New List(Of Bitmap)
            ' The area's rectangle is not used, so every image on the page that PdfPig can convert
            ' to PNG is returned and any other is dropped, whereas DevExpress returns only the
            ' images inside the given area.
            For Each img In _pig.GetPage(area.PageNumber).GetImages()
                Dim png As Byte() = Nothing
                If img.TryGetPng(png) Then
                    Using ms As New MemoryStream(png)
                        result.Add(New Bitmap(ms))
                    End Using
                End If
            Next
            Return result
        End Function

        ''' <summary>A picture of the page whose longer side is largestEdgeLength pixels: its words at their places.</summary>
        Public Function CreateBitmap(pageNumber As Integer, largestEdgeLength As Integer) As Bitmap
            Dim p = _pig.GetPage(pageNumber)
            Dim scale = largestEdgeLength / Math.Max(p.Width, p.Height)
            Dim bmp As New Bitmap(Math.Max(1, CInt(p.Width * scale)), Math.Max(1, CInt(p.Height * scale)))
            Using g = System.Drawing.Graphics.FromImage(bmp)
                g.Clear(Color.White)
                For Each w In p.GetWords()
                    Dim b = w.BoundingBox
                    Dim size = CSng(Math.Max(1, b.Height * scale * 0.75))
                    Using f As New Font("Arial", size, GraphicsUnit.Pixel)
                        g.DrawString(w.Text, f, Brushes.Black, CSng(b.Left * scale), CSng((p.Height - b.Top) * scale))
                    End Using
                Next
            End Using
            Return bmp
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            CloseDocument()
        End Sub
    End Class
End Namespace
