' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegratorPage_Info (a page of a capture wizard).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_IntegratorPage_Info
        Public Enum ePageType
            Capture
            FORM
        End Enum
        Public Enum eRelationType
            OneToOne
            OneToMany
            ONE_TO_ONE
            PARENT_CHILD
        End Enum
        ''' <summary>A field of the page's book filled from a field of the parent row.</summary>
        Public Class CLS_FieldRelation_Info
            Public Property ParentFieldName As String = ""
            Public Property FieldName As String = ""
        End Class
        Public Property Id As Integer
        Public Property ConfigurationKey As String = ""
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property BookName As String = ""
        Public Property ViewKey As String = ""
        Public Property OrderIndex As Integer
        Public Property PageType As ePageType
        Public Property RelationType As eRelationType
        Public Property FieldsRelations As New List(Of CLS_FieldRelation_Info)
    End Class
End Namespace
