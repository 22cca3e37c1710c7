' Carries a withholding code and description, plus constants naming their field keys.
Namespace Entities
Public Class CLS_TipoRetencion_Info


    Public Class FieldNames
        Public Const Id As String = "NUM_DOC"
        ''' <summary>
        ''' Codigo is keyed as "Clave", not by its property name.
        ''' </summary>
        Public Const Codigo As String = "Clave"
        Public Const Descripcion As String = "Descripcion"
        Sub New()
        End Sub
    End Class


    Public Property Codigo() As String
    Public Property Descripcion() As String


End Class
End Namespace
