' Represents one transported good with its codes, description, unit, hazardous-material flag and
' code, packaging and currency. It also holds an optional nested detail with weights and piece
' count. FieldName flattens both levels into one set of keys, and Clone copies the good together
' with its own detail object.
Namespace EntityObjects
    Public Class CLS_eMercancia_Info : Implements ICloneable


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
            ''' The Det prefix marks the keys for CLS_DetalleMercancia_Info properties, for example
            ''' DetPesoBruto for PesoBruto. These keys sit alongside the good's own keys.
            ''' </summary>
            Public Const DetUnidadPeso As String = "DetUnidadPeso"
            Public Const DetPesoBruto As String = "DetPesoBruto"
            Public Const DetPesoNeto As String = "DetPesoNeto"
            Public Const DetPesoTara As String = "DetPesoTara"
            Public Const DetNumPiezas As String = "DetNumPiezas"


        End Class

        ''' <summary>
        ''' Weights and piece count are Decimal, so fractional values are representable. Every field
        ''' is a Decimal or a string, so MemberwiseClone yields an independent copy.
        ''' </summary>
        Public Class CLS_DetalleMercancia_Info : Implements ICloneable


            Public Property UnidadPeso As String
            Public Property PesoBruto As Decimal
            Public Property PesoNeto As Decimal
            Public Property PesoTara As Decimal
            Public Property NumPiezas As Decimal
            Public Function Clone() As Object Implements ICloneable.Clone
                Return Me.MemberwiseClone
            End Function
        End Class

        ''' <summary>
        ''' Takes a shallow copy first, then clones the detail so that edits to the copy's weights
        ''' do not reach the original. A Nothing detail stays Nothing. Clone returns Object, so the
        ''' assignment relies on an implicit narrowing conversion.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim obj = CType(Me.MemberwiseClone, CLS_eMercancia_Info)
            If obj.DetalleMercancia IsNot Nothing Then
                obj.DetalleMercancia = obj.DetalleMercancia.Clone
            End If
            Return obj
        End Function

    End Class
End Namespace
