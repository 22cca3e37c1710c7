' Holds the federal motor-transport section of a carta porte: permit, insurance and vehicle data
' plus a list of trailers, keyed to an operation, a carta porte and a comprobante. FieldName gives
' the column-name strings for the header fields, and its nested Details class gives those for each
' trailer row. Two pairs of properties share one backing field each, so the insurer name and the
' policy number can be read or written under either name. Clone copies the object shallowly and
' then rebuilds the trailer list from clones of each trailer, so the copy's list can be edited
' without touching the original's.
Imports System.Collections.Generic

Namespace EntityObjects
Public Class CLS_CartaPorteAutoTransporteFederal_Info
    Implements ICloneable
    Public Class FieldName
        ''' <summary>
        ''' Id maps to the column "NUM_DOC". Each of the other constants in this class equals its
        ''' property's name. There are no constants for AseguraRespCivil, PolizaRespCivil or
        ''' Remolques.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const OperacionBookId As String = "OperacionBookId"
        Public Const OperacionId As String = "OperacionId"
        Public Const CartaPorteId As String = "CartaPorteId"
        Public Const AutoTransporteFederal As String = "AutoTransporteFederal"
        Public Const PermisoSCT As String = "PermisoSCT"
        Public Const NumPermisoSCT As String = "NumPermisoSCT"
        Public Const NombreAseguradora = "NombreAseguradora"
        Public Const NumPolizaSeguro = "NumPolizaSeguro"
        Public Const AseguraMedAmbiente As String = "AseguraMedAmbiente"
        Public Const PolizaMedAmbiente As String = "PolizaMedAmbiente"
        Public Const AseguraCarga As String = "AseguraCarga"
        Public Const PolizaCarga As String = "PolizaCarga"
        Public Const PrimaSeguro As String = "PrimaSeguro"
        Public Const ConfigVehicular As String = "ConfigVehicular"
        Public Const PesoBrutoVehicular As String = "PesoBrutoVehicular"
        Public Const PlacaVM As String = "PlacaVM"
        Public Const AnioModeloVM As String = "AnioModeloVM"
        Public Const ComprobanteId As String = "ComprobanteId"

        ''' <summary>
        ''' Column names for one trailer row. Its Id maps to "idDet", distinct from the parent's
        ''' "NUM_DOC", and its other two constants match the properties of CLS_Remolque_Info.
        ''' </summary>
        Public Class Details
            Public Const Id As String = "idDet"
            Public Const SubTipoRemolque As String = "SubTipoRemolque"
            Public Const Placa As String = "Placa"
        End Class
    End Class

