' Holds one nationality string and tests whether another instance carries the same string.
Namespace Entities

    Public Class CLS_TipoNacionalidad_Info
        Public Const TipoNacionalidad As String = "TipoNacion"

        Private _Nacionalidad As String
        Public Property Nacionalidad() As String
            Get
                Return _Nacionalidad
            End Get
            Set(ByVal value As String)
                _Nacionalidad = value
            End Set
        End Property

        ''' <summary>
        ''' VB's string = treats Nothing and "" as equal, and its case handling follows the
        ''' project's Option Compare setting; a Nothing argument throws.
        ''' </summary>
        Public Function FindBy(TipoInfo As CLS_TipoNacionalidad_Info) As Boolean
            Return TipoInfo.Nacionalidad = Nacionalidad
        End Function

    End Class

End Namespace
