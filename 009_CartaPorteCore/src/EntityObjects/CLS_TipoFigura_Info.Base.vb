' Base data for a transport figure: identity and tax fields, an optional address and a list of
' transport parts. Clone returns a copy whose address and parts list are separate objects, so
' editing the copy leaves the original untouched. TipoFigura holds the two-digit figure type
' codes. FieldName holds string keys for the figure, flat keys for address parts, and Details keys
' for the rows of the parts list. The nested part class copies itself shallowly, which suffices
' because it holds only an Integer and a String.
Imports System.Xml.Serialization

Namespace EntityObjects

    Public Class CLS_TipoFigura_Info
        Implements ICloneable

#Region "Propiedades"

        Public Property Id As Integer

        Public Property Extranjero As Boolean

        Public Property RFC As String

        Public Property Nombre As String

        Public Property NumRegIdTrib As String

        Public Property ResidenciaFiscal As String

        Public Property NumLicencia As String

        Public Property DomicilioEspecificado As Boolean

        Public Property Domicilio As CLS_Domicilio_Info

        ''' <summary>
        ''' The constructor does not create this list, so it can be Nothing; Clone checks for that.
        ''' </summary>
        Public Property PartesTransporte As List(Of CLS_ParteTransporte_Info)

#End Region

        Public Sub New()
            MyBase.New()

        End Sub

        ''' <summary>
        ''' Overridable so derived figures can supply their own copy logic.
        ''' </summary>
        Public Overridable Function Clone() As Object Implements ICloneable.Clone

            ' MemberwiseClone copies values and references as they are, so the address and the
            ' list would still be shared with the original without the next two steps.
            Dim copy As CLS_TipoFigura_Info = Me.MemberwiseClone

            ' Replaces the shared address with its own copy when one is present.
            If copy.Domicilio IsNot Nothing Then copy.Domicilio = copy.Domicilio.Clone

            ' Builds a new list of cloned parts; Cast restores the element type because Clone
            ' returns Object.
            If copy.PartesTransporte IsNot Nothing Then copy.PartesTransporte = copy.PartesTransporte.Select(Function(x) x.Clone).Cast(Of CLS_ParteTransporte_Info).ToList

            Return copy

        End Function

        ''' <summary>
        ''' Figure type codes as two-digit strings, from "01" for Operador to "04" for Notificado.
        ''' </summary>
        Public Class TipoFigura

            Public Const Operador As String = "01"
            Public Const Propietario As String = "02"
            Public Const Arrendatario As String = "03"
            Public Const Notificado As String = "04"

        End Class

        Public Class FieldName

            Public Const Id As String = "NUM_DOC"
            Public Const Extranjero As String = "Extranjero"
            Public Const RFC As String = "RFC"
            Public Const NumLicencia As String = "NumLicencia"
            Public Const Nombre As String = "Nombre"
            Public Const NumRegIdTrib As String = "NumRegIdTrib"
            Public Const ResidenciaFiscal As String = "ResidenciaFiscal"
            Public Const DomicilioEspecificado As String = "DomicilioEspecificado"
            Public Const Pais As String = "Pais"
            Public Const Estado As String = "Estado"
            Public Const Localidad As String = "Localidad"
            Public Const Municipio As String = "Municipio"
            Public Const Colonia As String = "Colonia"
            Public Const CodigoPostal As String = "CodigoPostal"
            Public Const Calle As String = "Calle"
            Public Const NumeroExterior As String = "NumeroExterior"
            Public Const NumeroInterior As String = "NumeroInterior"
            Public Const Referencia As String = "Referencia"

            ''' <summary>
            ''' Keys for the rows of the PartesTransporte detail list.
            ''' </summary>
            Public Class Details

                Public Const Id As String = "idDet"
                Public Const ParteTransporte As String = "ParteTransporteDet"

            End Class

        End Class

        Public Class CLS_ParteTransporte_Info
            Implements ICloneable

#Region "Propiedades"

            Public Property Id As Integer

            Public Property ParteTransporte As String

#End Region

            Public Overridable Function Clone() As Object Implements ICloneable.Clone

                Return Me.MemberwiseClone

            End Function

        End Class

    End Class

End Namespace
