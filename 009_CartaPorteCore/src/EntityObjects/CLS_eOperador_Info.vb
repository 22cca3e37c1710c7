' An operator figure; its Clone copies the address separately, while MemberwiseClone carries the
' PartesTransporte reference over unchanged. FieldName inherits every base key.
Namespace EntityObjects

    Public Class CLS_eOperador_Info
        Inherits CLS_TipoFigura_Info
        Implements ICloneable

        Public Sub New()
            MyBase.New()

        End Sub

        ''' <summary>
        ''' Overrides the base copy, returning the derived type.
        ''' </summary>
        Public Overrides Function Clone() As Object Implements ICloneable.Clone
            Dim copy As CLS_eOperador_Info = Me.MemberwiseClone

            If copy.Domicilio IsNot Nothing Then copy.Domicilio = copy.Domicilio.Clone

            Return copy

        End Function

        Public Shadows Class FieldName

            Inherits CLS_TipoFigura_Info.FieldName

        End Class

    End Class

End Namespace
