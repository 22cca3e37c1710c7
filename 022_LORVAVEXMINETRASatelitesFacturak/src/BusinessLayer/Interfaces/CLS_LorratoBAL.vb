Namespace BusinessLayer.Interfaces
''' <summary>
''' Thin pass-through to the data layer. A new DAO is created on every call, so no state is kept
''' between calls.
''' </summary>
Public Class CLS_LorratoBAL
    Private _LorratoDAO As DataLayer.CLS_LorratoDAO

#Region "Metodos Publicos"

    ''' <summary>
    ''' Obtiene el Layot de la Interfaz Lorrato y los Arma retorna un Datatable
    ''' </summary>
    ''' <param name="FechaInicial"></param>
    ''' <param name="FechaFinal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLayoutFromReceived(ByVal FechaInicial As Date, ByVal FechaFinal As Date) As DataTable
        Try
            _LorratoDAO = New DataLayer.CLS_LorratoDAO
            Return _LorratoDAO.GetLayoutFromReceived(FechaInicial, FechaFinal)
        Catch ex As Exception
            Throw ex
        End Try
    End Function


#End Region


End Class
End Namespace
