' Wraps one nationality string, and FindBy matches two instances by it.
Namespace Entities
    Public Class CLS_TipoNacionalidad_Info

        Public Const TipoNacionalidad As String = "TipoNacion"


        Public Property Nacionalidad As String

        ''' <summary>
        ''' Throws if TipoInfo is Nothing; VB string = treats Nothing and "" as equal.
        ''' </summary>
        Public Function FindBy(ByVal TipoInfo As CLS_TipoNacionalidad_Info) As Boolean
            Return Me.Nacionalidad = TipoInfo.Nacionalidad
        End Function

    End Class

End Namespace
