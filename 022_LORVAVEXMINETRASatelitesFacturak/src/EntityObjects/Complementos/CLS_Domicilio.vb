Namespace EntityObjects.Complementos
    ''' <summary>
    ''' The address of the issuer, receiver or addressee in the foreign-trade complement (the
    ''' Domicilio node of Comercio Exterior): the catalogue keys of colonia, localidad, municipio,
    ''' estado and pais, as stored in the ComercioExterior book.
    ''' </summary>
    Public Class CLS_Domicilio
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
    End Class
End Namespace
