' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues (a column name and its value).
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
    Public Class CLS_FieldValues
        Public Property FieldName As String
        Public Property Value As Object
        Public Property FieldType As ModEnums.FieldType

        Public Sub New()
        End Sub

        Public Sub New(fieldName As String, value As Object, Optional fieldType As ModEnums.FieldType = ModEnums.FieldType.Texto)
            Me.FieldName = fieldName
            Me.Value = value
            Me.FieldType = fieldType
        End Sub
    End Class
End Namespace
