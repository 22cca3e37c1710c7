' Specializes CLS_TipoFigura_Info and overrides Clone to give the copy its own Domicilio when one
' is set, so address edits on either object stay separate. FieldName reuses the base keys
' unchanged.
Namespace EntityObjects
    Public Class CLS_eNotificado_Info
        Inherits CLS_TipoFigura_Info
        Implements ICloneable

        Public Sub New()
            MyBase.New()
        End Sub

        Public Overrides Function Clone() As Object Implements ICloneable.Clone

            Dim obj As CLS_eNotificado_Info = DirectCast(Me.MemberwiseClone(), CLS_eNotificado_Info)

            If Not obj.Domicilio Is Nothing Then
                obj.Domicilio = DirectCast(obj.Domicilio.Clone(), CLS_Domicilio_Info)
            End If

            Return obj

        End Function

        Public Class FieldName
            Inherits CLS_TipoFigura_Info.FieldName
        End Class

    End Class
End Namespace
