' Stand-in for DevExpress.Pdf.PdfDocumentArea: a region of one page (page number from 1).
Namespace DevExpress.Pdf
    Public Class PdfDocumentArea
        Public ReadOnly Property PageNumber As Integer
        Public ReadOnly Property Area As PdfRectangle

        Public Sub New(pageNumber As Integer, area As PdfRectangle)
            Me.PageNumber = pageNumber : Me.Area = area
        End Sub
    End Class
End Namespace
