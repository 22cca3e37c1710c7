' Describes a federal road transport: permits, insurers and policies, vehicle data and a list of
' trailers. Clone makes a shallow copy and then rebuilds the trailer list from cloned items, so
' the copy and the source can be changed independently. FieldName and its Details class give
' string keys for the header properties and for each trailer row.
Namespace EntityObjects
    Public Class CLS_eAutoTransporteFederal_Info
        Implements ICloneable

#Region "Attributes"

        Private m_NombreAseguradora As String

        Private m_NumPolizaSeguro As String

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Copies the backing fields into the properties. Nothing assigns those fields before this
        ''' runs, so all four insurer and policy properties begin as Nothing. The civil-liability
        ''' pair reads from the same fields as NombreAseguradora and NumPolizaSeguro.
        ''' </summary>
        Public Sub New()
            NombreAseguradora = m_NombreAseguradora
            NumPolizaSeguro = m_NumPolizaSeguro
            AseguraRespCivil = m_NombreAseguradora
            PolizaRespCivil = m_NumPolizaSeguro
        End Sub

#End Region

#Region "Properties"

        Public Property Id As Integer

        Public Property Clave As String

        Public Property PermisoSCT As String

        Public Property NumPermisoSCT As String

        Public Property NombreAseguradora As String

        Public Property NumPolizaSeguro As String

        Public Property AseguraRespCivil As String

        Public Property PolizaRespCivil As String

        Public Property AseguraMedAmbiente As String

        Public Property PolizaMedAmbiente As String

        Public Property AseguraCarga As String

        Public Property PolizaCarga As String

        ''' <summary>
        ''' Decimal, so an unset premium reads as 0, not Nothing; AnioModeloVM behaves the same way.
        ''' </summary>
        Public Property PrimaSeguro As Decimal

        Public Property ConfigVehicular As String

        Public Property PlacaVM As String

        Public Property AnioModeloVM As Decimal

        Public Property Remolques As List(Of CLS_Remolque_Info)

#End Region

#Region "Function"

        Public Function Clone() As Object Implements ICloneable.Clone

            Dim obj As CLS_eAutoTransporteFederal_Info = DirectCast(Me.MemberwiseClone(), CLS_eAutoTransporteFederal_Info)

            ' A Remolques value of Nothing is kept as Nothing, and an empty list becomes a new
            ' empty list. Cast is needed because Clone returns Object.
            If Not obj.Remolques Is Nothing Then
                obj.Remolques = obj.Remolques.Select(Function(x) x.Clone()).Cast(Of CLS_Remolque_Info).ToList
            End If

            Return obj

        End Function

#End Region

#Region "Childrens"

        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const Clave As String = "Clave"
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
            ''' <summary>
            ''' Keys for one trailer row, matching the properties of CLS_Remolque_Info.
            ''' </summary>
            Public Class Details
                Public Const Id As String = "idDet"
                Public Const SubTipoRemolque As String = "SubTipoRemolque"
                Public Const Placa As String = "Placa"
            End Class
        End Class

        ''' <summary>
        ''' Clase que representa los datos de un 
        ''' Transporte => Autotransporte => Remolques
        ''' </summary>
        ''' <remarks></remarks>
        Public Class CLS_Remolque_Info
            Implements ICloneable

            Public Property Id As Integer

            Public Property SubTipoRemolque As String

            Public Property Placa As String

            ''' <summary>
            ''' Every property is a value type or a String, so a shallow copy is enough for an
            ''' independent trailer.
            ''' </summary>
            Public Function Clone() As Object Implements ICloneable.Clone
                Return Me.MemberwiseClone()
            End Function


        End Class

#End Region

    End Class

End Namespace
