' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubConjuntosIntegradorBAL
' (the subsets each integrator lists, table dbINTEGRADOR_SUBCONJUNTOS).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_SubConjuntosIntegradorBAL
        Public Property ConnectionString As String = ""

        ''' <summary>Stores the link (new when its Id is 0); returns its id.</summary>
        Public Function Save(info As CLS_SubConjuntosIntegradorInfo) As Integer
            Return EntityRows.Save("dbINTEGRADOR_SUBCONJUNTOS", info, ConnectionString)
        End Function
    End Class
End Namespace
