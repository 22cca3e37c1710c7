' Models a list of customs-entry records keyed by Id. Clone produces a copy whose Pedimentos list
' and items are independent of the source. FieldName supplies string keys for the header and for
' each detail row.
Namespace EntityObjects
    Public Class CLS_CartaPortePedimento_Info
        Implements ICloneable

#Region "Properties"

        Public Property Id() As Integer

        Public Property Pedimentos() As List(Of CLS_Pedimento_Info)

#End Region

#Region "Function"

        Public Function Clone() As Object Implements ICloneable.Clone

            Dim obj As CLS_CartaPortePedimento_Info = DirectCast(Me.MemberwiseClone(), CLS_CartaPortePedimento_Info)

            ' A Nothing list stays Nothing in the copy. Otherwise each item is cloned into a new
            ' list, so changes to the copy's rows don't reach the original.
            If Not obj.Pedimentos Is Nothing Then
                obj.Pedimentos = obj.Pedimentos.Select(Function(x) x.Clone()).Cast(Of CLS_Pedimento_Info).ToList
            End If

            Return obj

        End Function

        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Class Details
                Public Const Id As String = "idDet"
                Public Const Pedimento As String = "Pedimento"
            End Class
        End Class

#End Region

#Region "Childrens"

        Public Class CLS_Pedimento_Info
            Implements ICloneable

            Public Property Id() As Integer
            Public Property Pedimento As String
            Public Function Clone() As Object Implements ICloneable.Clone
                Return Me.MemberwiseClone()
            End Function
        End Class

#End Region

    End Class

End Namespace
