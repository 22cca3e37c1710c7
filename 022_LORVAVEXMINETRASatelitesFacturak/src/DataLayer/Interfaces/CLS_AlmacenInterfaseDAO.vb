' Interface data access class built on CLS_GenericSQLInterfaseDAO, whose constructors either keep
' the base defaults or pass a SQL connection string to the base class.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.Tools

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace DataLayer.Interfaces
Public Class CLS_AlmacenInterfaseDAO
    Inherits CLS_GenericSQLInterfaseDAO

    Public Sub New()
    End Sub

    Public Sub New(ByVal SQLConnString As String)
        MyBase.New(SQLConnString)
    End Sub
    Public Sub ImportDocuments()
        Dim TextDocument As CLS_InterfaseGenericOperationInfo = Nothing
        Try
            If gSystemConfig IsNot Nothing Then
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
