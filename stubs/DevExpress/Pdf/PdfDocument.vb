' Stand-in for DevExpress.Pdf.PdfDocument: the pages of a loaded PDF.
Namespace DevExpress.Pdf
    Public Class PdfDocument
        Public ReadOnly Property Pages As New List(Of PdfPage)
    End Class
End Namespace
