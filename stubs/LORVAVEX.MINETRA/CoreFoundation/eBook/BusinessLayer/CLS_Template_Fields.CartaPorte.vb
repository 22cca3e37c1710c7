' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields (the members of a
' field's help that Carta Porte sets: the field whose value filters the help, and whether it picks several rows).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Partial Public Class CLS_Template_Fields
        ''' <summary>The field of this template whose value filters the help.</summary>
        Public Property ParentField As String = ""
        ''' <summary>The help's column that ParentField's value is compared with.</summary>
        Public Property FilterField As String = ""
        ''' <summary>The help picks several rows.</summary>
        Public Property Multiple As Boolean
    End Class
End Namespace
