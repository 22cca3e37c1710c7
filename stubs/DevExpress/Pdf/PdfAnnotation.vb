' Stand-in for DevExpress.Pdf.PdfAnnotation: an annotation of a PDF page (its text contents).
Namespace DevExpress.Pdf
    Public Class PdfAnnotation
        Public Property Contents As String
    End Class
End Namespace
