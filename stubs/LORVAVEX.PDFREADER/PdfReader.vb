' Stand-in for the maker's LORVAVEX.PDFREADER.PdfReader: reads a PDF's page texts, annotations and embedded images
' with the PdfPig package.
Imports System.IO
Imports UglyToad.PdfPig.DocumentLayoutAnalysis.TextExtractor

Namespace LORVAVEX.PDFREADER
    Public NotInheritable Class PdfReader
        Public Shared Function GetPdfText(fileName As String) As List(Of PdfPageData)
            Dim pages As New List(Of PdfPageData)
            Using doc = UglyToad.PdfPig.PdfDocument.Open(fileName)
                For Each page In doc.GetPages()
                    Dim data As New PdfPageData With {.Text = ContentOrderTextExtractor.GetText(page)}
                    For Each a In page.ExperimentalAccess.GetAnnotations()
                        If String.IsNullOrWhiteSpace(a.Content) Then Continue For
                        If data.Annotations Is Nothing Then data.Annotations = New List(Of String)
                        data.Annotations.Add(a.Content)
                    Next
                    pages.Add(data)
                Next
            End Using
            Return pages
        End Function

        Public Shared Function GetPdfImages(fileName As String) As List(Of Image)
            Dim images As New List(Of Image)
            Using doc = UglyToad.PdfPig.PdfDocument.Open(fileName)
                For Each page In doc.GetPages()
                    For Each img In page.GetImages()
                        Dim png As Byte() = Nothing
                        If img.TryGetPng(png) Then images.Add(Image.FromStream(New MemoryStream(png)))
                    Next
                Next
            End Using
            Return images
        End Function
    End Class
End Namespace
