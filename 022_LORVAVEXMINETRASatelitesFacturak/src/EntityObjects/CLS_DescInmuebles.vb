' Holds the address data for one property record. The nested DataBaseFieldName class gives the
' column name for each field, with ID mapped to "Num_Doc". Unlike CLS_DeliveryInfo, its string
' properties have no initializer, so they read Nothing until assigned.
Namespace EntityObjects


    Public Class CLS_DescInmuebles


#Region " Constants "

        ''' <summary>
        ''' Each constant's text equals its property name except ID, whose column is "Num_Doc".
        ''' </summary>
        Public Class DataBaseFieldName
            Public Const ID As String = "Num_Doc"
            Public Const TipoInmueble As String = "TipoInmueble"
            Public Const Calle As String = "Calle"
            Public Const NoExterior As String = "NoExterior"
            Public Const NoInterior As String = "NoInterior"
            Public Const Colonia As String = "Colonia"
            Public Const Localidad As String = "Localidad"
            Public Const Referencia As String = "Referencia"
            Public Const Municipio As String = "Municipio"
            Public Const Estado As String = "Estado"
            Public Const Pais As String = "Pais"
            Public Const CodigoPostal As String = "CodigoPostal"

        End Class

#End Region


        ''' <summary>
        ''' ID defaults to 0, so a record that was never filled cannot be told apart from one whose
        ''' stored key is 0.
        ''' </summary>
        Public Property ID As Integer
        Public Property TipoInmueble As String
        Public Property Calle As String
        Public Property NoExterior As String
        Public Property NoInterior As String
        Public Property Colonia As String
        Public Property Localidad As String
        Public Property Referencia As String
        Public Property Municipio As String
        Public Property Estado As String
        Public Property Pais As String
        Public Property CodigoPostal As String

    End Class

End Namespace
