' Describes a document's federal motor-transport data: permit, insurers and policies, premium,
' vehicle configuration, plate and model year, plus a list of trailers. Clone produces a copy with
' its own trailer list and its own trailer objects. The nested FieldName class holds the string
' keys for the header fields, and its Details class holds the keys for each trailer row.
Imports MinetraLogic
Imports eFacturasCore
Imports System.Linq
Imports System.Xml.Serialization

Namespace EntityObjects
    Public Class CLS_eAutoTransporteFederal_Info : Implements ICloneable

        Private m_NombreAseguradora As String
        Private m_NumPolizaSeguro As String


#Region "Constructors"
        ''' <summary>
        ''' Assigns the two private fields to the general insurer pair and also to the
        ''' civil-liability pair, so both pairs start with the same values.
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
        Public Property PrimaSeguro As Decimal
        Public Property ConfigVehicular As String
        Public Property PlacaVM As String
        Public Property AnioModeloVM As Decimal

        ''' <summary>
        ''' Stays Nothing until a caller assigns a list, and Clone checks for that case.
        ''' </summary>
        Public Property Remolques As List(Of CLS_Remolque_Info)
#End Region

        ''' <summary>
        ''' Constant keys that match the property names, except Id, which maps to NUM_DOC.
        ''' </summary>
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
            ''' Keys for one trailer row, with the row Id stored under idDet.
            ''' </summary>
            Public Class Details

                Public Const Id As String = "idDet"

                Public Const SubTipoRemolque As String = "SubTipoRemolque"
                Public Const Placa As String = "Placa"


            End Class

        End Class


        Public Class CLS_Remolque_Info : Implements ICloneable

            Public Property Id As Integer
            Public Property SubTipoRemolque As String
            Public Property Placa As String


            Public Function Clone() As Object Implements ICloneable.Clone
                Return Me.MemberwiseClone
            End Function
        End Class


        ''' <summary>
        ''' MemberwiseClone copies the strings and decimals directly, then the trailer list is
        ''' replaced by a new list of cloned trailers. Adding, removing or editing trailers on the
        ''' copy therefore leaves the original unchanged. For example, with two trailers the copy
        ''' holds two new objects carrying the same values.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim obj = CType(Me.MemberwiseClone, CLS_eAutoTransporteFederal_Info)
            If obj.Remolques IsNot Nothing Then
                With obj
                    .Remolques = .Remolques.Select(Function(x) x.Clone).Cast(Of CLS_eAutoTransporteFederal_Info.CLS_Remolque_Info).ToList
                End With
            End If
            Return obj
        End Function


    End Class
End Namespace
