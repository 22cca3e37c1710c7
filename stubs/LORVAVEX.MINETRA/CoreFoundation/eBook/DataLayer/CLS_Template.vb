' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Template: the data access of the
' templates (dbCONF_DOC, dbDOC_CVE02), the same rows as the business class CLS_Template. It is kept in a module so that files which
' import both layers still reach the business class by its bare name.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
    Public Module TemplateDataLayer
        Public Class CLS_Template
            Inherits eBOOK.BusinessLayer.CLS_Template

            Public Sub New()
            End Sub

            ''' <summary>Loads the template of the book of this name.</summary>
            Public Sub New(bookName As String)
                MyBase.New(bookName)
            End Sub
        End Class
    End Module
End Namespace
