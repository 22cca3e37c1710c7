' Holds the data of an air transport entry as flat Integer and String properties. Each property is
' backed by its own private field, and the setters do no checks. OperacionBookId, OperacionId,
' CartaPorteId and ComprobanteId are plain integers, and nothing here checks that they match an
' existing record. The FieldName constants give the text names used for these values outside the
' class. Clone returns an independent copy because no field holds a mutable object.
Namespace EntityObjects
Public Class CLS_CartaPorteTransporteAereo_Info
    Implements ICloneable

#Region "Declaraciones"

	''' <summary>
	''' Backs Id and stays at 0 until assigned, since the constructor sets nothing.
	''' </summary>
	Dim _Id As Integer
	Dim _OperacionBookId As Integer
	Dim _OperacionId As Integer
	Dim _CartaPorteId As Integer
	''' <summary>
	''' String fields start as Nothing, not as empty text, so readers must handle Nothing for any
	''' value that was never set.
	''' </summary>
	Dim _PermisoSCT As String
	Dim _NumPermisoSCT As String
	Dim _MatriculaAeronave As String
	Dim _NombreAseguradora As String
	Dim _NumPolizaSeguro As String
	Dim _NumeroGuia As String
	Dim _LugarContrato As String
	''' <summary>
	''' The Transportista and Embarcador groups hold the same kinds of values, once for each party:
	''' RFC, Nombre, NumRegIdTrib and ResidenciaFiscal. Only the Transportista side also has a
	''' Codigo.
	''' </summary>
	Dim _RFCTransportista As String
	Dim _NombreTransportista As String
	Dim _NumRegIdTribTransportista As String
	Dim _CodigoTransportista As String
	Dim _ResidenciaFiscalTransportista As String
	Dim _RFCEmbarcador As String
	Dim _NombreEmbarcador As String
	Dim _NumRegIdTribEmbarcador As String
	Dim _ResidenciaFiscalEmbarcador As String
	Dim _ComprobanteId As Integer
    ' EntityFields
	Public Class FieldName
		''' <summary>
		''' Id is the one constant whose text differs from its property name: it maps to NUM_DOC.
		''' Code that looks up this key by the property name will not find it.
		''' </summary>
		Public Const Id As String = "NUM_DOC"
		''' <summary>
		''' The remaining constants repeat their property names exactly, so renaming a property also
		''' needs its constant renamed to keep the two matching.
		''' </summary>
		Public Const OperacionBookId As String = "OperacionBookId"
		Public Const OperacionId As String = "OperacionId"
		Public Const CartaPorteId As String = "CartaPorteId"
		Public Const PermisoSCT As String = "PermisoSCT"
		Public Const NumPermisoSCT As String = "NumPermisoSCT"
		Public Const MatriculaAeronave As String = "MatriculaAeronave"
		Public Const NombreAseguradora As String = "NombreAseguradora"
		Public Const NumPolizaSeguro As String = "NumPolizaSeguro"
		Public Const NumeroGuia As String = "NumeroGuia"
		Public Const LugarContrato As String = "LugarContrato"
		Public Const RFCTransportista As String = "RFCTransportista"
		Public Const NombreTransportista As String = "NombreTransportista"
		Public Const NumRegIdTribTransportista As String = "NumRegIdTribTransportista"
		Public Const CodigoTransportista As String = "CodigoTransportista"
		Public Const ResidenciaFiscalTransportista As String = "ResidenciaFiscalTransportista"
		Public Const RFCEmbarcador As String = "RFCEmbarcador"
		Public Const NombreEmbarcador As String = "NombreEmbarcador"
		Public Const NumRegIdTribEmbarcador As String = "NumRegIdTribEmbarcador"
		Public Const ResidenciaFiscalEmbarcador As String = "ResidenciaFiscalEmbarcador"
		Public Const ComprobanteId As String = "ComprobanteId"
	End Class

#End Region

#Region "Constructor"

	''' <summary>
	''' MyBase.New here is Object's constructor, so a new instance has every Integer at 0 and every
	''' String at Nothing.
	''' </summary>
	Public Sub New()
        MyBase.new()
    End Sub

#End Region

#Region "Properties"

	''' <summary>
	''' Id and the other properties pass straight through to their fields, so any value is stored as
	''' given, including 0, negative numbers or Nothing.
	''' </summary>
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
	Public Property PermisoSCT As String
		Get
			Return _PermisoSCT
		End Get
		Set(value As String)
			_PermisoSCT = value
		End Set
	End Property
	Public Property NumPermisoSCT As String
		Get
			Return _NumPermisoSCT
		End Get
		Set(value As String)
			_NumPermisoSCT = value
		End Set
	End Property
	Public Property MatriculaAeronave As String
		Get
			Return _MatriculaAeronave
		End Get
		Set(value As String)
			_MatriculaAeronave = value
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
	Public Property NumeroGuia As String
		Get
			Return _NumeroGuia
		End Get
		Set(value As String)
			_NumeroGuia = value
		End Set
	End Property
	Public Property LugarContrato As String
		Get
			Return _LugarContrato
		End Get
		Set(value As String)
			_LugarContrato = value
		End Set
	End Property
	Public Property RFCTransportista As String
		Get
			Return _RFCTransportista
		End Get
		Set(value As String)
			_RFCTransportista = value
		End Set
	End Property
	Public Property NombreTransportista As String
		Get
			Return _NombreTransportista
		End Get
		Set(value As String)
			_NombreTransportista = value
		End Set
	End Property
	Public Property NumRegIdTribTransportista As String
		Get
			Return _NumRegIdTribTransportista
		End Get
		Set(value As String)
			_NumRegIdTribTransportista = value
		End Set
	End Property
	Public Property CodigoTransportista As String
		Get
			Return _CodigoTransportista
		End Get
		Set(value As String)
			_CodigoTransportista = value
		End Set
	End Property
	Public Property ResidenciaFiscalTransportista As String
		Get
			Return _ResidenciaFiscalTransportista
		End Get
		Set(value As String)
			_ResidenciaFiscalTransportista = value
		End Set
	End Property
	Public Property RFCEmbarcador As String
		Get
			Return _RFCEmbarcador
		End Get
		Set(value As String)
			_RFCEmbarcador = value
		End Set
	End Property
	Public Property NombreEmbarcador As String
		Get
			Return _NombreEmbarcador
		End Get
		Set(value As String)
			_NombreEmbarcador = value
		End Set
	End Property
	Public Property NumRegIdTribEmbarcador As String
		Get
			Return _NumRegIdTribEmbarcador
		End Get
		Set(value As String)
			_NumRegIdTribEmbarcador = value
		End Set
	End Property
	Public Property ResidenciaFiscalEmbarcador As String
		Get
			Return _ResidenciaFiscalEmbarcador
		End Get
		Set(value As String)
			_ResidenciaFiscalEmbarcador = value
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
    ''' A shallow MemberwiseClone is enough because every field is an Integer or an immutable
    ''' String, so setting a property on the copy never changes the original. Adding a list or
    ''' another mutable field would need its own copy step here, as the rail classes have.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function


#End Region


End Class
End Namespace
