' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Facturak.CLS_SerieDAL: the invoicing
' series of the book eFact_Folios.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Facturak
    Public Class CLS_SerieDAL
        Public Const BookName As String = "eFact_Folios"
        Public Property ConnectionString As String = ""

        ''' <summary>Series and BookId of the active series whose operation type is PAGOS (payment receipts).</summary>
        Public Function GetSeriesPAG() As DataTable
            Dim m As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Return Table(String.Format("select Series, BookId from {0} where Active = 1 and NUM_DOC > 0 and OperationType = (select NUM_DOC from {1} where TypeDescription = 'PAGOS')",
                                       m.GetHeaderTableName(BookName), m.GetHeaderTableName("eFact_OperType")), ConnectionString)
        End Function
    End Class
End Namespace
