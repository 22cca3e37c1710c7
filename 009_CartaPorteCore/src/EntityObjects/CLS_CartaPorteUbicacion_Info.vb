Imports System.Data.SqlClient
Imports CartaPorteCore.General.CLS_Enumeradores



Namespace EntityObjects
    ''' <summary>
    ''' One stop of a waybill, marked by TipoUbicacion and the Intermedio flag. Id, OperacionBookId,
    ''' OperacionId, CartaPorteId and ComprobanteId link it to its parent records. Domicilio may be
    ''' Nothing, and Clone preserves that.
    ''' </summary>
    Public Class CLS_CartaPorteUbicacion_Info
        Implements ICloneable

        ''' <summary>
        ''' Id.
        ''' </summary>
        Public Property Id As Integer

        ''' <summary>
        ''' OperacionBookId.
        ''' </summary>
        Public Property OperacionBookId As Integer

        ''' <summary>
        ''' OperacionId.
        ''' </summary>
        Public Property OperacionId As Integer

        ''' <summary>
        ''' CartaPorteId.
        ''' </summary>
        Public Property CartaPorteId As Integer

        ''' <summary>
        ''' IDUbicacion.
        ''' </summary>
        Public Property IDUbicacion As String

        ''' <summary>
        ''' Extranjero.
        ''' </summary>
        Public Property Extranjero As Boolean

        ''' <summary>
        ''' RFC.
        ''' </summary>
        Public Property RFC As String

        ''' <summary>
        ''' Nombre.
        ''' </summary>
        Public Property Nombre As String

        ''' <summary>
        ''' NumRegIdTrib.
        ''' </summary>
        Public Property NumRegIdTrib As String

        ''' <summary>
        ''' ResidenciaFiscal.
        ''' </summary>
        Public Property ResidenciaFiscal As String

        ''' <summary>
        ''' NumEstacion.
        ''' </summary>
        Public Property NumEstacion As String

        ''' <summary>
        ''' NombreEstacion.
        ''' </summary>
        Public Property NombreEstacion As String

        ''' <summary>
        ''' NavegacionTrafico.
        ''' </summary>
        Public Property NavegacionTrafico As eNavegacionTrafico

        ''' <summary>
        ''' FechaHora.
        ''' </summary>
        Public Property FechaHora As DateTime

        ''' <summary>
        ''' TipoEstacion.
        ''' </summary>
        Public Property TipoEstacion As String

        ''' <summary>
        ''' DistanciaRecorrida.
        ''' </summary>
        Public Property DistanciaRecorrida As Decimal

        ''' <summary>
        ''' Domicilio.
        ''' </summary>
        Public Property Domicilio As CLS_Domicilio_Info

        ''' <summary>
        ''' TipoUbicacion.
        ''' </summary>
        Public Property TipoUbicacion As eTipoUbicacion

        ''' <summary>
        ''' Intermedio.
        ''' </summary>
        Public Property Intermedio As Boolean

        ''' <summary>
        ''' ComprobanteId.
        ''' </summary>
        Public Property ComprobanteId As Integer


        ''' <summary>
        ''' Returns a copy whose address can be changed without touching the original. Callers get
        ''' an Object and must cast it back to CLS_CartaPorteUbicacion_Info.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone

            Dim x As CLS_CartaPorteUbicacion_Info

            ' MemberwiseClone copies every field as it stands. Numbers, dates, flags and enums get
            ' their own values, and strings are shared but immutable. Domicilio would still point
            ' at the same object as the original's.
            x = Me.MemberwiseClone
            ' Replaces the shared address with its own clone. Without this, editing the copy's
            ' address would also change the original's. After MemberwiseClone, x.Domicilio and
            ' Me.Domicilio are the same reference, so the null check covers both. A stop with no
            ' address keeps Domicilio as Nothing.
            If Not x.Domicilio Is Nothing Then x.Domicilio = Me.Domicilio.Clone()
            Return x

        End Function

        ''' <summary>
        ''' Column names for reading and writing a stop. The constant names match the property
        ''' names, but the values don't always. Id maps to "NUM_DOC", not "Id". CodigoPostal, Calle,
        ''' NumeroExterior, NumeroInterior, Colonia, Localidad, Referencia, Municipio, Estado and
        ''' Pais match no property of this class. They name the flat columns that hold the address
        ''' data.
        ''' </summary>
        Public Class FieldName

            ''' <summary>
            ''' Id.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"

            ''' <summary>
            ''' OperacionBookId.
            ''' </summary>
            Public Const OperacionBookId As String = "OperacionBookId"

            ''' <summary>
            ''' OperacionId.
            ''' </summary>
            Public Const OperacionId As String = "OperacionId"

            ''' <summary>
            ''' CartaPorteId.
            ''' </summary>
            Public Const CartaPorteId As String = "CartaPorteId"

            ''' <summary>
            ''' IDUbicacion.
            ''' </summary>
            Public Const IDUbicacion As String = "IDUbicacion"

            ''' <summary>
            ''' Extranjero.
            ''' </summary>
            Public Const Extranjero As String = "Extranjero"

            ''' <summary>
            ''' RFC.
            ''' </summary>
            Public Const RFC As String = "RFC"

            ''' <summary>
            ''' Nombre.
            ''' </summary>
            Public Const Nombre As String = "Nombre"

            ''' <summary>
            ''' NumRegIdTrib.
            ''' </summary>
            Public Const NumRegIdTrib As String = "NumRegIdTrib"

            ''' <summary>
            ''' CodigoPostal.
            ''' </summary>
            Public Const CodigoPostal As String = "CodigoPostal"

            ''' <summary>
            ''' ResidenciaFiscal.
            ''' </summary>
            Public Const ResidenciaFiscal As String = "ResidenciaFiscal"

            ''' <summary>
            ''' NumEstacion.
            ''' </summary>
            Public Const NumEstacion As String = "NumEstacion"

            ''' <summary>
            ''' NombreEstacion.
            ''' </summary>
            Public Const NombreEstacion As String = "NombreEstacion"

            ''' <summary>
            ''' NavegacionTrafico.
            ''' </summary>
            Public Const NavegacionTrafico As String = "NavegacionTrafico"

            ''' <summary>
            ''' FechaHora.
            ''' </summary>
            Public Const FechaHora As String = "FechaHora"

            ''' <summary>
            ''' TipoEstacion.
            ''' </summary>
            Public Const TipoEstacion As String = "TipoEstacion"

            ''' <summary>
            ''' DistanciaRecorrida.
            ''' </summary>
            Public Const DistanciaRecorrida As String = "DistanciaRecorrida"

            ''' <summary>
            ''' Calle.
            ''' </summary>
            Public Const Calle As String = "Calle"

            ''' <summary>
            ''' NumeroExterior.
            ''' </summary>
            Public Const NumeroExterior As String = "NumeroExterior"

            ''' <summary>
            ''' NumeroInterior.
            ''' </summary>
            Public Const NumeroInterior As String = "NumeroInterior"

            ''' <summary>
            ''' Colonia.
            ''' </summary>
            Public Const Colonia As String = "Colonia"

            ''' <summary>
            ''' Localidad.
            ''' </summary>
            Public Const Localidad As String = "Localidad"

            ''' <summary>
            ''' Referencia.
            ''' </summary>
            Public Const Referencia As String = "Referencia"

            ''' <summary>
            ''' Municipio.
            ''' </summary>
            Public Const Municipio As String = "Municipio"

            ''' <summary>
            ''' Estado.
            ''' </summary>
            Public Const Estado As String = "Estado"

            ''' <summary>
            ''' Pais.
            ''' </summary>
            Public Const Pais As String = "Pais"

            ''' <summary>
            ''' TipoUbicacion.
            ''' </summary>
            Public Const TipoUbicacion As String = "TipoUbicacion"

            ''' <summary>
            ''' Intermedio.
            ''' </summary>
            Public Const Intermedio As String = "Intermedio"

            ''' <summary>
            ''' ComprobanteId.
            ''' </summary>
            Public Const ComprobanteId As String = "ComprobanteId"

        End Class

    End Class

End Namespace
