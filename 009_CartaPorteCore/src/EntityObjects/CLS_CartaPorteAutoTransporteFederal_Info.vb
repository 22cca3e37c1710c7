' Holds the federal motor-transport data of a carta porte: operation and document keys, permit,
' insurance policies, vehicle configuration and a list of trailers. The nested FieldName class
' pairs the properties with string keys, and its Details class does the same for trailer rows. Two
' pairs of properties share one backing field each. Clone returns a copy whose trailer list and
' trailers are separate objects from the source.
Imports System.Linq

Namespace EntityObjects
Public Class CLS_CartaPorteAutoTransporteFederal_Info
    Implements System.ICloneable

    ''' <summary>
    ''' Most keys equal their property names; Id is the exception and is keyed as NUM_DOC.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const OperacionBookId As String = "OperacionBookId"

        Public Const OperacionId As String = "OperacionId"
        Public Const CartaPorteId As String = "CartaPorteId"
        Public Const AutoTransporteFederal As String = "AutoTransporteFederal"
        Public Const PermisoSCT As String = "PermisoSCT"
        Public Const NumPermisoSCT As String = "NumPermisoSCT"
        Public Const NombreAseguradora As String = "NombreAseguradora"
        Public Const NumPolizaSeguro As String = "NumPolizaSeguro"
        Public Const AseguraMedAmbiente As String = "AseguraMedAmbiente"
        Public Const PolizaMedAmbiente As String = "PolizaMedAmbiente"
        Public Const AseguraCarga As String = "AseguraCarga"
        Public Const PolizaCarga As String = "PolizaCarga"
        Public Const PrimaSeguro As String = "PrimaSeguro"
        Public Const ConfigVehicular As String = "ConfigVehicular"
        Public Const PlacaVM As String = "PlacaVM"
        Public Const AnioModeloVM As String = "AnioModeloVM"
        Public Const ComprobanteId As String = "ComprobanteId"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Keys for the fields of a trailer row, matching CLS_Remolque_Info; its Id is keyed as
        ''' idDet.
        ''' </summary>
        Public Class Details
            Public Const Id As String = "idDet"
            Public Const SubTipoRemolque As String = "SubTipoRemolque"
            Public Const Placa As String = "Placa"

            Public Sub New()

            End Sub
        End Class
    End Class

    Public Class CLS_Remolque_Info
        Implements System.ICloneable

#Region "Constructores"

        Public Sub New()
        End Sub

#End Region

        Public Property Id As Integer
        Public Property SubTipoRemolque As String
        Public Property Placa As String

        ''' <summary>
        ''' A memberwise copy is complete here, since every property is an Integer or a String and
        ''' strings are immutable.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MyBase.MemberwiseClone
        End Function
    End Class

#Region "Constructores"

    Public Sub New()
    End Sub

#End Region

#Region ""
    ''' <summary>
    ''' Each field backs two properties: NombreAseguradora and AseguraRespCivil share the first,
    ''' NumPolizaSeguro and PolizaRespCivil share the second.
    ''' </summary>
    Private m_NombreAseguradora As String
    Private m_NumPolizaSeguro As String

#End Region

#Region "Propiedades"

    Public Property Id As Integer

    Public Property OperacionBookId As Integer
    Public Property OperacionId As Integer
    Public Property CartaPorteId As Integer

    Public Property AutoTransporteFederal As String
    Public Property PermisoSCT As String
    Public Property NumPermisoSCT As String
    Public Property NombreAseguradora() As String
        Get
            NombreAseguradora = m_NombreAseguradora
        End Get
        Set(ByVal value As String)
            m_NombreAseguradora = value
        End Set
    End Property

    Public Property NumPolizaSeguro() As String
        Get
            NumPolizaSeguro = m_NumPolizaSeguro
        End Get
        Set(ByVal value As String)
            m_NumPolizaSeguro = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the same field as NombreAseguradora, so setting AseguraRespCivil to "X"
    ''' makes NombreAseguradora return "X" too.
    ''' </summary>
    Public Property AseguraRespCivil() As String
        Get
            AseguraRespCivil = m_NombreAseguradora
        End Get
        Set(ByVal value As String)
            m_NombreAseguradora = value
        End Set
    End Property

    ''' <summary>
    ''' Alias of NumPolizaSeguro over m_NumPolizaSeguro; whichever of the two is set last wins.
    ''' </summary>
    Public Property PolizaRespCivil() As String
        Get
            PolizaRespCivil = m_NumPolizaSeguro
        End Get
        Set(ByVal value As String)
            m_NumPolizaSeguro = value
        End Set
    End Property

    Public Property AseguraMedAmbiente As String
    Public Property PolizaMedAmbiente As String
    Public Property AseguraCarga As String
    Public Property PolizaCarga As String
    Public Property PrimaSeguro As Decimal

    Public Property ConfigVehicular As String
    Public Property PlacaVM As String
    Public Property AnioModeloVM As Decimal

#End Region

#Region "Detalle"

    ''' <summary>
    ''' May be Nothing, and Clone keeps it as Nothing.
    ''' </summary>
    Public Property Remolques As List(Of CLS_Remolque_Info)
    Public Property ComprobanteId As Integer

#End Region

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' The shallow copy still points at the source's Remolques list, so that list is replaced
        ' below.
        Dim obj As CLS_CartaPorteAutoTransporteFederal_Info = DirectCast(MyBase.MemberwiseClone(), CLS_CartaPorteAutoTransporteFederal_Info)

        If Not obj.Remolques Is Nothing Then
            ' Builds a new list of cloned trailers, so adding, removing or editing trailers on the
            ' copy leaves the original untouched; the Cast is needed because Clone returns Object.
            obj.Remolques = obj.Remolques.Select(Function(x) x.Clone()).Cast(Of CLS_Remolque_Info)().ToList()
        End If

        Return obj
    End Function
End Class
End Namespace
