' Defines four figure types (arrendatario, notificado, operador, propietario) that inherit their
' data and field keys from CLS_TipoFigura_Info and add nothing beyond Clone and FieldName. Each
' overrides Clone to return a copy of its own type whose inherited Domicilio is also cloned.
' Editing the copy's address therefore leaves the original's unchanged.
Namespace EntityObjects
    Public Class CLS_eArrendatario_Info : Inherits CLS_TipoFigura_Info : Implements ICloneable

        ''' <summary>
        ''' MemberwiseClone keeps the runtime type, so the cast succeeds. A Nothing Domicilio is
        ''' left as Nothing.
        ''' </summary>
        Public Overrides Function Clone() As Object Implements ICloneable.Clone
            Dim obj = CType(Me.MemberwiseClone, CLS_eArrendatario_Info)
            If obj.Domicilio IsNot Nothing Then
                obj.Domicilio = obj.Domicilio.Clone
            End If
            Return obj
        End Function

        ''' <summary>
        ''' Adds no keys of its own. It and its Details class re-expose the base keys under this
        ''' type's name.
        ''' </summary>
        Public Class FieldName : Inherits CLS_TipoFigura_Info.FieldName

            Public Class Details : Inherits CLS_TipoFigura_Info.FieldName.Details


            End Class


        End Class

    End Class

    Public Class CLS_eNotificado_Info : Inherits CLS_TipoFigura_Info : Implements ICloneable


        ''' <summary>
        ''' Follows the same pattern as the other figure types: copy the object, then clone the
        ''' address if one is present.
        ''' </summary>
        Public Overrides Function Clone() As Object Implements ICloneable.Clone

            Dim obj = CType(Me.MemberwiseClone, CLS_eNotificado_Info)
            If obj.Domicilio IsNot Nothing Then
                obj.Domicilio = obj.Domicilio.Clone
            End If
            Return obj
        End Function

        Public Class FieldName : Inherits CLS_TipoFigura_Info.FieldName


        End Class

    End Class

    Public Class CLS_eOperador_Info : Inherits CLS_TipoFigura_Info : Implements ICloneable


        Public Overrides Function Clone() As Object Implements ICloneable.Clone
            Dim obj = CType(Me.MemberwiseClone, CLS_eOperador_Info)
            If obj.Domicilio IsNot Nothing Then
                obj.Domicilio = obj.Domicilio.Clone
            End If
            Return obj
        End Function

        Public Class FieldName : Inherits CLS_TipoFigura_Info.FieldName


        End Class

    End Class

    Public Class CLS_ePropietario_Info : Inherits CLS_TipoFigura_Info : Implements ICloneable


        Public Overrides Function Clone() As Object Implements ICloneable.Clone
            Dim obj = CType(Me.MemberwiseClone, CLS_ePropietario_Info)
            If obj.Domicilio IsNot Nothing Then
                obj.Domicilio = obj.Domicilio.Clone
            End If
            Return obj
        End Function

        Public Class FieldName : Inherits CLS_TipoFigura_Info.FieldName

        End Class

    End Class
End Namespace
