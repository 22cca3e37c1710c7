' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters: a saved
' filter of a book's template (its selection and the detail rows that ask for its variables), kept in dbTEMPLATE_FILTERS(_DET).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_TemplateFilters
        Private Const Head As String = "dbTEMPLATE_FILTERS", Det As String = "dbTEMPLATE_FILTERS_DET"
        Public Property FilterId As Integer
        Public Property TemplateId As Integer
        Public Property FilterDescription As String = ""
        Public Property FilterSelection As String = ""
        Public Property ModifiedQuery As Boolean
        Public Property FilterCollection As New List(Of CLS_TemplateFilters_Detail)

        Private Shared Sub Ensure()
            If Not TableExists(Head, "") Then Exec("create table " & Head & " (FILTER_ID int not null primary key, CVE_DOC int, DESCRIPCION nvarchar(400), SELECCION nvarchar(max), MODIFICADO int)", "")
            EntityRows.Ensure(Det, GetType(CLS_TemplateFilters_Detail), "FILTER_ID int not null, RENGLON int not null", "")
        End Sub

        ''' <summary>The saved filters with the criteria's description (and template, when given), with their details.</summary>
        Public Shared Function FindBy(criteria As CLS_TemplateFilters) As List(Of CLS_TemplateFilters)
            Ensure()
            Dim r As New List(Of CLS_TemplateFilters)
            For Each row As DataRow In Table("select * from " & Head & " where (@p0 = '' or DESCRIPCION = @p0) and (@p1 = 0 or CVE_DOC = @p1) order by FILTER_ID", "",
                                             If(criteria.FilterDescription, ""), criteria.TemplateId).Rows
                Dim f As New CLS_TemplateFilters With {.FilterId = CInt(row("FILTER_ID")), .TemplateId = CInt(row("CVE_DOC")), .FilterDescription = CStr(row("DESCRIPCION")),
                    .FilterSelection = Convert.ToString(row("SELECCION")), .ModifiedQuery = CInt(row("MODIFICADO")) <> 0}
                f.FilterCollection = EntityRows.Load(Of CLS_TemplateFilters_Detail)(Det, "FILTER_ID = @p0 order by RENGLON", "", f.FilterId)
                r.Add(f)
            Next
            Return r
        End Function

        ''' <summary>Stores the filter with its details (replacing the stored one of the same id); returns its id.</summary>
        Public Function Save() As Integer
            Ensure()
            If FilterId <= 0 Then FilterId = NextId(Head, "FILTER_ID", "")
            Exec("delete from " & Head & " where FILTER_ID = @p0; delete from " & Det & " where FILTER_ID = @p0", "", FilterId)
            Exec("insert into " & Head & " (FILTER_ID, CVE_DOC, DESCRIPCION, SELECCION, MODIFICADO) values (@p0, @p1, @p2, @p3, @p4)", "",
                 FilterId, TemplateId, FilterDescription, FilterSelection, If(ModifiedQuery, 1, 0))
            If FilterCollection IsNot Nothing Then
                For i = 0 To FilterCollection.Count - 1
                    EntityRows.Insert(Det, "FILTER_ID, RENGLON", {CObj(FilterId), CObj(i)}, FilterCollection(i), "")
                Next
            End If
            Return FilterId
        End Function
    End Class
End Namespace
