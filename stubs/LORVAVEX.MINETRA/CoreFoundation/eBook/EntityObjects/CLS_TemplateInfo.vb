' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TemplateInfo (the kinds of book templates).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
    Public Class CLS_TemplateInfo
        Public Enum eType
            eBook
            Facturas
            FUNCTIONAL
            Modulo
            TimBook
        End Enum
    End Class
End Namespace
