' Stand-in for DevExpress.Pdf.PdfPage: a page of a loaded PDF (its trim box and annotations).
Namespace DevExpress.Pdf
    Public Class PdfPage
        Public Property TrimBox As PdfRectangle
        Public Property Annotations As New List(Of PdfAnnotation)
    End Class
End Namespace
