' Holds one goods line of a carta porte and the string keys that name its stored fields. FieldName
' gives one constant per scalar property, plus Det-prefixed keys for the flattened
' DetalleMercancia values and a nested Details set for each transported-quantity row. The
' constructor starts CantidadesTransportadas as an empty list. DetalleMercancia, Pedimentos and
' GuiasIdentificacion start as Nothing. Clone takes a member-wise copy and then replaces the
' detail object and every transported-quantity row with copies of their own, so edits to those
' parts of the copy do not reach the original.
Imports System.Runtime.CompilerServices
Imports MinetraCore.CoreExtenssions

Namespace EntityObjects
    Public Class CLS_CartaPorteMercancia_Info
        Implements ICloneable

        ''' <summary>
        ''' Most keys equal their property names. Id and the Det and Details keys do not, so code
        ''' that maps fields by these keys must not assume key and property share a name.
        ''' </summary>
        Public Class FieldName

            ''' <summary>
            ''' The Id property is stored under the key NUM_DOC, not under Id.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const OperacionBookId As String = "OperacionBookId"
            Public Const OperacionId As String = "OperacionId"
            Public Const CartaPorteId As String = "CartaPorteId"
            Public Const Clave As String = "Clave"
            Public Const BienesTransportados As String = "BienesTransportados"
            Public Const ClaveSTCC As String = "ClaveSTCC"
            Public Const Descripcion As String = "Descripcion"
            Public Const Cantidad As String = "Cantidad"
            Public Const ClaveUnidad As String = "ClaveUnidad"
            Public Const Unidad As String = "Unidad"
            Public Const Dimensiones As String = "Dimensiones"
            Public Const MaterialPeligroso As String = "MaterialPeligroso"
            Public Const CveMaterialPeligroso As String = "CveMaterialPeligroso"
            Public Const Embalaje As String = "Embalaje"
            Public Const DescripcionEmbalaje As String = "DescripcionEmbalaje"
            Public Const PesoEnKg As String = "PesoEnKg"
            Public Const ValorMercancia As String = "ValorMercancia"
            Public Const Moneda As String = "Moneda"
            Public Const FraccionArancelaria As String = "FraccionArancelaria"
            Public Const UUIDComercioExterior As String = "UUIDComercioExterior"
            ''' <summary>
            ''' These five keys stand for UnidadPeso, PesoBruto, PesoNeto, PesoTara and NumPiezas of
            ''' DetalleMercancia, written flat next to the parent fields with a Det prefix.
            ''' </summary>
            Public Const DetUnidadPeso As String = "DetUnidadPeso"
            Public Const DetPesoBruto As String = "DetPesoBruto"
            Public Const DetPesoNeto As String = "DetPesoNeto"
            Public Const DetPesoTara As String = "DetPesoTara"
            Public Const DetNumPiezas As String = "DetNumPiezas"
            Public Const PedimentosId As String = "PedimentosId"
            Public Const GuiasIdentificacionId As String = "GuiasIdentificacionId"
            Public Const ComprobanteId As String = "ComprobanteId"

            ''' <summary>
            ''' Keys for each CLS_CantidadTransporta_Info row. The row Id uses idDet, so it is kept
            ''' apart from the parent's NUM_DOC.
            ''' </summary>
            Public Class Details

                Public Const Id As String = "idDet"
                Public Const CantidadTransporta As String = "CantidadTransporta"
                Public Const IDOrigen As String = "IDOrigen"
                Public Const IDDestino As String = "IDDestino"
                Public Const CveTransporte As String = "CveTransporte"

            End Class

        End Class

        ''' <summary>
        ''' Only the list of transported quantities is created here. Callers can add rows to it at
        ''' once, but must still check the other reference properties for Nothing.
        ''' </summary>
        Sub New()

            Me.CantidadesTransportadas = New List(Of CLS_CantidadTransporta_Info)

        End Sub

        Public Property Id As Integer
        Public Property OperacionBookId As Integer
        Public Property OperacionId As Integer
        Public Property CartaPorteId As Integer
        Public Property Clave As String
        Public Property BienesTransportados As String
        Public Property ClaveSTCC As String
        Public Property Descripcion As String
        Public Property Cantidad As Decimal
        Public Property ClaveUnidad As String
        Public Property Unidad As String
        Public Property Dimensiones As String
        Public Property MaterialPeligroso As Boolean
        Public Property CveMaterialPeligroso As String
        Public Property Embalaje As String
        Public Property DescripcionEmbalaje As String
        Public Property PesoEnKg As Decimal
        Public Property ValorMercancia As Decimal
        Public Property Moneda As String
        Public Property FraccionArancelaria As String
        Public Property UUIDComercioExterior As String
        ''' <summary>
        ''' Nothing until a caller assigns it. Clone checks for that before copying.
        ''' </summary>
        Public Property DetalleMercancia As CLS_DetalleMercancia_Info

        Public Property CantidadesTransportadas As List(Of CLS_CantidadTransporta_Info)
        Public Property PedimentosId As Integer
        ''' <summary>
        ''' Pedimentos and GuiasIdentificacion are not copied in depth by Clone. After a clone, both
        ''' objects point to the same list instances.
        ''' </summary>
        Public Property Pedimentos As List(Of CLS_CartaPortePedimento_Info.CLS_Pedimento_Info)
        Public Property GuiasIdentificacionId As Integer
        Public Property GuiasIdentificacion As List(Of CLS_CartaPorteGuiaIdentificacion_Info.CLS_GuiaIdentificacion_Info)

        Public Property ComprobanteId As Integer

#Region "Clone"

        ''' <summary>
        ''' MemberwiseClone copies every value field and every reference as it is. The two blocks
        ''' below then swap in new instances for the detail object and the quantity rows.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            ' Creamos nuestra copia a partir de un MemberWiseCopy de nuestro objeto
            Dim info As CLS_CartaPorteMercancia_Info = Me.MemberwiseClone ' Realizamos un MemeberWiseCopy
            If info.DetalleMercancia IsNot Nothing Then
                info.DetalleMercancia = info.DetalleMercancia.Clone
            End If

            ' The property has a public setter and can be set back to Nothing after construction,
            ' so the check is still needed.
            If info.CantidadesTransportadas IsNot Nothing Then
                ' Each row's Clone returns Object, so Cast turns the rows back into
                ' CLS_CantidadTransporta_Info. ToList builds a new list, so adding or removing
                ' rows on the copy leaves the original's list alone.
                info.CantidadesTransportadas = info.CantidadesTransportadas.Select(Function(ByVal x As CLS_CantidadTransporta_Info) x.Clone).Cast(Of CLS_CantidadTransporta_Info).ToList
            End If

            Return info
        End Function

