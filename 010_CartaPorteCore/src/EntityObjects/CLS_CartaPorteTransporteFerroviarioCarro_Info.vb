' Describes one rail car together with the containers it carries, kept as a list of the nested
' CLS_Contenedor_Info class. FieldName holds the car's column-name constants, and its Details
' class holds those of a container row, so car and container values are named separately. Clone
' copies the car and each of its containers, so the copy shares no container object with the
' original.
Namespace EntityObjects
Public Class CLS_CartaPorteTransporteFerroviarioCarro_Info
    Implements ICloneable

#Region "Declaraciones"

    Dim _Id As Integer
	Dim _OperacionBookId As Integer
	Dim _OperacionId As Integer
	Dim _CartaPorteId As Integer
	Dim _TransporteFerroviarioId As Integer
	Dim _TipoCarro As String
	Dim _MatriculaCarro As String
	Dim _GuiaCarro As String
	Dim _ToneladasNetasCarro As Decimal
	''' <summary>
	''' Starts as Nothing because the constructor does not create a list, so callers must assign one
	''' before adding containers.
	''' </summary>
	Dim _Contenedores As List(Of CLS_Contenedor_Info)
	Dim _ComprobanteId As Integer
    ' EntityFields
	Public Class FieldName
		Public Const Id As String = "NUM_DOC"
		Public Const OperacionBookId As String = "OperacionBookId"
		Public Const OperacionId As String = "OperacionId"
		Public Const CartaPorteId As String = "CartaPorteId"
		Public Const TransporteFerroviarioId As String = "TransporteFerroviarioId"
		Public Const TipoCarro As String = "TipoCarro"
		Public Const MatriculaCarro As String = "MatriculaCarro"
		Public Const GuiaCarro As String = "GuiaCarro"
		Public Const ToneladasNetasCarro As String = "ToneladasNetasCarro"
		Public Const ComprobanteId As String = "ComprobanteId"

		Public Class Details
			''' <summary>
			''' A container's own Id goes under idDet, which keeps it apart from the car's Id that
			''' FieldName maps to NUM_DOC.
			''' </summary>
			Public Const Id As String = "idDet"
			Public Const TipoContenedor As String = "TipoContenedor"
			Public Const PesoContenedorVacio As String = "PesoContenedorVacio"
			Public Const PesoNetoMercancia As String = "PesoNetoMercancia"
		End Class
	End Class

#End Region

#Region "Constructor"

	Public Sub New()
        MyBase.new()
    End Sub

#End Region

#Region "Properties"

    Public Property Id As Integer
		Get
			Return _Id
		End Get
		Set(value As Integer)
			_Id = value
		End Set
	End Property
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
	Public Property TransporteFerroviarioId As Integer
		Get
			Return _TransporteFerroviarioId
		End Get
		Set(value As Integer)
			_TransporteFerroviarioId = value
		End Set
	End Property
	Public Property TipoCarro As String
		Get
			Return _TipoCarro
		End Get
		Set(value As String)
			_TipoCarro = value
		End Set
	End Property
	Public Property MatriculaCarro As String
		Get
			Return _MatriculaCarro
		End Get
		Set(value As String)
			_MatriculaCarro = value
		End Set
	End Property
	Public Property GuiaCarro As String
		Get
			Return _GuiaCarro
		End Get
		Set(value As String)
			_GuiaCarro = value
		End Set
	End Property
	Public Property ToneladasNetasCarro As Decimal
		Get
			Return _ToneladasNetasCarro
		End Get
		Set(value As Decimal)
			_ToneladasNetasCarro = value
		End Set
	End Property
	Public Property Contenedores As List(Of CLS_Contenedor_Info)
		Get
			Return _Contenedores
		End Get
		Set(value As List(Of CLS_Contenedor_Info))
			_Contenedores = value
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
    ''' Example: a car with two containers yields a copy holding a new list of two new container
    ''' objects. Changing PesoNetoMercancia on the copy's first container leaves the original's
    ''' value unchanged. A Nothing list stays Nothing, and an empty list becomes a new empty list.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim lo_Obj = CType(Me.MemberwiseClone(), CLS_CartaPorteTransporteFerroviarioCarro_Info)

        If lo_Obj.Contenedores IsNot Nothing Then
            ' The query reads the original's list, which at this point is the same list the copy
            ' points to. Cast is needed because Clone returns Object, and ToList builds the list
            ' now instead of leaving a query over the original.
            lo_Obj.Contenedores = (From x As CLS_Contenedor_Info In Contenedores Select y = x.Clone).Cast(Of CLS_Contenedor_Info).ToList()
        End If

        Return lo_Obj
    End Function

    Public Class CLS_Contenedor_Info
        Implements ICloneable

        Public Property Id As Integer
        Public Property TipoContenedor As String
        Public Property PesoContenedorVacio As Decimal
        Public Property PesoNetoMercancia As Decimal

        ''' <summary>
        ''' MemberwiseClone is enough for a container, whose fields are an Integer, a String and two
        ''' Decimals.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

    End Class

#End Region

End Class
End Namespace
