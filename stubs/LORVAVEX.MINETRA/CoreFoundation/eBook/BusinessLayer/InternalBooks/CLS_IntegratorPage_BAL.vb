' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegratorPage_BAL
' (capture wizard pages, dbINTEGRADOR_PAGE, with their field relations in dbINTEGRADOR_REL).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_IntegratorPage_BAL
        Public Property ConnectionString As String = ""
        Private Const PageTable As String = "dbINTEGRADOR_PAGE", RelTable As String = "dbINTEGRADOR_REL"

        Private Sub Ensure()
            EntityRows.Ensure(PageTable, GetType(CLS_IntegratorPage_Info), "Id int not null primary key", ConnectionString)
            EntityRows.Ensure(RelTable, GetType(CLS_IntegratorPage_Info.CLS_FieldRelation_Info), "PageId int not null", ConnectionString)
        End Sub

        ''' <summary>The page of this name in the configuration, with its field relations; Nothing when there is none.</summary>
        Public Function GetPage(configurationKey As String, name As String) As CLS_IntegratorPage_Info
            Ensure()
            Dim page = EntityRows.Load(Of CLS_IntegratorPage_Info)(PageTable, "ConfigurationKey = @p0 and Name = @p1", ConnectionString, configurationKey, name).FirstOrDefault()
            If page IsNot Nothing Then page.FieldsRelations = EntityRows.Load(Of CLS_IntegratorPage_Info.CLS_FieldRelation_Info)(RelTable, "PageId = @p0", ConnectionString, page.Id)
            Return page
        End Function

        ''' <summary>Stores the page and its field relations; returns its id.</summary>
        Public Function Save(page As CLS_IntegratorPage_Info) As Integer
            Ensure()
            Dim id = EntityRows.Save(PageTable, page, ConnectionString)
            Exec("delete from " & RelTable & " where PageId = @p0", ConnectionString, id)
            For Each r In If(page.FieldsRelations, New List(Of CLS_IntegratorPage_Info.CLS_FieldRelation_Info))
                EntityRows.Insert(RelTable, "PageId", {CObj(id)}, r, ConnectionString)
            Next
            Return id
        End Function
    End Class
End Namespace
