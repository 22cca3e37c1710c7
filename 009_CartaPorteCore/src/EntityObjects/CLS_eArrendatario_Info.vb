' Specializes CLS_TipoFigura_Info, whose members it inherits, and overrides Clone so the copy gets
' its own Domicilio instead of sharing the source's address object.
Namespace EntityObjects
    Public Class CLS_eArrendatario_Info
        Inherits CLS_TipoFigura_Info
        Implements ICloneable

        Public Sub New()
            MyBase.New()
        End Sub

        Public Overrides Function Clone() As Object Implements ICloneable.Clone

            Dim obj As CLS_eArrendatario_Info = DirectCast(Me.MemberwiseClone(), CLS_eArrendatario_Info)

            ' Without this step the copy would point at the same address object, so edits through
            ' one would show in the other.
            If Not obj.Domicilio Is Nothing Then
                obj.Domicilio = DirectCast(obj.Domicilio.Clone(), CLS_Domicilio_Info)
            End If

            Return obj

        End Function

        Public Class FieldName
            Inherits CLS_TipoFigura_Info.FieldName
            Public Shadows Class Details
                Inherits CLS_TipoFigura_Info.FieldName.Details
            End Class
        End Class

    End Class
End Namespace
