' Stand-in for iTextSharp.text.pdf.parser.PdfTextExtractor: a page's text in reading order, one line per text line
' (PdfPig's content-order extractor).
Imports UglyToad.PdfPig.DocumentLayoutAnalysis.TextExtractor

Namespace iTextSharp.text.pdf.parser
    Public NotInheritable Class PdfTextExtractor
        Public Shared Function GetTextFromPage(reader As PdfReader, pageNumber As Integer) As String
            Return ContentOrderTextExtractor.GetText(reader.Document.GetPage(pageNumber))
        End Function
    End Class
End Namespace
