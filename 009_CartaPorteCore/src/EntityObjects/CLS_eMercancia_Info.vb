' Describes one transported good: catalogue keys, description, unit, hazardous-material flag,
' packaging and currency, plus an optional weight-and-pieces detail. Clone copies the good
' shallowly and then replaces DetalleMercancia with its own copy, so the two objects share no
' mutable state. FieldName lists the keys used for these values, with the detail's values
' flattened into Det-prefixed keys on the same level.
Namespace EntityObjects
    Public Class CLS_eMercancia_Info
        Implements ICloneable

#Region "Properties"

        Public Property Id As Integer

        Public Property Clave As String

        Public Property BienesTransportados As String

        Public Property ClaveSTCC As String

        Public Property Descripcion As String

        Public Property ClaveUnidad As String

        Public Property Unidad As String

        Public Property MaterialPeligroso As Boolean

        Public Property CveMaterialPeligroso As String

        Public Property Embalaje As String

        Public Property DescripcionEmbalaje As String

        Public Property Moneda As String

        Public Property DetalleMercancia As CLS_DetalleMercancia_Info

#End Region

#Region "Functions"

        Public Function Clone() As Object Implements ICloneable.Clone

            Dim obj As CLS_eMercancia_Info = DirectCast(Me.MemberwiseClone(), CLS_eMercancia_Info)

            ' With no detail the copy keeps Nothing. Otherwise it gets a separate detail, so
            ' changing PesoBruto on the copy leaves the source unchanged.
            If Not obj.DetalleMercancia Is Nothing Then
                obj.DetalleMercancia = DirectCast(obj.DetalleMercancia.Clone(), CLS_eMercancia_Info.CLS_DetalleMercancia_Info)
            End If

            Return obj

        End Function

#End Region

#Region "Childrens"
        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const Clave As String = "Clave"
            Public Const BienesTransportados As String = "BienesTransportados"
            Public Const ClaveSTCC As String = "ClaveSTCC"
            Public Const Descripcion As String = "Descripcion"
            Public Const ClaveUnidad As String = "ClaveUnidad"
            Public Const Unidad As String = "Unidad"
            Public Const MaterialPeligroso As String = "MaterialPeligroso"
            Public Const CveMaterialPeligroso As String = "CveMaterialPeligroso"
            Public Const Embalaje As String = "Embalaje"
            Public Const DescripcionEmbalaje As String = "DescripcionEmbalaje"
            Public Const Moneda As String = "Moneda"
            ''' <summary>
            ''' Det-prefixed keys name the properties of CLS_DetalleMercancia_Info rather than
            ''' properties of this class, for example DetPesoBruto for PesoBruto.
            ''' </summary>
            Public Const DetUnidadPeso As String = "DetUnidadPeso"
            Public Const DetPesoBruto As String = "DetPesoBruto"
            Public Const DetPesoNeto As String = "DetPesoNeto"
            Public Const DetPesoTara As String = "DetPesoTara"
            Public Const DetNumPiezas As String = "DetNumPiezas"
        End Class

        Public Class CLS_DetalleMercancia_Info
            Implements ICloneable

            Public Property UnidadPeso As String

            Public Property PesoBruto As Decimal

            Public Property PesoNeto As Decimal

            Public Property PesoTara As Decimal

            ''' <summary>
            ''' NumPiezas is Decimal like the weights, so it is not limited to whole numbers and
            ''' defaults to 0.
            ''' </summary>
            Public Property NumPiezas As Decimal

            ''' <summary>
            ''' All properties are Decimal or String, so MemberwiseClone alone gives an independent
            ''' copy.
            ''' </summary>
            Public Function Clone() As Object Implements ICloneable.Clone
                Return Me.MemberwiseClone()
            End Function


        End Class

#End Region

    End Class

End Namespace
