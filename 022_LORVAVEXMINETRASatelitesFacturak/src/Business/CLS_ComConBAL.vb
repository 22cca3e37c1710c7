' Registers the companies book and reads its rows back as RFC and connection pairs.
' GetBookStructure defines the two columns under the names in CLS_CompConInfo.Fields, and
' GetEntityObjects selects those same columns. Renaming a field there changes both the template
' and the query. ConnectionString must point at the database holding the book before
' GetEntityObjects is called.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports FN = LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_CompConInfo.Fields

Namespace Business
    ''' <summary>
    ''' Zalrevik companies (book gComCon): the RFC of each company whose CFDI are its own and the connection
    ''' string of its database. An imported CFDI is an issued invoice when its issuer's RFC is one of them.
    ''' </summary>
    Public Class CLS_ComConBAL
        Public Const BookName As String = "gComCon"

        ''' <summary>
        ''' Defaults to the system connection string when the global configuration is loaded,
        ''' otherwise to an empty string; a caller can set another database.
        ''' </summary>
        Public Property ConnectionString As String = If(LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, "")

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim book As New CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
                .Name = BookName, .HeaderTableName = BookName, .IsForModule = True, .Description = "Compañías"}
            Dim fields As New CLS_Template_Field_Collection From {
                New CLS_Template_Fields With {.FieldName = FN.RFC, .FieldType = "TEXTO", .Length = 13, .Description = "RFC", .isMandatory = True, .SectionType = "E"c, .Coord_X = 5, .Coord_Y = 5, .TabIndex = 0},
                New CLS_Template_Fields With {.FieldName = FN.Conn, .FieldType = "TEXTO", .Length = 500, .Description = "Cadena de conexión", .SectionType = "E"c, .Coord_X = 5, .Coord_Y = 30, .TabIndex = 1}}
            Return New CLS_BookStructure(AssemblyName, book, book.Description, New CLS_Template With {.Description = BookName, .Fields = fields, .Version = "1.0.0.0"})
        End Function

        ''' <summary>The companies (rows with NUM_DOC above 0).</summary>
        Public Function GetEntityObjects() As List(Of CLS_CompConInfo)
            ' The table name is resolved against the same ConnectionString the query uses, so both
            ' go to one database.
            Dim table As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            ' Table and column names are put into the SQL text with String.Format; no parameters
            ' are involved.
            Dim dt = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("select {0}, {1} from {2} where NUM_DOC > 0", FN.RFC, FN.Conn, table), ConnectionString)
            ' ToString turns a DBNull into an empty string, so a company without a connection
            ' string yields Conn = "" and does not fail.
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) New CLS_CompConInfo With {.RFC = r(FN.RFC).ToString(), .Conn = r(FN.Conn).ToString()}).ToList()
        End Function
    End Class
End Namespace