#Region " Properties "
    Private _Id As Int32
    Private _OperacionBookId As Integer
    Private _OperacionId As Integer
    Private _CartaPorteId As Integer
    Private _AutoTransporteFederal As String
    Private _PermisoSCT As String
    Private _NumPermisoSCT As String
    ''' <summary>
    ''' These two fields back both NombreAseguradora/NumPolizaSeguro and
    ''' AseguraRespCivil/PolizaRespCivil, so each holds one value that is visible under two property
    ''' names.
    ''' </summary>
    Private m_NombreAseguradora As String
    Private m_NumPolizaSeguro As String
    Private _AseguraMedAmbiente As String
    Private _PolizaMedAmbiente As String
    Private _AseguraCarga As String
    Private _PolizaCarga As String
    Private _PrimaSeguro As Decimal
    Private _ConfigVehicular As String
    Private _PesoBrutoVehicular As Decimal
    Private _PlacaVM As String
    Private _AnioModeloVM As Decimal

    ''' <summary>
    ''' Stays Nothing until a caller assigns a list, since no constructor creates one. Clone and any
    ''' other reader must allow for Nothing.
    ''' </summary>
    Private _Remolques As List(Of CLS_Remolque_Info)
    Private _ComprobanteId As Integer


#End Region

    Public Property Id() As Int32
        Get
            Return _Id
        End Get
        Set(ByVal value As Int32)
            _Id = value
        End Set
    End Property

    Public Property OperacionBookId As Integer
        Get
            Return _OperacionBookId
        End Get
        Set(value As Integer)
            _OperacionBookId = value
        End Set
    End Property

    Public Property OperacionId As Integer
        Get
            Return _OperacionId
        End Get
        Set(value As Integer)
            _OperacionId = value
        End Set
    End Property

    Public Property CartaPorteId As Integer
        Get
            Return _CartaPorteId
        End Get
        Set(value As Integer)
            _CartaPorteId = value
        End Set
    End Property

    Public Property AutoTransporteFederal As String
        Get
            Return _AutoTransporteFederal
        End Get
        Set(value As String)
            _AutoTransporteFederal = value
        End Set
    End Property

    Public Property PermisoSCT As String
        Get
            Return _PermisoSCT
        End Get
        Set(value As String)
            _PermisoSCT = value
        End Set
    End Property

    Public Property NumPermisoSCT As String
        Get
            Return _NumPermisoSCT
        End Get
        Set(value As String)
            _NumPermisoSCT = value
        End Set
    End Property

    Public Property NombreAseguradora As String
        Get
            Return m_NombreAseguradora
        End Get
        Set(value As String)
            m_NombreAseguradora = value
        End Set
    End Property

    Public Property NumPolizaSeguro As String
        Get
            Return m_NumPolizaSeguro
        End Get
        Set(value As String)
            m_NumPolizaSeguro = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes m_NombreAseguradora, the same field as NombreAseguradora. Setting
    ''' AseguraRespCivil to "A" makes NombreAseguradora return "A" too, and the reverse also holds.
    ''' </summary>
    Public Property AseguraRespCivil As String
        Get
            Return m_NombreAseguradora
        End Get
        Set(value As String)
            m_NombreAseguradora = value
        End Set
    End Property

    ''' <summary>
    ''' Shares m_NumPolizaSeguro with NumPolizaSeguro; whichever of the two is set last supplies the
    ''' value both return.
    ''' </summary>
    Public Property PolizaRespCivil As String
        Get
            Return m_NumPolizaSeguro
        End Get
        Set(value As String)
            m_NumPolizaSeguro = value
        End Set
    End Property

    Public Property AseguraMedAmbiente As String
        Get
            Return _AseguraMedAmbiente
        End Get
        Set(value As String)
            _AseguraMedAmbiente = value
        End Set
    End Property

    Public Property PolizaMedAmbiente As String
        Get
            Return _PolizaMedAmbiente
        End Get
        Set(value As String)
            _PolizaMedAmbiente = value
        End Set
    End Property

    Public Property AseguraCarga As String
        Get
            Return _AseguraCarga
        End Get
        Set(value As String)
            _AseguraCarga = value
        End Set
    End Property

    Public Property PolizaCarga As String
        Get
            Return _PolizaCarga
        End Get
        Set(value As String)
            _PolizaCarga = value
        End Set
    End Property

    Public Property PrimaSeguro As Decimal
        Get
            Return _PrimaSeguro
        End Get
        Set(value As Decimal)
            _PrimaSeguro = value
        End Set
    End Property

    Public Property ConfigVehicular As String
        Get
            Return _ConfigVehicular
        End Get
        Set(value As String)
            _ConfigVehicular = value
        End Set
    End Property

    Public Property PesoBrutoVehicular As Decimal
        Get
            Return _PesoBrutoVehicular
        End Get
        Set(value As Decimal)
            _PesoBrutoVehicular = value
        End Set
    End Property

    Public Property PlacaVM As String
        Get
            Return _PlacaVM
        End Get
        Set(value As String)
            _PlacaVM = value
        End Set
    End Property

    Public Property AnioModeloVM As Decimal
        Get
            Return _AnioModeloVM
        End Get
        Set(value As Decimal)
            _AnioModeloVM = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the caller's list reference itself, so trailers added or removed later
    ''' through that list are seen by this object.
    ''' </summary>
    Public Property Remolques() As List(Of CLS_Remolque_Info)
        Get
            Return _Remolques
        End Get
        Set(value As List(Of CLS_Remolque_Info))
            _Remolques = value
        End Set
    End Property

    Public Property ComprobanteId As Integer
        Get
            Return _ComprobanteId
        End Get
        Set(value As Integer)
            _ComprobanteId = value
        End Set
    End Property

    ''' <summary>
    ''' One trailer, with its subtype and plate; the parent's Clone clones these one by one.
    ''' </summary>
    Public Class CLS_Remolque_Info
        Implements ICloneable

#Region " Properties "

        Public Property Id As Integer
        Public Property SubTipoRemolque As String
        Public Property Placa As String

        ''' <summary>
        ''' A shallow copy is already a full copy here, because the only members are an Integer and
        ''' two immutable strings.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone
        End Function

#End Region

    End Class

    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' Value fields and string references copied this way need no further work; the trailer
        ' list is the one mutable object the copy would otherwise share with the original.
        Dim Obj As CLS_CartaPorteAutoTransporteFederal_Info = DirectCast(Me.MemberwiseClone, CLS_CartaPorteAutoTransporteFederal_Info)

        ' A Nothing list stays Nothing in the copy, while an empty list becomes a new empty list.
        If Obj.Remolques IsNot Nothing Then
            ' Clone returns Object, so Cast restores the trailer type before ToList builds a new
            ' list; a Nothing entry in the list makes x.Clone() throw. Example: a list of two
            ' trailers yields a new list of two new trailer objects that are equal in value to the
            ' originals.
            Obj.Remolques = Obj.Remolques.Select(Function(x) x.Clone()).Cast(Of CLS_Remolque_Info)().ToList()
        End If

        Return Obj

    End Function

End Class
End Namespace
