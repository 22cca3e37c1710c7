' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure (a book a part declares).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Class CLS_BookStructure
        Public Enum eTipoTransporte
            TRANSPORTE_AUTOTRANSPORTE
            TRANSPORTE_MARITIMO
            TRANSPORTE_AEREO
        End Enum

        Public Property AssemblyName As String
        Public Property Book As CLS_BookInfo
        Public Property Description As String
        Public Property Template As CLS_Template

        Public Sub New(assemblyName As String, book As CLS_BookInfo, description As String, template As CLS_Template)
            Me.AssemblyName = assemblyName
            Me.Book = book
            Me.Description = description
            Me.Template = template
        End Sub
    End Class
End Namespace
