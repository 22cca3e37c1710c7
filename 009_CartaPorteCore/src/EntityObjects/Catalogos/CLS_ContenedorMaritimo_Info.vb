' Holds one catalog record as a property bag: an integer id, a key, a description and two validity
' dates, plus a nested FieldName class giving the name string paired with each property.
Namespace EntityObjects.Catalogos
Public Class CLS_ContenedorMaritimo_Info
    Public Sub New()
    End Sub
    Public Property Id As Integer
    Public Property Clave As String
    Public Property Descripcion As String
    Public Property InicioVigencia As Date
    Public Property FinVigencia As Date
    Public Class FieldName
        ''' <summary>
        ''' Id pairs with NUM_DOC rather than a name built from the property, so name lookups must
        ''' use this constant.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const Clave As String = "CLAVE"
        Public Const Descripcion As String = "DESCRIPCION"
        Public Const InicioVigencia As String = "INICIO_VIGENCIA"
        Public Const FinVigencia As String = "FIN_VIGENCIA"
    End Class
  
End Class
End Namespace
