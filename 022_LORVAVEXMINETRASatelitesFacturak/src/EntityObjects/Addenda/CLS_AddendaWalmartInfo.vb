' Holds the field keys for another customer addenda: an operation identifier plus the delivery
' address block (code, name, street, exterior number, neighbourhood, city, state and postal code),
' each key's string equal to its constant name.
Namespace EntityObjects.Addenda

''' <summary>Contiene la información necesaria para identificar y generar la Addenda de Walmart.</summary>
Public Class CLS_AddendaWalmartInfo

  Public Class FieldName

    Public Const OperacionId As String = "OperacionId"

    Public Const EntregarAClave As String = "EntregarAClave"
    Public Const EntregarANombre As String = "EntregarANombre"
    Public Const EntregarACalle As String = "EntregarACalle"
    Public Const EntregarANoExterior As String = "EntregarANoExterior"
    Public Const EntregarAColonia As String = "EntregarAColonia"
    Public Const EntregarACiudad As String = "EntregarACiudad"
    Public Const EntregarAEstado As String = "EntregarAEstado"
    Public Const EntregarACP As String = "EntregarACP"

  End Class 'FieldName

End Class
End Namespace