#End Region

        ''' <summary>
        ''' Holds only Decimal and String values. Strings are immutable, so a member-wise copy is
        ''' fully independent of its source.
        ''' </summary>
        Public Class CLS_DetalleMercancia_Info
            Implements ICloneable

            Public Property UnidadPeso As String
            Public Property PesoBruto As Decimal
            Public Property PesoNeto As Decimal
            Public Property PesoTara As Decimal
            Public Property NumPiezas As Decimal

#Region "Clone"

            Public Function Clone() As Object Implements ICloneable.Clone
                ' Creamos nuestra copia a partir de un MemeberWiseCopy de nuestro objeto
                Return Me.MemberwiseClone ' Realizamos un MemeberWiseCopy
            End Function

#End Region

        End Class

        ''' <summary>
        ''' One row of quantity moved between an origin ID and a destination ID. Like the detail
        ''' class, it holds only value types and strings, so MemberwiseClone is enough to copy it.
        ''' </summary>
        Public Class CLS_CantidadTransporta_Info
            Implements ICloneable

            Public Property Id As Integer
            Public Property CantidadTransporta As Decimal
            Public Property IDOrigen As String
            Public Property IDDestino As String
            Public Property CveTransporte As String

#Region "Clone"

            Public Function Clone() As Object Implements ICloneable.Clone
                ' Creamos nuestra copia a partir de un MemeberWiseCopy de nuestro objeto
                Return Me.MemberwiseClone ' Realizamos un MemeberWiseCopy
            End Function

#End Region

        End Class

    End Class

End Namespace
