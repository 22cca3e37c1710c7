' Holds a document's Id and its list of pedimento entries. Clone gives a copy whose list and
' entries are independent of the original, and FieldName supplies the string keys for the header
' and detail fields.
Imports System.Linq

Namespace EntityObjects
    Public Class CLS_CartaPortePedimento_Info : Implements ICloneable

#Region "Properties"
        Public Property Id As Integer
        Public Property Pedimentos As List(Of CLS_Pedimento_Info)

#End Region

        Public Class FieldName

            Public Const Id As String = "NUM_DOC"


            Public Class Details

                Public Const Id As String = "idDet"

                Public Const Pedimento As String = "Pedimento"


            End Class

        End Class


        Public Class CLS_Pedimento_Info : Implements ICloneable

            Public Property Id As Integer
            Public Property Pedimento As String

            Public Function Clone() As Object Implements ICloneable.Clone
                Return Me.MemberwiseClone
            End Function
        End Class

        ''' <summary>
        ''' Copies the Id shallowly, then rebuilds Pedimentos from a clone of each item. A Nothing
        ''' list stays Nothing, and an empty list becomes a new empty list.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim obj = CType(Me.MemberwiseClone, CLS_CartaPortePedimento_Info)
            If obj.Pedimentos IsNot Nothing Then
                With obj
                    .Pedimentos = .Pedimentos.Select(Function(x) x.Clone).Cast(Of CLS_CartaPortePedimento_Info.CLS_Pedimento_Info).ToList
                End With
            End If
            Return obj
        End Function

    End Class
End Namespace
