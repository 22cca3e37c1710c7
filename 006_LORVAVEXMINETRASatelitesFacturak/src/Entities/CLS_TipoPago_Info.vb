' Holds one payment-type string and tests whether another instance carries the same string.
Namespace Entities

    Public Class CLS_TipoPago_Info
        Public Const TipoPago As String = "TipoPago"

        Private _TipoDePago As String
        Public Property TipoDePago() As String
            Get
                Return _TipoDePago
            End Get
            Set(ByVal value As String)
                _TipoDePago = value
            End Set
        End Property

        ''' <summary>
        ''' VB's string = treats Nothing and "" as equal, and its case handling follows Option
        ''' Compare; passing Nothing as TipoInfo throws.
        ''' </summary>
        Public Function FindBy(TipoInfo As CLS_TipoPago_Info) As Boolean
            Return TipoInfo.TipoDePago = TipoDePago
        End Function

    End Class

End Namespace
