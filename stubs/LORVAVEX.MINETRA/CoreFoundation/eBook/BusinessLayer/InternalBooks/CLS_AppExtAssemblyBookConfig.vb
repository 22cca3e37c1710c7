' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AppExtAssemblyBookConfig:
' the books each add-on assembly registered, table dbAPPEXT (ENSAMBLADO, CVE_BLOQ) of the eBook database.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_AppExtAssemblyBookConfig
        Public Property ConnectionString As String

        ''' <summary>Removes what the add-on registered; returns the rows removed.</summary>
        Public Function DeleteAssemblyInformation(programCode As String) As Integer
            If Not TableExists("dbAPPEXT", ConnectionString) Then Return 0
            Return Exec("delete from dbAPPEXT where ENSAMBLADO = @p0", ConnectionString, programCode)
        End Function

        ''' <summary>Whether the add-on of this program code has registered books here.</summary>
        Public Function SatelliteIsInstalled(programCode As String) As Boolean
            If Not TableExists("dbAPPEXT", ConnectionString) Then Return False
            Return CInt(Scalar("select count(*) from dbAPPEXT where ENSAMBLADO = @p0", ConnectionString, programCode)) > 0
        End Function

        ''' <summary>Registers the book as one of the add-on's books (once per book).</summary>
        Public Shared Sub RegisterBookStruct(assemblyName As String, bookId As Integer, bookStructure As CLS_BookStructure)
            Dim cs = BookDb.Cs("")
            If Not TableExists("dbAPPEXT", cs) Then Exec("create table dbAPPEXT (ENSAMBLADO nvarchar(200) not null, CVE_BLOQ int not null)", cs)
            If CInt(Scalar("select count(*) from dbAPPEXT where ENSAMBLADO = @p0 and CVE_BLOQ = @p1", cs, assemblyName, bookId)) > 0 Then Return
            Exec("insert into dbAPPEXT (ENSAMBLADO, CVE_BLOQ) values (@p0, @p1)", cs, assemblyName, bookId)
        End Sub
    End Class
End Namespace
