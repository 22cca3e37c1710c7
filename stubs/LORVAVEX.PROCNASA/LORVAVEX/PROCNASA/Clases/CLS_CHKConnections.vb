' Stand-in for the maker's LORVAVEX.PROCNASA.Clases.CLS_CHKConnections: the shared eBook connection and
' transaction that SqlHelper commands join while the object is set in SqlHelper.CHKConnections.
Imports System.Data.SqlClient

Namespace LORVAVEX.PROCNASA.Clases
    Public Class CLS_CHKConnections
        Public Property ConnectionEbook As SqlConnection
        Public Property TransactionEbook As SqlTransaction

        ''' <summary>Opens the system (eBook) database of CONFIG and begins its transaction; leaves both Nothing when it can't connect.</summary>
        Public Sub StartConnectionsAndTransactions()
            Try
                Dim cn As New SqlConnection([GLOBAL].CONFIG.SystemConnectionString)
                cn.Open()
                ConnectionEbook = cn
                TransactionEbook = cn.BeginTransaction()
            Catch
                ConnectionEbook = Nothing
                TransactionEbook = Nothing
            End Try
        End Sub

        Public Sub CloseWithCommit()
            Close(True)
        End Sub

        Public Sub CloseWithRollBack()
            Close(False)
        End Sub

        Private Sub Close(Commit As Boolean)
            If TransactionEbook IsNot Nothing AndAlso TransactionEbook.Connection IsNot Nothing Then
                If Commit Then TransactionEbook.Commit() Else TransactionEbook.Rollback()
            End If
            If ConnectionEbook IsNot Nothing Then ConnectionEbook.Close()
            If DataAccess.SqlHelper.CHKConnections Is Me Then DataAccess.SqlHelper.CHKConnections = Nothing
        End Sub
    End Class
End Namespace
