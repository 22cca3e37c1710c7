' Defines three party records for a carta porte: notificado, operador and propietario. Each
' extends CLS_TipoFigura_Info with the same four link ids and matching FieldName keys. Each
' overrides the base Clone. A member-wise copy of all fields, inherited ones included, is taken
' first. Then the inherited Domicilio is replaced with its own clone, so the copy's address can
' change without touching the source.
Imports System.Runtime.CompilerServices

Namespace EntityObjects
    Public Class CLS_CartaPorteNotificado_Info
        Inherits CLS_TipoFigura_Info
        Implements ICloneable

        ''' <summary>
        ''' Inheriting the base FieldName lets the base keys be reached through this nested class,
        ''' with the four link keys added on top.
        ''' </summary>
        Public Class FieldName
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

#Region "Clone"

        ''' <summary>
        ''' Overrides means the base Clone is overridable. Through Implements, an ICloneable
        ''' reference also runs this version. Domicilio is the only member copied in depth here.
        ''' </summary>
        Public Overrides Function Clone() As Object Implements ICloneable.Clone
            ' Creamos nuestra copia a partir de un MemeberWiseCopy de nuestro objeto
            Dim info As CLS_CartaPorteNotificado_Info = Me.MemberwiseClone ' Realizamos un MemeberWiseCopy
            ' Skipping a Nothing Domicilio lets records without an address be cloned without an
            ' exception.
            If info.Domicilio IsNot Nothing Then
                info.Domicilio = info.Domicilio.Clone
            End If

            Return info
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Same shape and Clone logic as the notificado class. A change to one of the three classes
    ''' must be repeated in the others to keep them consistent.
    ''' </summary>
    Public Class CLS_CartaPorteOperador_Info
        Inherits CLS_TipoFigura_Info
        Implements ICloneable

        Public Class FieldName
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

#Region "Clone"

        ''' <summary>
        ''' The copy is made as this type, so the derived link ids come along with the base fields.
        ''' </summary>
        Public Overrides Function Clone() As Object Implements ICloneable.Clone
            ' Creamos nuestra copia a partir de un MemeberWiseCopy de nuestro objeto
            Dim info As CLS_CartaPorteOperador_Info = Me.MemberwiseClone ' Realizamos un MemeberWiseCopy
            If info.Domicilio IsNot Nothing Then
                info.Domicilio = info.Domicilio.Clone
            End If

            Return info
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Third party type with the same link ids and the same cloning rule as the two classes above.
    ''' </summary>
    Public Class CLS_CartaPortePropietario_Info
        Inherits CLS_TipoFigura_Info
        Implements ICloneable

        Public Class FieldName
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

#Region "Clone"

        ''' <summary>
        ''' As in the other two overrides, only the address gets a new instance. Every other
        ''' reference stays shared with the source.
        ''' </summary>
        Public Overrides Function Clone() As Object Implements ICloneable.Clone
            ' Creamos nuestra copia a partir de un MemeberWiseCopy de nuestro objeto
            Dim info As CLS_CartaPortePropietario_Info = Me.MemberwiseClone ' Realizamos un MemeberWiseCopy
            If info.Domicilio IsNot Nothing Then
                info.Domicilio = info.Domicilio.Clone
            End If

            Return info
        End Function

#End Region

    End Class

End Namespace
