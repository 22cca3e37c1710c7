' Models the identification guides attached to one document: a header keyed by the NUM_DOC column
' holds a list of rows, each with a guide number, description and weight, alongside constants
' naming their data columns.
Namespace EntityObjects
Public Class CLS_CartaPorteGuiaIdentificacion_Info
    Implements ICloneable
    Class FieldName
        Public Const Id As String = "NUM_DOC"
        Class Details
            Public Const Id As String = "idDet"
            Public Const NumeroGuiaIdentificacion As String = "NumeroGuiaIdentificacion"
            Public Const Descripcion As String = "Descripcion"
            Public Const Peso As String = "Peso"
        End Class
    End Class
    Property Id As Integer
    Property GuiasIdentificacion As List(Of CLS_GuiaIdentificacion_Info)

    Public Class CLS_GuiaIdentificacion_Info
        Implements ICloneable
        Property Id As Integer
        Property NumeroGuiaIdentificacion As String
        Property Descripcion As String
        Property Peso As Decimal

        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone
        End Function
    End Class

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim Cp As CLS_CartaPorteGuiaIdentificacion_Info = Me.MemberwiseClone
        If Not Cp.GuiasIdentificacion Is Nothing Then
            ' Each row is shallow-copied into a new list, so adding, removing or editing rows in
            ' the clone leaves the original list untouched; a Nothing list stays Nothing.
            Cp.GuiasIdentificacion = Cp.GuiasIdentificacion.Select(Function(x) x.Clone()).Cast(Of CLS_GuiaIdentificacion_Info).ToList
        End If
        Return Cp
    End Function
End Class
End Namespace
