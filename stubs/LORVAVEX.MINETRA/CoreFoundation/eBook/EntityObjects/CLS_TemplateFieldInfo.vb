' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TemplateFieldInfo (a key field of a book template).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
    Public Class CLS_TemplateFieldInfo
        Public Property Id As Integer
        Public Property TemplateId As Integer
        Public Property FieldName As String = ""
        Public Property Description As String = ""
        Public Property Documentation As String = ""
        ''' <summary>"E" header or "D" detail.</summary>
        Public Property SectionType As Char
        Public Property Length As Integer = 50
        Public Property Width As Integer
        Public Property TabIndex As Integer
        Public Property Coord_X As Integer
        Public Property Coord_Y As Integer
        ''' <summary>The help (TAB_EST) the field looks its values up in.</summary>
        Public Property HelpId As Integer
        Public Property BindingField As String = ""
        Public Property BindingTable As Integer
        Public Property IsKeyField As Boolean
        Public Property IsMandatory As Boolean
        Public Property Hide As Boolean
        Public Property Definitive As Boolean
        Public Property ActualizaChecka As Boolean
    End Class
End Namespace
