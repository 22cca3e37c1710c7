' Holds one location: identifier, foreign flag, tax identifiers, station number, name and type,
' traffic navigation kind, and address. FieldName maps these to column names, with Id under
' NUM_DOC. Clone copies every field and also clones Domicilio, so editing the copy's address does
' not change the original.
Imports CartaPorteCore.General.CLS_Enumeradores

Namespace EntityObjects
    Public Class CLS_eUbicacion_Info
        Implements ICloneable

        ''' <summary>
        ''' The address column names here are flat, while the object keeps the address in a separate
        ''' Domicilio object.
        ''' </summary>
        Public Class FieldName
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
        ''' An enum property, whereas its column name is a string constant; a new instance holds the
        ''' enum's zero value.
        ''' </summary>
        Public Property NavegacionTrafico As eNavegacionTrafico
        Public Property TipoEstacion As String
        Public Property Domicilio As CLS_Domicilio_Info

#Region " ICloneable Members "

        ''' <summary>
        ''' Creates a new object that is a copy of the current instance.
        ''' </summary>
        ''' <returns>A new object that is a copy of this instance.</returns>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Every field except Domicilio is a value type or an immutable string, so the
            ' memberwise copy only leaves the address shared.
            Dim obj As CLS_eUbicacion_Info = DirectCast(Me.MemberwiseClone, CLS_eUbicacion_Info)
            ' A location without an address keeps Nothing in the copy.
            If obj.Domicilio IsNot Nothing Then
                obj.Domicilio = DirectCast(obj.Domicilio.Clone, CLS_Domicilio_Info)
            End If
            Return obj
        End Function

#End Region
    End Class
End Namespace
