' Forwards a date range to CLS_LorratoDAO and returns its DataTable unchanged; a new DAO is made
' on every call and kept in the field, and any exception is passed back to the caller.
Option Strict On
Option Explicit On

Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_InterfazContpaqBAL

Namespace BusinessLayer.Interfaces
    ''' <summary>
    ''' Business wrapper around CLS_LorratoDAO for the received-invoice export layout.
    ''' </summary>
    Public Class CLS_LorratoBAL

        Private _LorratoDAO As CLS_LorratoDAO


        Function GetLayoutFromReceived(ByVal FechaInicial As DateTime, ByVal FechaFinal As DateTime) As DataTable
            Try
                _LorratoDAO = New CLS_LorratoDAO()
                Return _LorratoDAO.GetLayoutFromReceived(FechaInicial, FechaFinal)

            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class
End Namespace
