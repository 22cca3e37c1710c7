' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate: the
' e-mail templates, kept by name as rows of dbEmailTemplate.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_EmailTemplate
        Private Const TableName As String = "dbEmailTemplate"
        Public Property ConnectionString As String = ""

        ''' <summary>The template of this name, Nothing when there is none.</summary>
        Public Function GetEmailTemplate(name As String) As CLS_EmailTemplateInfo
            Ensure(TableName, GetType(CLS_EmailTemplateInfo), "Id int not null primary key", ConnectionString)
            Return Load(Of CLS_EmailTemplateInfo)(TableName, "Name = @p0", ConnectionString, name).FirstOrDefault()
        End Function

        ''' <summary>Stores the template (replacing the one of the same name); returns its Id.</summary>
        Public Function Save(info As CLS_EmailTemplateInfo) As Integer
            Dim stored = GetEmailTemplate(info.Name)
            If info.Id <= 0 AndAlso stored IsNot Nothing Then info.Id = stored.Id
            Return EntityRows.Save(TableName, info, ConnectionString)
        End Function
    End Class
End Namespace
