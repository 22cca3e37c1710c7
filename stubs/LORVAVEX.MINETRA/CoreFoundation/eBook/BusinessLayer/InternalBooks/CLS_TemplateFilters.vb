' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters:
' a template's named selection filter (dbFILTROS) with its variable fields (dbFILTROS_DET).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_TemplateFilters
        Public Property FilterId As Integer
        Public Property FilterDescription As String = ""
        Public Property TemplateId As Integer
        Public Property FilterSelection As String = ""
        Public Property FilterCollection As New List(Of CLS_TemplateFilters_Detail)

        Private Shared Sub EnsureTables()
            If Not TableExists("dbFILTROS", "") Then Exec("create table dbFILTROS (ID_FILTRO int not null primary key, DESCRIPCION nvarchar(400), CVE_DOC int, SELECCION nvarchar(max))", "")
            If Not TableExists("dbFILTROS_DET", "") Then Exec("create table dbFILTROS_DET (ID_FILTRO int not null, VARIABLE nvarchar(100), CAMPO nvarchar(100), DESCRIPCION nvarchar(400), TIPO nvarchar(50), SECCION nvarchar(10), OPERADOR nvarchar(20), CONCATENA nvarchar(10), VALOR nvarchar(400), PREGUNTA bit, OBLIGATORIO bit)", "")
        End Sub

        ''' <summary>The filters matching the criteria's description, id and template (each where given), with their fields.</summary>
        Public Shared Function FindBy(criteria As CLS_TemplateFilters) As List(Of CLS_TemplateFilters)
            EnsureTables()
            Dim r As New List(Of CLS_TemplateFilters)
            For Each h As DataRow In Table("select * from dbFILTROS where (@p0 = '' or DESCRIPCION = @p0) and (@p1 = 0 or ID_FILTRO = @p1) and (@p2 = 0 or CVE_DOC = @p2)", "",
                                           If(criteria.FilterDescription, ""), criteria.FilterId, criteria.TemplateId).Rows
                Dim f As New CLS_TemplateFilters With {.FilterId = CInt(h("ID_FILTRO")), .FilterDescription = Convert.ToString(h("DESCRIPCION")),
                    .TemplateId = CInt(h("CVE_DOC")), .FilterSelection = Convert.ToString(h("SELECCION"))}
                For Each d As DataRow In Table("select * from dbFILTROS_DET where ID_FILTRO = @p0", "", f.FilterId).Rows
                    f.FilterCollection.Add(New CLS_TemplateFilters_Detail With {.VariableName = Convert.ToString(d("VARIABLE")), .FieldName = Convert.ToString(d("CAMPO")),
                        .FieldDescription = Convert.ToString(d("DESCRIPCION")), .FieldBookType = Convert.ToString(d("TIPO")), .SectionType = Convert.ToString(d("SECCION")),
                        .Operator = Convert.ToString(d("OPERADOR")), .Concatena = Convert.ToString(d("CONCATENA")), .DefValue = Convert.ToString(d("VALOR")),
                        .Ask = CBool(d("PREGUNTA")), .Obligatorio = CBool(d("OBLIGATORIO"))})
                Next
                r.Add(f)
            Next
            Return r
        End Function

        ''' <summary>Stores the filter and its fields (a new filter when FilterId is 0); returns FilterId.</summary>
        Public Function Save() As Integer
            EnsureTables()
            If FilterId <= 0 Then FilterId = NextId("dbFILTROS", "ID_FILTRO", "")
            Exec("delete from dbFILTROS_DET where ID_FILTRO = @p0; delete from dbFILTROS where ID_FILTRO = @p0", "", FilterId)
            Exec("insert into dbFILTROS values (@p0, @p1, @p2, @p3)", "", FilterId, FilterDescription, TemplateId, FilterSelection)
            For Each d In If(FilterCollection, New List(Of CLS_TemplateFilters_Detail))
                Exec("insert into dbFILTROS_DET values (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10)", "", FilterId, d.VariableName, d.FieldName,
                     d.FieldDescription, d.FieldBookType, d.SectionType, d.Operator, d.Concatena, d.DefValue, d.Ask, d.Obligatorio)
            Next
            Return FilterId
        End Function
    End Class
End Namespace
