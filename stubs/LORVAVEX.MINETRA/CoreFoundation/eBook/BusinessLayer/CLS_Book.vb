' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book: finds books and
' creates/verifies them as real tables (the header and detail tables its structure names, else dbENC<id>/dbDET<id>) registered in dbCONF_BLOQ and dbMAESTRA.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Class CLS_Book
        Public Property ConnectionString As String = ""

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Private Const BookSelect As String = "select b.CVE_BLOQ, b.DES_BLOQ, b.DESCRIPCION, b.ESTATUS, b.FOL_INI, b.FOL_ACT, b.CVE_DOC, b.ENSAMBLADO, b.USUARIO, m.TAB_ENC, m.TAB_DET from dbCONF_BLOQ b left outer join dbMAESTRA m on (b.CVE_BLOQ = m.CVE_BLOQ) "

        Public Function GetBook(bookName As String) As CLS_BookInfo
            EnsureCatalog(ConnectionString)
            Return ToInfo(Table(BookSelect & "where b.DES_BLOQ = @p0", ConnectionString, bookName))
        End Function

        Public Function GetBook(bookId As Integer) As CLS_BookInfo
            EnsureCatalog(ConnectionString)
            Return ToInfo(Table(BookSelect & "where b.CVE_BLOQ = @p0", ConnectionString, bookId))
        End Function

        Private Shared Function ToInfo(t As DataTable) As CLS_BookInfo
            If t.Rows.Count = 0 Then Return Nothing
            Dim r = t.Rows(0)
            Return New CLS_BookInfo With {
                .Id = CInt(r("CVE_BLOQ")), .Name = Convert.ToString(r("DES_BLOQ")), .Description = Convert.ToString(r("DESCRIPCION")),
                .Status = If(Convert.ToString(r("ESTATUS")) = "A", CLS_BookInfo.eStatus.Active, If(Convert.ToString(r("ESTATUS")) = "I", CLS_BookInfo.eStatus.Inactive, CLS_BookInfo.eStatus.Draft)),
                .InitialFolio = If(IsDBNull(r("FOL_INI")), 1, CInt(r("FOL_INI"))), .ActualFolio = If(IsDBNull(r("FOL_ACT")), 1, CInt(r("FOL_ACT"))),
                .TemplateId = If(IsDBNull(r("CVE_DOC")), 0, CInt(r("CVE_DOC"))), .ModuleName = Convert.ToString(r("ENSAMBLADO")),
                .IsForModule = Convert.ToString(r("ENSAMBLADO")) <> "", .LastUser = Convert.ToString(r("USUARIO")),
                .HeaderTableName = Convert.ToString(r("TAB_ENC")), .DetailTableName = Convert.ToString(r("TAB_DET"))}
        End Function

        ''' <summary>The book's id, 0 when there is no book of that name.</summary>
        Public Function GetId(bookName As String) As Integer
            Dim b = GetBook(bookName)
            Return If(b Is Nothing, 0, b.Id)
        End Function

        ''' <summary>The id of the book of this name or of this header table.</summary>
        Public Function GetBookId(bookName As String) As Integer
            EnsureCatalog(ConnectionString)
            Dim o = Scalar("select max(b.CVE_BLOQ) from dbCONF_BLOQ b left outer join dbMAESTRA m on (b.CVE_BLOQ = m.CVE_BLOQ) where b.DES_BLOQ = @p0 or m.TAB_ENC = @p0", ConnectionString, bookName)
            Return If(o Is Nothing OrElse IsDBNull(o), 0, CInt(o))
        End Function

        Public Function ChkifBookExists(bookName As String) As Boolean
            Return GetId(bookName) > 0
        End Function

        ''' <summary>Creates the book when it is missing; otherwise adds the template fields and columns it lacks. Returns the number of changes.</summary>
        Public Function VerifyBookStruct(struct As CLS_BookStructure) As Integer
            Dim info = struct.Book
            Dim existing = GetBook(info.Name)
            If existing Is Nothing Then
                CreateBook(struct)
                Return 1
            End If
            info.Id = existing.Id
            info.TemplateId = existing.TemplateId
            info.HeaderTableName = existing.HeaderTableName
            info.DetailTableName = existing.DetailTableName
            Dim stored As New CLS_Template()
            stored.Load(existing.TemplateId, ConnectionString)
            Dim changes = 0
            For Each f In struct.Template.Fields
                If stored.Fields.Any(Function(s) String.Equals(s.FieldName, f.FieldName, StringComparison.OrdinalIgnoreCase) AndAlso s.SectionType = f.SectionType) Then Continue For
                stored.InsertField(f, ConnectionString)
                changes += 1
            Next
            changes += AddColumns(existing.HeaderTableName, struct.Template.Fields.Where(Function(f) f.SectionType <> "D"c))
            changes += AddColumns(existing.DetailTableName, struct.Template.Fields.Where(Function(f) f.SectionType = "D"c))
            Return changes
        End Function

        ''' <summary>Creates or verifies the book; returns its id, isNew tells whether it was created.</summary>
        Public Function VerifyBookStruct(struct As CLS_BookStructure, ByRef isNew As Boolean) As Integer
            isNew = GetBook(struct.Book.Name) Is Nothing
            VerifyBookStruct(struct)
            Return struct.Book.Id
        End Function

        Public Function VerifyBookStruct(book As CLS_BookInfo, template As CLS_Template, ByRef isNew As Boolean) As Integer
            Return VerifyBookStruct(New CLS_BookStructure(book.ModuleName, book, book.Description, template), isNew)
        End Function

        Private Function AddColumns(tableName As String, fields As IEnumerable(Of CLS_Template_Fields)) As Integer
            If String.IsNullOrEmpty(tableName) Then Return 0
            Dim have = Columns(tableName, ConnectionString)
            Dim n = 0
            For Each f In fields
                If have.Contains(f.FieldName) OrElse Reserved(f.FieldName) Then Continue For
                Exec(String.Format("alter table {0} add [{1}] {2} null", tableName, f.FieldName, f.SqlType()), ConnectionString)
                have.Add(f.FieldName)
                n += 1
            Next
            Return n
        End Function

        ''' <summary>Registers the book and its template, and creates its header and detail tables. Returns the book id.</summary>
        Public Function CreateBook(struct As CLS_BookStructure) As Integer
            EnsureCatalog(ConnectionString)
            Dim info = struct.Book
            Dim tpl = struct.Template
            If String.IsNullOrEmpty(tpl.Description) Then tpl.Description = info.Name
            info.TemplateId = tpl.Insert(ConnectionString)
            info.Id = NextId("dbCONF_BLOQ", "CVE_BLOQ", ConnectionString)
            tpl.BookId = info.Id
            If String.IsNullOrEmpty(info.HeaderTableName) Then info.HeaderTableName = "dbENC" & info.Id
            If String.IsNullOrEmpty(info.DetailTableName) Then info.DetailTableName = "dbDET" & info.Id
            Exec("insert into dbCONF_BLOQ (CVE_BLOQ, DES_BLOQ, DESCRIPCION, ESTATUS, FOL_INI, FOL_ACT, CVE_DOC, ENSAMBLADO, USUARIO) values (@p0, @p1, @p2, 'A', @p3, @p4, @p5, @p6, @p7)",
                 ConnectionString, info.Id, info.Name, If(String.IsNullOrEmpty(info.Description), struct.Description, info.Description),
                 info.InitialFolio, Math.Max(info.ActualFolio, info.InitialFolio), info.TemplateId, struct.AssemblyName, info.LastUser)
            Exec("insert into dbMAESTRA (CVE_BLOQ, TAB_ENC, TAB_DET) values (@p0, @p1, @p2)", ConnectionString, info.Id, info.HeaderTableName, info.DetailTableName)
            Dim cols = Function(sec As Func(Of CLS_Template_Fields, Boolean)) String.Concat(tpl.Fields.Where(sec).GroupBy(Function(f) f.FieldName.ToUpperInvariant()).Select(Function(g) String.Format(", [{0}] {1} null", g.First().FieldName, g.First().SqlType())))
            Exec(String.Format("create table {0} (CVE_ENC int identity(1,1) not null primary key, NUM_DOC int null, CVE_BLOQ int null, USUARIO nvarchar(100) null, ULTIMOUSR nvarchar(100) null, FECHA datetime null, FHA_ALTA datetime null, FHA_CAMBIO datetime null{1})",
                               info.HeaderTableName, cols(Function(f) f.SectionType <> "D"c AndAlso Not Reserved(f.FieldName))), ConnectionString)
            Exec(String.Format("create table {0} (idDet int identity(1,1) not null primary key, CVE_ENC int null, NUM_DOC int null, RENGLON int null, cont_det int null{1})",
                               info.DetailTableName, cols(Function(f) f.SectionType = "D"c AndAlso Not Reserved(f.FieldName))), ConnectionString)
            Return info.Id
        End Function

        ''' <summary>The columns every book table has.</summary>
        Friend Shared Function Reserved(name As String) As Boolean
            Return {"CVE_ENC", "idDet", "NUM_DOC", "CVE_BLOQ", "USUARIO", "FECHA", "FHA_ALTA", "FHA_CAMBIO", "RENGLON"}.Contains(name, StringComparer.OrdinalIgnoreCase)
        End Function

        Public Function GetBookName(bookId As Integer) As String
            Dim b = GetBook(bookId)
            Return If(b Is Nothing, "", b.Name)
        End Function

        ''' <summary>Registers the book (a new id when its Id is 0) under its template, with its header and detail table names; returns its id.</summary>
        Public Function Save(info As CLS_BookInfo) As Integer
            EnsureCatalog(ConnectionString)
            If info.Id <= 0 Then info.Id = NextId("dbCONF_BLOQ", "CVE_BLOQ", ConnectionString)
            info.HeaderTableName = "dbENC" & info.Id
            info.DetailTableName = "dbDET" & info.Id
            Exec("delete from dbCONF_BLOQ where CVE_BLOQ = @p0", ConnectionString, info.Id)
            Exec("delete from dbMAESTRA where CVE_BLOQ = @p0", ConnectionString, info.Id)
            Exec("insert into dbCONF_BLOQ (CVE_BLOQ, DES_BLOQ, DESCRIPCION, ESTATUS, FOL_INI, FOL_ACT, CVE_DOC, ENSAMBLADO, USUARIO) values (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)",
                 ConnectionString, info.Id, info.Name, info.Description, If(info.Status = CLS_BookInfo.eStatus.Inactive, "I", If(info.Status = CLS_BookInfo.eStatus.Draft, "D", "A")),
                 info.InitialFolio, Math.Max(info.ActualFolio, info.InitialFolio), info.TemplateId, info.ModuleName, info.LastUser)
            Exec("insert into dbMAESTRA (CVE_BLOQ, TAB_ENC, TAB_DET) values (@p0, @p1, @p2)", ConnectionString, info.Id, info.HeaderTableName, info.DetailTableName)
            Return info.Id
        End Function

        ''' <summary>Creates the book's header and detail tables with its template's fields; returns the number of tables created.</summary>
        Public Function CreateNormalBookTables(info As CLS_BookInfo) As Integer
            Dim tpl As New CLS_Template
            tpl.Load(info.TemplateId, ConnectionString)
            Return CreateTables(GetBook(info.Id), tpl.Fields)
        End Function

        ''' <summary>Creates the book's header and detail tables with only the columns every book has.</summary>
        Public Function CreateBookTablesOnlyFixedFields(bookId As Integer) As Boolean
            Dim b = GetBook(bookId)
            If b Is Nothing Then Return False
            CreateTables(b, New List(Of CLS_Template_Fields))
            Return True
        End Function

        Private Function CreateTables(b As CLS_BookInfo, fields As List(Of CLS_Template_Fields)) As Integer
            Dim cols = Function(detail As Boolean) String.Concat(fields.Where(Function(f) (f.SectionType = "D"c) = detail AndAlso Not Reserved(f.FieldName)).GroupBy(Function(f) f.FieldName.ToUpperInvariant()).Select(Function(g) String.Format(", [{0}] {1} null", g.First().FieldName, g.First().SqlType())))
            Dim n = 0
            If Not TableExists(b.HeaderTableName, ConnectionString) Then
                Exec(String.Format("create table {0} (CVE_ENC int identity(1,1) not null primary key, NUM_DOC int null, CVE_BLOQ int null, USUARIO nvarchar(100) null, ULTIMOUSR nvarchar(100) null, FECHA datetime null, FHA_ALTA datetime null, FHA_CAMBIO datetime null{1})", b.HeaderTableName, cols(False)), ConnectionString)
                n += 1
            End If
            If Not TableExists(b.DetailTableName, ConnectionString) Then
                Exec(String.Format("create table {0} (idDet int identity(1,1) not null primary key, CVE_ENC int null, NUM_DOC int null, RENGLON int null, cont_det int null{1})", b.DetailTableName, cols(True)), ConnectionString)
                n += 1
            End If
            Return n
        End Function
        ''' <summary>NUM_DOC of the first document of the book matching the filter, 0 when none.</summary>
        Public Function GetNumDocFromFilter(bookId As Integer, filter As String) As Integer
            Dim b = GetBook(bookId)
            If b Is Nothing Then Return 0
            Dim o = Scalar(String.Format("select min(NUM_DOC) from {0} where NUM_DOC > 0 and ({1})", b.HeaderTableName, filter), ConnectionString)
            Return If(o Is Nothing OrElse IsDBNull(o), 0, CInt(o))
        End Function
        ''' <summary>The books as the lookups list them: cve_bloq (the id), des_bloq (the name) and descripcion, by name.</summary>
        Public Function GetBookSimpleReport() As DataTable
            EnsureCatalog(ConnectionString)
            Return Table("select CVE_BLOQ as cve_bloq, DES_BLOQ as des_bloq, DESCRIPCION as descripcion from dbCONF_BLOQ order by DES_BLOQ", ConnectionString)
        End Function
    End Class
End Namespace
