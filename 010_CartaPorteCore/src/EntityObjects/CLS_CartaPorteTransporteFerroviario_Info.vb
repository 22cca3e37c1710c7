' Describes a rail transport entry that owns two lists: DerechosDePaso, held as the nested
' CLS_DerechoDePaso_Info class, and Carros, held as CLS_CartaPorteTransporteFerroviarioCarro_Info.
' FieldName holds the entry's column-name constants, and its Details class covers only the
' DerechoDePaso row; car values are named by the car class's own FieldName. Clone copies down
' through every level, so the copy shares no list, DerechoDePaso, car or container with the
' original.
Namespace EntityObjects
Public Class CLS_CartaPorteTransporteFerroviario_Info
    Implements ICloneable

#Region "Declaraciones"

	Dim _Id As Integer
	Dim _OperacionBookId As Integer
	Dim _OperacionId As Integer
	Dim _CartaPorteId As Integer
	Dim _TipoDeServicio As String
	Dim _TipoDeTrafico As String
	Dim _NombreAseguradora As String
	Dim _NumPolizaSeguro As String
	Dim _Concesionario As String
	''' <summary>
	''' Both lists start as Nothing because the constructor creates neither, and Clone checks each
	''' one separately.
	''' </summary>
	Dim _DerechosDePaso As List(Of CLS_DerechoDePaso_Info)
    Dim _Carros As List(Of CLS_CartaPorteTransporteFerroviarioCarro_Info)
    Dim _ComprobanteId As Integer
    ' EntityFields
    Public Class FieldName
		Public Const Id As String = "NUM_DOC"
		Public Const OperacionBookId As String = "OperacionBookId"
		Public Const OperacionId As String = "OperacionId"
		Public Const CartaPorteId As String = "CartaPorteId"
		Public Const TipoDeServicio As String = "TipoDeServicio"
		Public Const TipoDeTrafico As String = "TipoDeTrafico"
		Public Const NombreAseguradora As String = "NombreAseguradora"
		Public Const NumPolizaSeguro As String = "NumPolizaSeguro"
		Public Const Concesionario As String = "Concesionario"
		Public Const ComprobanteId As String = "ComprobanteId"

		''' <summary>
		''' Details.Id uses idDet, the same detail key name the car class uses for its containers.
		''' </summary>
		Public Class Details
			Public Const Id As String = "idDet"
			Public Const TipoDerechoDePaso As String = "TipoDerechoDePaso"
			Public Const KilometrajePagado As String = "KilometrajePagado"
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
	Public Property TipoDeServicio As String
		Get
			Return _TipoDeServicio
		End Get
		Set(value As String)
			_TipoDeServicio = value
		End Set
	End Property
	Public Property TipoDeTrafico As String
		Get
			Return _TipoDeTrafico
		End Get
		Set(value As String)
			_TipoDeTrafico = value
		End Set
	End Property
	Public Property NombreAseguradora As String
		Get
			Return _NombreAseguradora
		End Get
		Set(value As String)
			_NombreAseguradora = value
		End Set
	End Property
	Public Property NumPolizaSeguro As String
		Get
			Return _NumPolizaSeguro
		End Get
		Set(value As String)
			_NumPolizaSeguro = value
		End Set
	End Property
	Public Property Concesionario As String
		Get
			Return _Concesionario
		End Get
		Set(value As String)
			_Concesionario = value
		End Set
	End Property
	Public Property DerechosDePaso As List(Of CLS_DerechoDePaso_Info)
		Get
			Return _DerechosDePaso
		End Get
		Set(value As List(Of CLS_DerechoDePaso_Info))
			_DerechosDePaso = value
		End Set
    End Property
    Public Property Carros As List(Of CLS_CartaPorteTransporteFerroviarioCarro_Info)
        Get
            Return _Carros
        End Get
        Set(value As List(Of CLS_CartaPorteTransporteFerroviarioCarro_Info))
            _Carros = value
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

	Public Function Clone() As Object Implements ICloneable.Clone

		' MyBase.MemberwiseClone is Object's method and copies this whole instance, including both
		' lists by reference. The two lines below then replace those references with new lists.
		Dim lo_Obj = CType(MyBase.MemberwiseClone(), CLS_CartaPorteTransporteFerroviario_Info)

		' Example: an entry with one DerechoDePaso and three Carros gets a new list with one
		' cloned DerechoDePaso and a new list with three cloned cars. If DerechosDePaso is Nothing
		' it stays Nothing, and Carros is still copied.
		If lo_Obj.DerechosDePaso IsNot Nothing Then lo_Obj.DerechosDePaso = (From x As CLS_DerechoDePaso_Info In DerechosDePaso Select y = x.Clone).Cast(Of CLS_DerechoDePaso_Info).ToList()
        ' Each car's Clone also copies its Contenedores, so editing a container reached through
        ' the copy does not change the original.
        If lo_Obj.Carros IsNot Nothing Then lo_Obj.Carros = (From x As CLS_CartaPorteTransporteFerroviarioCarro_Info In Carros Select y = x.Clone).Cast(Of CLS_CartaPorteTransporteFerroviarioCarro_Info).ToList()

        Return lo_Obj

	End Function

	Public Class CLS_DerechoDePaso_Info
		Implements ICloneable

		Public Property Id As Integer
		Public Property TipoDerechoDePaso As String
		Public Property KilometrajePagado As Decimal

		''' <summary>
		''' A shallow copy is enough here because the fields are an Integer, a String and a Decimal.
		''' </summary>
		Public Function Clone() As Object Implements ICloneable.Clone
			Return Me.MemberwiseClone()
		End Function

	End Class

#End Region

End Class
End Namespace
