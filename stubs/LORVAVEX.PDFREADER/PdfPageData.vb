' Stand-in for the maker's LORVAVEX.PDFREADER.PdfPageData: what was read from one PDF page.
Namespace LORVAVEX.PDFREADER
    Public Class PdfPageData
        Public Property Text As String
        ' Nothing when the page has none.
        Public Property Annotations As List(Of String)
        Public Property Images As List(Of Image)
        Public Property PageAsImage As Image
    End Class
End Namespace
