' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL:
' the integrators (a book's capture console), kept by key (Clave) as rows of dbIntegradorConfig.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_IntegradorConfigBAL
        Private Const TableName As String = "dbIntegradorConfig"
        Public Property ConnectionString As String = ""

        ''' <summary>The integrator of this key, Nothing when there is none.</summary>
        Public Function GetEntityObject(clave As String) As CLS_IntegradorConfigInfo
            Ensure(TableName, GetType(CLS_IntegradorConfigInfo), "Id int not null primary key", ConnectionString)
            Return Load(Of CLS_IntegradorConfigInfo)(TableName, "Clave = @p0", ConnectionString, clave).FirstOrDefault()
        End Function

        ''' <summary>The id of the integrator of this key, 0 when there is none.</summary>
        Public Function GetId(clave As String) As Integer
            Dim i = GetEntityObject(clave)
            Return If(i Is Nothing, 0, i.Id)
        End Function

        ''' <summary>Stores the integrator (new when its Id is 0); returns its id.</summary>
        Public Function Save(info As CLS_IntegradorConfigInfo) As Integer
            Return EntityRows.Save(TableName, info, ConnectionString)
        End Function
    End Class
End Namespace
