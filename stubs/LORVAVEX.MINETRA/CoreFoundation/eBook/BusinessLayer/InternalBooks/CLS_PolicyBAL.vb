' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_PolicyBAL (numbering of
' the accounting policies kept in the book ePoliza).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_PolicyBAL
        Public Property ConnectionString As String = ""

        ''' <summary>The next policy folio of this capture type in the process year and month; 0 when the book ePoliza is missing.</summary>
        Public Function GetNextFolio_Serie_AnioMesProceso(year As Integer, month As Integer, idCapturaContable As Object) As Long
            Dim book = New CLS_Book(ConnectionString).GetBook("ePoliza")
            If book Is Nothing Then Return 0
            Dim folios = Table(String.Format("select FolioPoliza from {0} where NUM_DOC > 0 and AnioProceso = @p0 and MesProceso = @p1 and IdCapturaContable = @p2", book.HeaderTableName),
                               ConnectionString, year, month, Convert.ToString(idCapturaContable))
            Return folios.Rows.Cast(Of DataRow)().Select(Function(r) Convert.ToString(r(0))).Where(Function(f) IsNumeric(f)).Select(Function(f) CLng(f)).DefaultIfEmpty(0).Max() + 1
        End Function
    End Class
End Namespace
