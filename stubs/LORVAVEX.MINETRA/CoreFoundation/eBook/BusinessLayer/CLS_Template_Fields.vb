' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields (one field of a book template).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Class CLS_Template_Fields
        Public Property Id As Integer
        Public Property TemplateId As Integer
        Public Property FieldName As String = ""
        Public Property Description As String = ""
        ''' <summary>TEXTO, NUMERO, FECHA, CLAVE, SINO or ARCHIVO.</summary>
        Public Property FieldType As String = "TEXTO"
        ''' <summary>"E" header (encabezado) or "D" detail.</summary>
        Public Property SectionType As Char = "E"c
        Public Property Length As Integer = 50
        Public Property Width As Integer = 150
        Public Property Letter As String = ""
        Public Property isMandatory As Boolean
        Public Property Read_Only As Boolean
        Public Property Hide As Boolean
        Public Property Coord_X As Integer
        Public Property Coord_Y As Integer
        Public Property TabIndex As Integer
        Public Property Documentation As String = ""
        Public Property DefaultValue As String = ""
        Public Property HelpId As Integer
        Public Property BaseField As String = ""
        Public Property ActualizaChecka As Boolean
        Public Property DisplayFormat As Boolean
        Public Property isPassword As Boolean
        Public Property Validation As String = ""
        Public Property MultiLine As Boolean
        ''' <summary>The help (TAB_EST) of the book this field links to.</summary>
        Public Property LinkToBook As Integer
        Public Property SpecialFunction As String = ""
        ''' <summary>The fields handed to SpecialFunction, separated by ";".</summary>
        Public Property FunctionInParameters As String = ""

        ''' <summary>The SQL Server column type of this field.</summary>
        Public Function SqlType() As String
            Select Case UCase(Trim(FieldType))
                Case "NUMERO" : Return "float"
                Case "FECHA" : Return "datetime"
                Case "SINO" : Return "int"
                Case "ARCHIVO" : Return "varbinary(max)"
                Case Else : Return If(Length <= 0 OrElse Length > 4000, "nvarchar(max)", "nvarchar(" & Length & ")")
            End Select
        End Function
    End Class
End Namespace
