' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegratorConfig_BAL (the capture wizard (integrador)).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_IntegratorConfig_BAL
        Public Property ConnectionString As String = ""

        ''' <summary>Verifies the framework tables the capture wizard (integrador) rests on.</summary>
        Public Sub VerifyIntegratorPermits()
            EnsureCatalog(ConnectionString)
        End Sub

        ''' <summary>The id of the configuration of this key, 0 when there is none.</summary>
        Public Function GetId(key As String) As Integer
            Dim c = Load("[Key] = @p0", key)
            Return If(c Is Nothing, 0, c.Id)
        End Function

        Public Function GetIntegratorConfig(id As Integer) As EntityObjects.InternalBooks.CLS_IntegratorConfig_Info
            Return Load("Id = @p0", id)
        End Function

        Private Function Load(where As String, value As Object) As EntityObjects.InternalBooks.CLS_IntegratorConfig_Info
            EntityRows.Ensure("dbINTEGRADOR_CONFIG", GetType(EntityObjects.InternalBooks.CLS_IntegratorConfig_Info), "Id int not null primary key", ConnectionString)
            Return EntityRows.Load(Of EntityObjects.InternalBooks.CLS_IntegratorConfig_Info)("dbINTEGRADOR_CONFIG", where, ConnectionString, value).FirstOrDefault()
        End Function

        ''' <summary>Stores the configuration (new when its Id is 0); returns its id.</summary>
        Public Function Save(config As EntityObjects.InternalBooks.CLS_IntegratorConfig_Info) As Integer
            Return EntityRows.Save("dbINTEGRADOR_CONFIG", config, ConnectionString)
        End Function
    End Class
End Namespace
