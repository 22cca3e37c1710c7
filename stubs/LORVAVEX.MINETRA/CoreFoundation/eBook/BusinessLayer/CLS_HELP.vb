' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_HELP (the helps: lookup lists over a book's table).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
    Public Class CLS_HELP
        Inherits DataLayer.CLS_HELP

        ''' <summary>The id of the help with this description, 0 when there is none.</summary>
        Public Function GetHelpId(description As String) As Integer
            Dim found = FindBy(New CLS_TabEstInfo With {.Description = description})
            Return If(found.Count = 0, 0, found(0).Id)
        End Function

        ''' <summary>Stores the help (new when its Id is 0) and returns its id.</summary>
        Public Function Save(help As CLS_TabEstInfo) As Integer
            If help.Id <= 0 Then Return Insert(help)
            Update(help)
            Return help.Id
        End Function
        ''' <summary>The rows the help lists: its table's rows under the filter (a where condition, all rows when empty); Nothing
        ''' when there is no help.</summary>
        Public Function GetHelpTable(help As CLS_TabEstInfo, filter As String) As DataTable
            If help Is Nothing OrElse String.IsNullOrEmpty(help.TableName) Then Return Nothing
            Return Table(String.Format("select * from {0}{1}", help.TableName, If(String.IsNullOrWhiteSpace(filter), "", " where " & filter)), ConnectionString)
        End Function
    End Class
End Namespace
