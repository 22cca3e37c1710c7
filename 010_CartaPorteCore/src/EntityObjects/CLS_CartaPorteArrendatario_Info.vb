' Carries the ids that link an arrendatario figure to its operation book, operation, carta porte
' and comprobante, on top of the data inherited from CLS_TipoFigura_Info. It can also copy itself.
' Clone overrides the base Clone: it copies every field shallowly, then gives the copy its own
' clone of the inherited Domicilio, so the copy and the original hold separate Domicilio objects.
Namespace EntityObjects
Public Class CLS_CartaPorteArrendatario_Info
    Inherits CLS_TipoFigura_Info
    Implements ICloneable

#Region " Class FieldName "

    ''' <summary>
    ''' Inherits the base FieldName, so callers reach the base's column names and these four through
    ''' one class. Each constant here equals the name of its property.
    ''' </summary>
    Public Class FieldName
        Inherits CLS_TipoFigura_Info.FieldName

        Public Const OperacionBookId As String = "OperacionBookId"
        Public Const OperacionId As String = "OperacionId"
        Public Const CartaPorteId As String = "CartaPorteId"
        Public Const ComprobanteId As String = "ComprobanteId"

    End Class

#End Region

#Region " Properties "

    Private _OperacionBookId As Integer
    Private _OperacionId As Integer
    Private _CartaPorteId As Integer
    Private _ComprobanteId As Integer

#End Region

    Public Property OperacionBookId As Integer
        Get
            Return _OperacionBookId
        End Get
        Set(value As Integer)
            _OperacionBookId = value
        End Set
    End Property

    Public Property OperacionId As Integer
        Get
            Return _OperacionId
        End Get
        Set(value As Integer)
            _OperacionId = value
        End Set
    End Property

    Public Property CartaPorteId As Integer
        Get
            Return _CartaPorteId
        End Get
        Set(value As Integer)
            _CartaPorteId = value
        End Set
    End Property

    Public Property ComprobanteId As Integer
        Get
            Return _ComprobanteId
        End Get
        Set(value As Integer)
            _ComprobanteId = value
        End Set
    End Property

    Public Overrides Function Clone() As Object Implements System.ICloneable.Clone

        ' MemberwiseClone copies the four integer ids by value. Every inherited reference field is
        ' copied as a shared reference.
        Dim Obj As CLS_CartaPorteArrendatario_Info = DirectCast(Me.MemberwiseClone, CLS_CartaPorteArrendatario_Info)

        ' Skipped when Domicilio is Nothing, since calling Clone on Nothing would throw; the copy
        ' then keeps Nothing as well.
        If Obj.Domicilio IsNot Nothing Then
            Obj.Domicilio = DirectCast(Obj.Domicilio.Clone, CLS_Domicilio_Info)
        End If

        Return Obj

    End Function

End Class
End Namespace
