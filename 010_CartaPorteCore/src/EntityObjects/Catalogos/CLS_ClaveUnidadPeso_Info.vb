' Holds one weight unit catalog entry: key, name, description, note, symbol, a flag kept as text,
' and validity dates. FieldName maps each property to its upper-case field name and maps Id to
' NUM_DOC.
Namespace EntityObjects.Catalogos
Public Class CLS_ClaveUnidadPeso_Info

    Public Property Id As Integer

    Public Property Clave As String
    Public Property Nombre As String
    Public Property Descripcion As String
    Public Property Nota As String
    Public Property Simbolo As String
    Public Property Bandera As String
    ''' <summary>
    ''' Both validity dates are plain Date values, so a date that was never set holds Date's default
    ''' instead of Nothing.
    ''' </summary>
    Public Property InicioVigencia As Date
    Public Property FinVigencia As Date

    Public Class FieldName
		Public Const Id As String = "NUM_DOC"

		Public Const Clave As String = "CLAVE"
		Public Const Nombre As String = "NOMBRE"
		Public Const Descripcion As String = "DESCRIPCION"
		Public Const Nota As String = "NOTA"
		Public Const Simbolo As String = "SIMBOLO"
		Public Const Bandera As String = "BANDERA"
		Public Const InicioVigencia As String = "INICIO_VIGENCIA"
		Public Const FinVigencia As String = "FIN_VIGENCIA"
	End Class

End Class
End Namespace
