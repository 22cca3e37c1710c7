' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo
' (a tab of an integrator: a book shown beside the integrator's document, joined on RelationFieldName).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_IntegradorPestanasInfo
        Public Enum eRelationType
            OneToOne
            MasterDetail
        End Enum
        Public Property Id As Integer
        Public Property IdConfiguracion As Integer
        Public Property BookId As Integer
        Public Property OrderIndex As Integer
        Public Property PageName As String
        Public Property PageDescription As String
        Public Property RelationFieldName As String
        Public Property RelationType As eRelationType
    End Class
End Namespace
