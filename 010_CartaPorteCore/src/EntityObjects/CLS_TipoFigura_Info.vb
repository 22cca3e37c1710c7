' Holds one transport figure: identity, foreign flag, tax identifiers, license, address and a list
' of transport parts. It also keeps constants for figure-type codes and column names. Clone
' returns a copy whose address and parts list are new objects, so changes to the copy's Domicilio
' or PartesTransporte leave the original untouched. The remaining scalar and string fields are
' copied by MemberwiseClone.
Imports System.Collections.Generic

Namespace EntityObjects
    ''' <summary>
    ''' Define la informacion de una figura de transporte
    ''' </summary>
    Public Class CLS_TipoFigura_Info
        Implements ICloneable
        ''' <summary> 
        ''' los codigos para figura de transporte son:
        ''' 1	OPERADOR
        ''' 2	PROPIETARIO
        ''' 3	ARRENDATARIO
        ''' 4	NOTIFICADO
        ''' </summary>
        Public Class TipoFigura
            ''' <summary>
            ''' The codes are two-digit strings, so a comparison against "1" does not match
            ''' Operador; only "01" does.
            ''' </summary>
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
            ''' Column names for the transport-part detail rows, with their own id column "idDet",
            ''' separate from the header's NUM_DOC.
            ''' </summary>
            Public Class Details
                Public Const Id As String = "idDet"
                Public Const ParteTransporte As String = "ParteTransporteDet"
            End Class
        End Class

        Public Property Id As Integer
        Public Property Extranjero As Boolean
        Public Property RFC As String
        Public Property Nombre As String
        Public Property NumRegIdTrib As String
        Public Property ResidenciaFiscal As String
        Public Property NumLicencia As String
        Public Property DomicilioEspecificado As Boolean
        ''' <summary>
        ''' May be Nothing, and Clone keeps it Nothing in the copy.
        ''' </summary>
        Public Property Domicilio As CLS_Domicilio_Info
        ''' <summary>
        ''' Not initialized here, so it starts as Nothing; Clone checks for that before copying.
        ''' </summary>
        Public Property PartesTransporte As List(Of CLS_ParteTransporte_Info)

#Region " Nested Classes "
        Public Class CLS_ParteTransporte_Info
            Implements ICloneable
            Public Property Id As Integer
            Public Property ParteTransporte As String

#Region " ICloneable Members "

            ''' <summary>
            ''' Creates a new object that is a copy of the current instance.
            ''' </summary>
            ''' <returns>A new object that is a copy of this instance.</returns>
            Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
                ' Both members are an Integer and an immutable String, so a shallow copy already
                ' gives an independent object.
                Return Me.MemberwiseClone
            End Function

#End Region
        End Class
#End Region

#Region " ICloneable Members "

        ''' <summary>
        ''' Creates a new object that is a copy of the current instance.
        ''' </summary>
        ''' <returns>A new object that is a copy of this instance.</returns>
        Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
            ' MemberwiseClone copies the Domicilio and PartesTransporte references, so without the
            ' steps below the copy would share them with the original.
            Dim obj As CLS_TipoFigura_Info = DirectCast(Me.MemberwiseClone, CLS_TipoFigura_Info)
            If obj.Domicilio IsNot Nothing Then
                obj.Domicilio = DirectCast(obj.Domicilio.Clone, CLS_Domicilio_Info)
            End If
            If obj.PartesTransporte IsNot Nothing Then
                ' Each part is cloned and the results are cast back, because Clone returns Object.
                ' For example, a list of two parts becomes a new list holding two new objects with
                ' the same Id and ParteTransporte values.
                obj.PartesTransporte = (From x In obj.PartesTransporte Select c = x.Clone).Cast(Of CLS_ParteTransporte_Info).ToList
            End If
            Return obj
        End Function

#End Region

    End Class
End Namespace
