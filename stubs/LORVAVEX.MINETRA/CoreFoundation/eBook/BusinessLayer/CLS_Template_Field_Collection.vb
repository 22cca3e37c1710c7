' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Class CLS_Template_Field_Collection
        Inherits List(Of CLS_Template_Fields)

        Public Function getTemplateFields() As List(Of CLS_Template_Fields)
            Return Me
        End Function

        Public Sub SortFieldsByTabIndex()
            Sort(Function(a, b) a.TabIndex.CompareTo(b.TabIndex))
        End Sub
    End Class
End Namespace
