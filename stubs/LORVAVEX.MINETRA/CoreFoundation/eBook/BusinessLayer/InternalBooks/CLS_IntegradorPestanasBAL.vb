' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
' (the integrators' tabs, table dbINTEGRADOR_PESTANAS).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_IntegradorPestanasBAL
        Private Const TableName As String = "dbINTEGRADOR_PESTANAS"
        Public Property ConnectionString As String = ""

        ''' <summary>The tabs of the filter's integrator (IdConfiguracion) showing its book (BookId), each when given.</summary>
        Public Function FindBy(filter As CLS_IntegradorPestanasInfo) As List(Of CLS_IntegradorPestanasInfo)
            EntityRows.Ensure(TableName, GetType(CLS_IntegradorPestanasInfo), "Id int not null primary key", ConnectionString)
            Return EntityRows.Load(Of CLS_IntegradorPestanasInfo)(TableName, "(@p0 = '0' or IdConfiguracion = @p0) and (@p1 = '0' or BookId = @p1) order by Id", ConnectionString,
                                                                 CStr(filter.IdConfiguracion), CStr(filter.BookId))
        End Function

        ''' <summary>Stores the tab (new when its Id is 0); returns its id.</summary>
        Public Function Save(info As CLS_IntegradorPestanasInfo) As Integer
            Return EntityRows.Save(TableName, info, ConnectionString)
        End Function
    End Class
End Namespace
