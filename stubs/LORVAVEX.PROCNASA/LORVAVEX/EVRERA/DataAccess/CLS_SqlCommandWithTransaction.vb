' Stand-in for the maker's LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction: the PROCNASA one under the EVRERA name.
Namespace LORVAVEX.EVRERA.DataAccess
    Public Class CLS_SqlCommandWithTransaction
        Inherits PROCNASA.DataAccess.CLS_SqlCommandWithTransaction
        Public Sub New(ConnectionString As String)
            MyBase.New(ConnectionString)
        End Sub
    End Class
End Namespace
