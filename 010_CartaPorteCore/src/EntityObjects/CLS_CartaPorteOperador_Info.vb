' Describes an operator record. It adds four integer link keys to the fields it inherits. Its
' FieldName class extends the base FieldName, so inherited and new column-name constants are
' reached through one type. Clone gives a copy whose address object is its own.
Imports NucleoBase.Core

Namespace EntityObjects
Public Class CLS_CartaPorteOperador_Info
    Inherits CLS_TipoFigura_Info
    Implements ICloneable

#Region "Declaraciones"

	Dim _OperacionBookId As Integer
	Dim _OperacionId As Integer
	Dim _CartaPorteId As Integer
	Dim _ComprobanteId As Integer
    ' EntityFields
	Public Class FieldName
		Inherits CLS_TipoFigura_Info.FieldName
		Public Const OperacionBookId As String = "OperacionBookId"
		Public Const OperacionId As String = "OperacionId"
		Public Const CartaPorteId As String = "CartaPorteId"
		Public Const ComprobanteId As String = "ComprobanteId"
	End Class

#End Region

#Region "Constructor"

	Public Sub New()
        MyBase.new()
	End Sub

#End Region

#Region "Properties"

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

    ''' <summary>
    ''' MemberwiseClone copies every field by value, including reference members, so the address is
    ''' cloned again on the next line. Without that step the copy and the original would edit the
    ''' same address object.
    ''' </summary>
    Public Overrides Function Clone() As Object Implements ICloneable.Clone
        Dim lo_Obj = CType(Me.MemberwiseClone(), CLS_CartaPorteOperador_Info)

        If lo_Obj.Domicilio IsNot Nothing Then lo_Obj.Domicilio = CType(lo_Obj.Domicilio.Clone, CLS_Domicilio_Info)
        Return lo_Obj
    End Function

#End Region


End Class
End Namespace
