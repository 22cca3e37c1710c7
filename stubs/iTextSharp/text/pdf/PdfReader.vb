' Stand-in for iTextSharp.text.pdf.PdfReader: opens a PDF with the PdfPig package.
Namespace iTextSharp.text.pdf
    Public Class PdfReader
        Implements IDisposable

        Friend Document As UglyToad.PdfPig.PdfDocument

        Public Sub New(filename As String)
            Document = UglyToad.PdfPig.PdfDocument.Open(filename)
        End Sub

        Public ReadOnly Property NumberOfPages As Integer
            Get
                Return Document.NumberOfPages
            End Get
        End Property

        Public Sub Close()
            Document?.Dispose()
            Document = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class
End Namespace
