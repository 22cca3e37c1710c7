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

        ''' <summary>A copy of the given fields in tab order.</summary>
        Public Shared Function SortFieldsByTabIndex(fields As CLS_Template_Field_Collection) As CLS_Template_Field_Collection
            Dim r As New CLS_Template_Field_Collection
            r.AddRange(fields.OrderBy(Function(f) f.TabIndex))
            Return r
        End Function

        ''' <summary>The base fields (BaseField 1, 2, ...) of the given fields, in that order.</summary>
        Public Shared Function getBaseFields(fields As CLS_Template_Field_Collection) As CLS_Template_Field_Collection
            Dim r As New CLS_Template_Field_Collection
            r.AddRange(fields.Where(Function(f) Val(f.BaseField) > 0).OrderBy(Function(f) Val(f.BaseField)))
            Return r
        End Function
        ''' <summary>The field of this name in the section ("E" header, "D" detail), Nothing when there is none.</summary>
        Public Function GetField(fieldName As String, sectionType As Char) As CLS_Template_Fields
            Return FirstOrDefault(Function(f) String.Equals(f.FieldName, fieldName, StringComparison.OrdinalIgnoreCase) AndAlso f.SectionType = sectionType)
        End Function
        ''' <summary>True when the collection has a field of this name.</summary>
        Public Overloads Function Contains(fieldName As String) As Boolean
            Return Exists(Function(f) String.Equals(f.FieldName, fieldName, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>The fields of the template stored under this id in the section ("E" header, "D" detail; all when empty).</summary>
        Public Shared Function getTemplateFields(templateId As Integer, section As String) As List(Of CLS_Template_Fields)
            Dim tpl As New CLS_Template(templateId)
            Return tpl.Fields.Where(Function(f) String.IsNullOrEmpty(section) OrElse f.SectionType = section(0)).ToList()
        End Function
    End Class
End Namespace
