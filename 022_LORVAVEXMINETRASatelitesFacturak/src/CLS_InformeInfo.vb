' Groups the company, document, operation and document-type objects with a DataSet into one
' holder, and every property starts as Nothing.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

''' <summary>
''' The parts are independent: setting one property leaves the others unchanged. Reading one that
''' was never assigned returns Nothing, so callers need to check each before use.
''' </summary>
Public Class CLS_InformeInfo

#Region " Class Member Declarations "
	Private m_CompaniaInfo As CLS_CompaniaInfo
	Private m_ComprobanteInfo As CLS_ComprobanteInfo
	Private m_OperacionInfo As CLS_OperacionInfo
	Private m_TipoInfo As CLS_TipoComprobanteInfo
	Private m_DataSet As DataSet
#End Region

#Region " Constructors "
	'-------------------------------------------------------------------------------
	Public Sub New()
		m_CompaniaInfo = Nothing
		m_ComprobanteInfo = Nothing
		m_OperacionInfo = Nothing
		m_TipoInfo = Nothing
		m_DataSet = Nothing
	End Sub
#End Region

#Region " Class Property Declarations "
	Public Property Compania() As CLS_CompaniaInfo
		Get
			Return m_CompaniaInfo
		End Get
		Set(ByVal Value As CLS_CompaniaInfo)
			m_CompaniaInfo = Value
		End Set
	End Property

	Public Property Comprobante() As CLS_ComprobanteInfo
		Get
			Return m_ComprobanteInfo
		End Get
		Set(ByVal Value As CLS_ComprobanteInfo)
			m_ComprobanteInfo = Value
		End Set
	End Property

	Public Property Operacion() As CLS_OperacionInfo
		Get
			Return m_OperacionInfo
		End Get
		Set(ByVal Value As CLS_OperacionInfo)
			m_OperacionInfo = Value
		End Set
	End Property

	Public Property TipoComprobante() As CLS_TipoComprobanteInfo
		Get
			Return m_TipoInfo
		End Get
		Set(ByVal Value As CLS_TipoComprobanteInfo)
			m_TipoInfo = Value
		End Set
	End Property

	''' <summary>
	''' DataSet is a reference type, so DataSource stores and returns the same instance it was
	''' given, and changes made through it are visible to every holder of that DataSet.
	''' </summary>
	Public Property DataSource() As DataSet
		Get
			Return m_DataSet
		End Get
		Set(ByVal Value As DataSet)
			m_DataSet = Value
		End Set
	End Property
#End Region

End Class
