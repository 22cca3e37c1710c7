' Holds one weight-unit catalog entry: code, name, description, note, symbol, a flag text and a
' validity window. FieldName pairs each property with its upper-case name string.
Namespace EntityObjects.Catalogos
    Public Class CLS_ClaveUnidadPeso_Info
        Public Property Id As Integer
        Public Property Clave As String
        Public Property Nombre As String
        Public Property Descripcion As String
        Public Property Nota As String
        Public Property Simbolo As String
        ''' <summary>
        ''' Bandera is kept as a String, so any check of its value is a text comparison.
        ''' </summary>
        Public Property Bandera As String
        Public Property InicioVigencia As DateTime
        Public Property FinVigencia As DateTime

        Public Class FieldName
            Public Const Id = "NUM_DOC"
            Public Const Clave = "CLAVE"
            Public Const Nombre = "NOMBRE"
            Public Const Descripcion = "DESCRIPCION"
            Public Const Nota = "NOTA"
            Public Const Simbolo = "SIMBOLO"
            Public Const Bandera = "BANDERA"
            Public Const InicioVigencia = "INICIO_VIGENCIA"
            Public Const FinVigencia = "FIN_VIGENCIA"
        End Class

    End Class

End Namespace
