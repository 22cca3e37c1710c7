' Holds a postal address as plain strings. Every property is an immutable String, so the shallow
' MemberwiseClone in Clone already yields a copy that can be edited without touching the source.
Namespace EntityObjects
    Public Class CLS_Domicilio_Info
        Implements ICloneable

        Public Property Calle As String

        Public Property NumeroExterior As String

        Public Property NumeroInterior As String

        Public Property Colonia As String

        Public Property Localidad As String

        Public Property Referencia As String

        Public Property Municipio As String

        Public Property Estado As String

        Public Property Pais As String

        Public Property CodigoPostal As String

        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

    End Class
End Namespace
