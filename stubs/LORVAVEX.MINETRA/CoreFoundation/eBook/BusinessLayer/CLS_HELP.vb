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
    End Class
End Namespace
