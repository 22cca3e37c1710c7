' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeInfo (an
' OLAP cube: a pivot view over the rows of a registered report).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_OLAPCubeInfo
        Public Property Id As Integer
        Public Property Name As String = ""
        Public Property Description As String = ""
        ''' <summary>The report (dbReport) whose rows the cube shows.</summary>
        Public Property ReportSourceId As Integer
        Public Property AllowExportExcel As Boolean
        Public Property AllowPrintPreview As Boolean
    End Class
End Namespace
