' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template (a book's template: its fields).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Class CLS_Template
        Public Property Id As Integer
        Public Property BookId As Integer
        Public Property Description As String = ""
        Public Property Version As String = ""
        Public Property ParentTemplate As Integer
        Public Property Fields As New CLS_Template_Field_Collection
        Public Property ConnectionString As String = ""

        Public Sub New()
        End Sub

        ''' <summary>Loads the template stored under this id (dbCONF_DOC) with its fields (dbDOC_CVE02).</summary>
        Public Sub New(templateId As Integer)
            Load(templateId, "")
        End Sub

        ''' <summary>Loads the template of the book of this name.</summary>
        Public Sub New(bookName As String)
            Dim book = New CLS_Book().GetBook(bookName)
            If book IsNot Nothing Then Load(book.TemplateId, "") : Return
            ' No book of that name: the name is a view's (a template stored under its description).
            EnsureCatalog("")
            Dim id = Scalar("select max(CVE_DOC) from dbCONF_DOC where DESC_DOC = @p0", "", bookName)
            If id IsNot Nothing AndAlso Not IsDBNull(id) Then Load(CInt(id), "")
        End Sub

        Friend Sub Load(templateId As Integer, connectionString As String)
            Me.ConnectionString = connectionString
            EnsureCatalog(connectionString)
            Dim t = Table("select CVE_DOC, DESC_DOC, VERSION, PLANTILLAPADRE from dbCONF_DOC where CVE_DOC = @p0", connectionString, templateId)
            If t.Rows.Count = 0 Then Return
            Id = templateId
            Description = Convert.ToString(t.Rows(0)("DESC_DOC"))
            Version = Convert.ToString(t.Rows(0)("VERSION"))
            ParentTemplate = If(IsDBNull(t.Rows(0)("PLANTILLAPADRE")), 0, CInt(t.Rows(0)("PLANTILLAPADRE")))
            Fields = New CLS_Template_Field_Collection
            For Each r As DataRow In Table("select * from dbDOC_CVE02 where CVE_DOC = @p0 order by TAB_INDEX, ID_CVE02", connectionString, templateId).Rows
                Fields.Add(New CLS_Template_Fields With {
                    .Id = CInt(r("ID_CVE02")), .TemplateId = templateId, .SectionType = CChar(Convert.ToString(r("TIPO_SEC")) & "E"),
                    .FieldName = Convert.ToString(r("NOM_COL")), .Description = Convert.ToString(r("NOMBRE")), .FieldType = Convert.ToString(r("TIPO")),
                    .Length = Int(r("LONGITUD")), .Letter = Convert.ToString(r("LETRA")), .isMandatory = Int(r("OBLIGATORIO")) <> 0,
                    .Read_Only = Int(r("SOLO_LECTURA")) <> 0, .Coord_X = Int(r("COORD_X")), .Coord_Y = Int(r("COORD_Y")), .Width = Int(r("ANCHO")),
                    .TabIndex = Int(r("TAB_INDEX")), .HelpId = Int(r("TAB_ID")), .Hide = Int(r("VISIBLE")) = 0,
                    .BindingField = If(r.Table.Columns.Contains("CMP_BINDING"), Convert.ToString(r("CMP_BINDING")), ""), .BindingTable = If(r.Table.Columns.Contains("TAB_BNG"), Int(r("TAB_BNG")), 0),
                    .Formula = If(r.Table.Columns.Contains("FORMULA"), Convert.ToString(r("FORMULA")), ""), .isTotalizable = r.Table.Columns.Contains("TOTALIZABLE") AndAlso Int(r("TOTALIZABLE")) <> 0})
            Next
            ' Text fields the parts' own SQL keeps in dbDOC_GRL01 (FixCFDIv40) are the template's too.
            For Each r As DataRow In Table("select * from dbDOC_GRL01 where CVE_DOC = @p0", connectionString, templateId).Rows
                Fields.Add(New CLS_Template_Fields With {.TemplateId = templateId, .SectionType = CChar(Convert.ToString(r("TIPO_SEC")) & "E"),
                    .FieldName = Convert.ToString(r("NOMBRE")), .Description = Convert.ToString(r("DATO_GEN")), .FieldType = "TEXTO", .Length = Int(r("LONGITUD")),
                    .Coord_X = Int(r("COORD_X")), .Coord_Y = Int(r("COORD_Y")), .Width = Int(r("ANCHO")), .HelpId = Int(r("C_DATO")), .InGrl01 = True})
            Next
        End Sub

        Private Shared Function Int(o As Object) As Integer
            Return If(o Is Nothing OrElse IsDBNull(o), 0, CInt(o))
        End Function

        ''' <summary>Saves a new template row with its fields and returns its id.</summary>
        Friend Function Insert(connectionString As String) As Integer
            EnsureCatalog(connectionString)
            Id = NextId("dbCONF_DOC", "CVE_DOC", connectionString)
            Exec("insert into dbCONF_DOC (CVE_DOC, DESC_DOC, VERSION, PLANTILLAPADRE) values (@p0, @p1, @p2, @p3)", connectionString, Id, Description, Version, ParentTemplate)
            For Each f In Fields
                InsertField(f, connectionString)
            Next
            Return Id
        End Function

        Friend Sub InsertField(f As CLS_Template_Fields, connectionString As String)
            f.TemplateId = Id
            f.Id = NextId("dbDOC_CVE02", "ID_CVE02", connectionString)
            Exec("insert into dbDOC_CVE02 (ID_CVE02, CVE_DOC, TIPO_SEC, CLAVE, NOM_COL, NOMBRE, TIPO, LONGITUD, LETRA, OBLIGATORIO, SOLO_LECTURA, COORD_X, COORD_Y, ANCHO, TAB_INDEX, TAB_ID, VISIBLE, CMP_BINDING, TAB_BNG, FORMULA, TOTALIZABLE) " &
                 "values (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18, @p19, @p20)", connectionString,
                 f.Id, Id, CStr(f.SectionType), f.FieldName, f.FieldName, f.Description, UCase(f.FieldType), f.Length, f.Letter, If(f.isMandatory, 1, 0),
                 If(f.Read_Only, 1, 0), f.Coord_X, f.Coord_Y, f.Width, f.TabIndex, f.HelpId, If(f.Hide, 0, 1), f.BindingField, f.BindingTable, f.Formula, If(f.isTotalizable, 1, 0))
        End Sub

        ''' <summary>The highest letter given to a field of this template.</summary>
        Public Function GetLastLetter() As String
            Return Fields.Select(Function(f) f.Letter).Where(Function(l) Not String.IsNullOrEmpty(l)).DefaultIfEmpty("").Max()
        End Function

        ''' <summary>The highest letter given to a field of the template stored under this id.</summary>
        Public Function GetLastLetter(templateId As Integer) As String
            Return New CLS_Template(templateId).GetLastLetter()
        End Function

        ''' <summary>The template's key in dbCONF_DOC (0 when none was loaded).</summary>
        Public ReadOnly Property Cve_Doc As Integer
            Get
                Return Id
            End Get
        End Property

        ''' <summary>Writes the template's description, version and parent back to dbCONF_DOC.</summary>
        Public Sub Update()
            Save()
        End Sub

        Public Property PnlHeight As Integer
        Public Property TemplateType As EntityObjects.CLS_TemplateInfo.eType

        ''' <summary>Stores the template (with its fields when new) and returns its id.</summary>
        Public Function Save() As Integer
            If Id <= 0 Then Return Insert(ConnectionString)
            Exec("update dbCONF_DOC set DESC_DOC = @p0, VERSION = @p1, PLANTILLAPADRE = @p2 where CVE_DOC = @p3", ConnectionString, Description, Version, ParentTemplate, Id)
            Return Id
        End Function
    End Class
End Namespace
