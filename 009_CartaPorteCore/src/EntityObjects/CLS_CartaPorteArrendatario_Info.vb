' Extends CLS_TipoFigura_Info with four integer keys tying the figure to an operation book,
' operation, carta porte and comprobante. FieldName adds a column-name constant for each new key
' on top of the inherited ones, and Clone gives back an independent copy of the object.
Namespace EntityObjects
    Public Class CLS_CartaPorteArrendatario_Info
        Inherits CLS_TipoFigura_Info
        Implements ICloneable

        Public Shadows Class FieldName
            Inherits CLS_TipoFigura_Info.FieldName
            Public Const OperacionBookId As String = "OperacionBookId"
            Public Const OperacionId As String = "OperacionId"
            Public Const CartaPorteId As String = "CartaPorteId"
            Public Const ComprobanteId As String = "ComprobanteId"
        End Class

        Public Property OperacionBookId As Integer
        Public Property OperacionId As Integer
        Public Property CartaPorteId As Integer
        Public Property ComprobanteId As Integer

#Region "IClone"
        Public Overrides Function Clone() As Object Implements ICloneable.Clone
            Dim tmp = CType(Me.MemberwiseClone(), CLS_CartaPorteArrendatario_Info)
            ' MemberwiseClone leaves the copy pointing at the same Domicilio object, so it is
            ' replaced with Domicilio.Clone to stop edits to one object changing the other; a
            ' Nothing Domicilio stays Nothing.
            If Not tmp.Domicilio Is Nothing Then tmp.Domicilio = CType(tmp.Domicilio.Clone, CLS_Domicilio_Info)
            Return tmp
        End Function

#End Region
    End Class
End Namespace
