' Represents a carta porte location with identification, tax data, station details, a navigation
' traffic value and an address. Clone gives the copy its own address, so changes to the copy's
' address do not reach the original. FieldName supplies the string keys for the location's own
' properties and flat keys for the address parts.
Imports CartaPorteCore.General

Namespace EntityObjects

    Public Class CLS_eUbicacion_Info
        Implements ICloneable

        Public Sub New()
            MyBase.New()

        End Sub

#Region "Propiedades"

        ''' <summary>
        ''' Integer record key, separate from the string IDUbicacion.
        ''' </summary>
        Public Property Id As Integer

        Public Property IDUbicacion As String

        Public Property Extranjero As Boolean

        Public Property RFC As String

        Public Property Nombre As String

        Public Property NumRegIdTrib As String

        Public Property ResidenciaFiscal As String

        Public Property NumEstacion As String

        Public Property NombreEstacion As String

        ''' <summary>
        ''' Typed by the shared enumeration class, unlike the other station fields, which are
        ''' strings.
        ''' </summary>
        Public Property NavegacionTrafico As CLS_Enumeradores.eNavegacionTrafico

        Public Property TipoEstacion As String

        Public Property Domicilio As CLS_Domicilio_Info

#End Region

        ''' <summary>
        ''' Not Overridable, unlike the figure classes' Clone, so a derived class cannot replace it.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            ' Copies every field as it stands, so value and string fields need no further work.
            Dim copy As CLS_eUbicacion_Info = Me.MemberwiseClone

            ' Without this step the copy and the original would share one Domicilio instance.
            If copy.Domicilio IsNot Nothing Then copy.Domicilio = copy.Domicilio.Clone

            Return copy

        End Function

        Public Class FieldName

            ''' <summary>
            ''' Id uses the "NUM_DOC" key, as in the other entity classes.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const IDUbicacion As String = "IDUbicacion"
            Public Const Extranjero As String = "Extranjero"
            Public Const RFC As String = "RFC"
            Public Const Nombre As String = "Nombre"
            Public Const NumRegIdTrib As String = "NumRegIdTrib"
            Public Const ResidenciaFiscal As String = "ResidenciaFiscal"
            Public Const NumEstacion As String = "NumEstacion"
            Public Const NombreEstacion As String = "NombreEstacion"
            Public Const NavegacionTrafico As String = "NavegacionTrafico"
            Public Const TipoEstacion As String = "TipoEstacion"

            ''' <summary>
            ''' These keys have no matching property on this class; they name address parts,
            ''' flattened into the same key set.
            ''' </summary>
            Public Const Calle As String = "Calle"
            Public Const NumeroExterior As String = "NumeroExterior"
            Public Const NumeroInterior As String = "NumeroInterior"
            Public Const Colonia As String = "Colonia"
            Public Const Localidad As String = "Localidad"
            Public Const Referencia As String = "Referencia"
            Public Const Municipio As String = "Municipio"
            Public Const Estado As String = "Estado"
            Public Const Pais As String = "Pais"
            Public Const CodigoPostal As String = "CodigoPostal"

        End Class
    End Class

End Namespace
