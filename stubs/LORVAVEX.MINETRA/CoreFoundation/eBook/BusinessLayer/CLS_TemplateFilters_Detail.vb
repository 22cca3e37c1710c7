' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Class CLS_TemplateFilters_Detail
        Public Property VariableName As String = ""
        Public Property FieldName As String = ""
        Public Property FieldDescription As String = ""
        Public Property FieldBookType As String = ""
        Public Property SectionType As String = ""
        Public Property [Operator] As String = ""
        Public Property Concatena As String = ""
        Public Property DefValue As String = ""
        Public Property Ask As Boolean
        Public Property Obligatorio As Boolean
    End Class
End Namespace
