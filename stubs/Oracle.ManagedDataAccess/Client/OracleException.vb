' Stand-in for Oracle.ManagedDataAccess.Client.OracleException: the error the stand-in connection raises.
Namespace Oracle.ManagedDataAccess.Client
    Public Class OracleException
        Inherits System.Data.Common.DbException

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
