' Holds plain data carriers for payment complements and related records: a recipient address,
' goods with their specific descriptions, a connection pair, a stored-procedure configuration, a
' related-document UUID, a payment complement and its payments. Each class stores its state in
' private fields and exposes it through get/set properties that copy values in and out with no
' validation. The graphs nest through lists: a complement holds payments, a payment holds
' documents and taxes, and goods hold descriptions. Most classes also carry a nested Fields class
' of constants and a FieldNames class of overridable properties that return the same key strings,
' pairing each property with an external name.
Imports System.Xml.Serialization


Namespace Entity
''' <summary>
''' Ten address strings for a recipient; no property depends on another, so they can be set in any
''' order.
''' </summary>
Public Class CLS_DomicilioDestinatario
#Region "Variables Globales"
	''' <summary>
	''' Every field starts as an empty string, so a new instance reads "" rather than Nothing until
	''' a setter assigns something else, Nothing included.
	''' </summary>
	Private _Calle As String 	= string.Empty
	Private _NumeroExterior As String 	= string.Empty
	Private _NumeroInterior As String 	= string.Empty
	Private _Colonia As String 	= string.Empty
	Private _Localidad As String 	= string.Empty
	Private _Referencia As String 	= string.Empty
	Private _Municipio As String 	= string.Empty
	Private _Estado As String 	= string.Empty
	Private _Pais As String 	= string.Empty
	Private _CodigoPostal As String 	= string.Empty
#End Region

#Region "Constructor"
	Public Sub New()
	End Sub
#End Region


#Region "Propiedades del Componente"
	''' <summary>
	''' Each property follows the same pattern: the getter returns the backing field and the setter
	''' overwrites it as given, with no trimming, length check or null check.
	''' </summary>
	Public Property Calle() As String
		Get
			Return (_Calle)
		End Get
		Set(ByVal Value As String)
			_Calle = Value
		End Set
	End Property
	Public Property NumeroExterior() As String
		Get
			Return (_NumeroExterior)
		End Get
		Set(ByVal Value As String)
			_NumeroExterior = Value
		End Set
	End Property
	Public Property NumeroInterior() As String
		Get
			Return (_NumeroInterior)
		End Get
		Set(ByVal Value As String)
			_NumeroInterior = Value
		End Set
	End Property
	Public Property Colonia() As String
		Get
			Return (_Colonia)
		End Get
		Set(ByVal Value As String)
			_Colonia = Value
		End Set
	End Property
	Public Property Localidad() As String
		Get
			Return (_Localidad)
		End Get
		Set(ByVal Value As String)
			_Localidad = Value
		End Set
	End Property
	Public Property Referencia() As String
		Get
			Return (_Referencia)
		End Get
		Set(ByVal Value As String)
			_Referencia = Value
		End Set
	End Property
	Public Property Municipio() As String
		Get
			Return (_Municipio)
		End Get
		Set(ByVal Value As String)
			_Municipio = Value
		End Set
	End Property
	Public Property Estado() As String
		Get
			Return (_Estado)
		End Get
		Set(ByVal Value As String)
			_Estado = Value
		End Set
	End Property
	Public Property Pais() As String
		Get
			Return (_Pais)
		End Get
		Set(ByVal Value As String)
			_Pais = Value
		End Set
	End Property
	Public Property CodigoPostal() As String
		Get
			Return (_CodigoPostal)
		End Get
		Set(ByVal Value As String)
			_CodigoPostal = Value
		End Set
	End Property
#End Region

#Region "Indices del Componente"
	''' <summary>
	''' The key strings carry a "Destinatario" prefix that the property names lack, so a lookup must
	''' use these constants rather than the property name; for example, Calle pairs with
	''' "DestinatarioCalle", not "Calle". Being Const, they are fixed at compile time and usable
	''' without an instance.
	''' </summary>
	Public Class Fields
		Public Const Calle As String = "DestinatarioCalle"
		Public Const NumeroExterior As String = "DestinatarioNumeroExterior"
		Public Const NumeroInterior As String = "DestinatarioNumeroInterior"
		Public Const Colonia As String = "DestinatarioColonia"
		Public Const Localidad As String = "DestinatarioLocalidad"
		Public Const Referencia As String = "DestinatarioReferencia"
		Public Const Municipio As String = "DestinatarioMunicipio"
		Public Const Estado As String = "DestinatarioEstado"
		Public Const Pais As String = "DestinatarioPais"
		Public Const CodigoPostal As String = "DestinatarioCodigoPostal"
	End Class

	''' <summary>
	''' Repeats the Fields strings through instance properties; because they are Overridable, a
	''' subclass can return a different key for one field while Fields keeps the original. The two
	''' sets hold identical text, so a change to one must be matched in the other or they stop
	''' agreeing.
	''' </summary>
	Public Class FieldNames
	Public Overridable ReadOnly Property Calle() As String
    	Get
			Return ("DestinatarioCalle")
		End Get
	End Property
	Public Overridable ReadOnly Property NumeroExterior() As String
    	Get
			Return ("DestinatarioNumeroExterior")
		End Get
	End Property
	Public Overridable ReadOnly Property NumeroInterior() As String
    	Get
			Return ("DestinatarioNumeroInterior")
		End Get
	End Property
	Public Overridable ReadOnly Property Colonia() As String
    	Get
			Return ("DestinatarioColonia")
		End Get
	End Property
	Public Overridable ReadOnly Property Localidad() As String
    	Get
			Return ("DestinatarioLocalidad")
		End Get
	End Property
	Public Overridable ReadOnly Property Referencia() As String
    	Get
			Return ("DestinatarioReferencia")
		End Get
	End Property
	Public Overridable ReadOnly Property Municipio() As String
    	Get
			Return ("DestinatarioMunicipio")
		End Get
	End Property
	Public Overridable ReadOnly Property Estado() As String
    	Get
			Return ("DestinatarioEstado")
		End Get
	End Property
	Public Overridable ReadOnly Property Pais() As String
    	Get
			Return ("DestinatarioPais")
		End Get
	End Property
	Public Overridable ReadOnly Property CodigoPostal() As String
    	Get
			Return ("DestinatarioCodigoPostal")
		End Get
	End Property
	End Class
#End Region

End Class

''' <summary>
''' A goods line with identification, tariff fraction, customs quantity, unit and values, plus a
''' nested list of specific descriptions.
''' </summary>
Public Class CLS_Mercancia
#Region "Variables Globales"
	''' <summary>
	''' Id and OperacionId start at 0 and the decimals at 0D, so an untouched instance reports zero
	''' amounts rather than a missing value.
	''' </summary>
	Private _Id As Integer 	= 0
	Private _NoIdentificacion As String 	= string.Empty
    Private _FraccionArancelaria As String  = string.Empty
	Private _CantidadAduana As Decimal 	= 0D
    Private _UnidadAduana As String   = string.Empty
	Private _ValorUnitarioAduana As Decimal 	= 0D
	Private _ValorDolares As Decimal 	= 0D
	''' <summary>
	''' Each instance creates its own empty list here, so Add can be called on a new object without
	''' first assigning a list.
	''' </summary>
	Private _DescripcionesEspecificas As Generic.List(Of CLS_DescripcionEspecifica) = New List(Of CLS_DescripcionEspecifica)
	Private _OperacionId As Integer 	= 0
#End Region

#Region "Constructor"
	Public Sub New()
	End Sub
#End Region


#Region "Propiedades del Componente"
	Public Property Id() As Integer
		Get
			Return (_Id)
		End Get
		Set(ByVal Value As Integer)
			_Id = Value
		End Set
	End Property
	Public Property NoIdentificacion() As String
		Get
			Return (_NoIdentificacion)
		End Get
		Set(ByVal Value As String)
			_NoIdentificacion = Value
		End Set
	End Property
    Public Property FraccionArancelaria() As String
        Get
            Return (_FraccionArancelaria)
        End Get
        Set(ByVal Value As String)
            _FraccionArancelaria = Value
        End Set
    End Property
	Public Property CantidadAduana() As Decimal
		Get
			Return (_CantidadAduana)
		End Get
		Set(ByVal Value As Decimal)
			_CantidadAduana = Value
		End Set
	End Property
    Public Property UnidadAduana() As String
        Get
            Return (_UnidadAduana)
        End Get
        Set(ByVal Value As String)
            _UnidadAduana = Value
        End Set
    End Property
	Public Property ValorUnitarioAduana() As Decimal
		Get
			Return (_ValorUnitarioAduana)
		End Get
		Set(ByVal Value As Decimal)
			_ValorUnitarioAduana = Value
		End Set
	End Property
	Public Property ValorDolares() As Decimal
		Get
			Return (_ValorDolares)
		End Get
		Set(ByVal Value As Decimal)
			_ValorDolares = Value
		End Set
	End Property
	''' <summary>
	''' The getter hands out the stored list itself, so items added through it change this object.
	''' The setter swaps the reference and accepts Nothing, after which the getter returns Nothing
	''' too.
	''' </summary>
	Public Property DescripcionesEspecificas() As Generic.List(Of CLS_DescripcionEspecifica)
		Get
			Return (_DescripcionesEspecificas)
		End Get
		Set(ByVal Value As Generic.List(Of CLS_DescripcionEspecifica))
			_DescripcionesEspecificas = Value
		End Set
	End Property
	Public Property OperacionId() As Integer
		Get
			Return (_OperacionId)
		End Get
		Set(ByVal Value As Integer)
			_OperacionId = Value
		End Set
	End Property
#End Region

#Region "Indices del Componente"
	''' <summary>
	''' Id pairs with "NUM_DOC" rather than "Id", while the other keys match their property names.
	''' DescripcionesEspecificas has no key here, so only the scalar properties have a paired name.
	''' </summary>
	Public Class Fields
		Public Const Id As String = "NUM_DOC"
		Public Const NoIdentificacion As String = "NoIdentificacion"
        Public Const FraccionArancelaria As String = "FraccionArancelaria"
		Public Const CantidadAduana As String = "CantidadAduana"
        Public Const UnidadAduana As String = "UnidadAduana"
		Public Const ValorUnitarioAduana As String = "ValorUnitarioAduana"
		Public Const ValorDolares As String = "ValorDolares"
		Public Const OperacionId As String = "OperacionId"
	End Class

	''' <summary>
	''' Mirrors Fields string for string, with the same "NUM_DOC" key for Id and no entry for the
	''' description list.
	''' </summary>
	Public Class FieldNames
	Public Overridable ReadOnly Property Id() As String
    	Get
			Return ("NUM_DOC")
		End Get
	End Property
	Public Overridable ReadOnly Property NoIdentificacion() As String
    	Get
			Return ("NoIdentificacion")
		End Get
	End Property
    Public Overridable ReadOnly Property FraccionArancelaria() As String
        Get
            Return ("FraccionArancelaria")
        End Get
    End Property
	Public Overridable ReadOnly Property CantidadAduana() As String
    	Get
			Return ("CantidadAduana")
		End Get
	End Property
    Public Overridable ReadOnly Property UnidadAduana() As String
        Get
            Return ("UnidadAduana")
        End Get
    End Property
	Public Overridable ReadOnly Property ValorUnitarioAduana() As String
    	Get
			Return ("ValorUnitarioAduana")
		End Get
	End Property
	Public Overridable ReadOnly Property ValorDolares() As String
    	Get
			Return ("ValorDolares")
		End Get
	End Property
	Public Overridable ReadOnly Property OperacionId() As String
    	Get
			Return ("OperacionId")
		End Get
	End Property
	End Class
#End Region

End Class

''' <summary>
''' One specific description of a goods item: brand, model, submodel and serial number, plus Id and
''' OperacionId. Instances of this class fill CLS_Mercancia.DescripcionesEspecificas.
''' </summary>
Public Class CLS_DescripcionEspecifica
#Region "Variables Globales"
	''' <summary>
	''' Integers start at 0 and strings at "", so a fresh description has no Nothing values.
	''' </summary>
	Private _Id As Integer 	= 0
	Private _Marca As String 	= string.Empty
	Private _Modelo As String 	= string.Empty
	Private _SubModelo As String 	= string.Empty
	Private _NumeroSerie As String 	= string.Empty
	Private _OperacionId As Integer 	= 0
#End Region

#Region "Constructor"
	Public Sub New()
	End Sub
#End Region

#Region "Propiedades del Componente"
	Public Property Id() As Integer
		Get
			Return (_Id)
		End Get
		Set(ByVal Value As Integer)
			_Id = Value
		End Set
	End Property
	Public Property Marca() As String
		Get
			Return (_Marca)
		End Get
		Set(ByVal Value As String)
			_Marca = Value
		End Set
	End Property
	Public Property Modelo() As String
		Get
			Return (_Modelo)
		End Get
		Set(ByVal Value As String)
			_Modelo = Value
		End Set
	End Property
	Public Property SubModelo() As String
		Get
			Return (_SubModelo)
		End Get
		Set(ByVal Value As String)
			_SubModelo = Value
		End Set
	End Property
	Public Property NumeroSerie() As String
		Get
			Return (_NumeroSerie)
		End Get
		Set(ByVal Value As String)
			_NumeroSerie = Value
		End Set
	End Property
	Public Property OperacionId() As Integer
		Get
			Return (_OperacionId)
		End Get
		Set(ByVal Value As Integer)
			_OperacionId = Value
		End Set
	End Property
#End Region

#Region "Indices del Componente"
	''' <summary>
	''' As in the other classes, Id uses the "NUM_DOC" key and the rest reuse their property names
	''' unchanged.
	''' </summary>
	Public Class Fields
		Public Const Id As String = "NUM_DOC"
		Public Const Marca As String = "Marca"
		Public Const Modelo As String = "Modelo"
		Public Const SubModelo As String = "SubModelo"
		Public Const NumeroSerie As String = "NumeroSerie"
		Public Const OperacionId As String = "OperacionId"
	End Class

	''' <summary>
	''' Holds the same six strings as Fields; keep both in step when a key changes.
	''' </summary>
	Public Class FieldNames
	Public Overridable ReadOnly Property Id() As String
    	Get
			Return ("NUM_DOC")
		End Get
	End Property
	Public Overridable ReadOnly Property Marca() As String
    	Get
			Return ("Marca")
		End Get
	End Property
	Public Overridable ReadOnly Property Modelo() As String
    	Get
			Return ("Modelo")
		End Get
	End Property
	Public Overridable ReadOnly Property SubModelo() As String
    	Get
			Return ("SubModelo")
		End Get
	End Property
	Public Overridable ReadOnly Property NumeroSerie() As String
    	Get
			Return ("NumeroSerie")
		End Get
	End Property
	Public Overridable ReadOnly Property OperacionId() As String
    	Get
			Return ("OperacionId")
		End Get
	End Property
	End Class
#End Region

End Class

''' <summary>
''' Pairs an RFC string with a Conn string; both start empty and are stored exactly as assigned.
''' </summary>
Public Class CLS_CompConInfo
#Region "Variables Globales"
    Private _RFC As String = ""
    Private _Conn As String = ""
#End Region

#Region "Constructor"
    Public Sub New()
    End Sub
#End Region


#Region "Propiedades del Componente"
    Public Property RFC() As String
        Get
            Return (_RFC)
        End Get
        Set(ByVal Value As String)
            _RFC = Value
        End Set
    End Property
    Public Property Conn() As String
        Get
            Return (_Conn)
        End Get
        Set(ByVal Value As String)
            _Conn = Value
        End Set
    End Property
#End Region

#Region "Indices del Componente"
    ''' <summary>
    ''' The keys equal the property names, so for this class a property name and its key are the
    ''' same text.
    ''' </summary>
    Public Class Fields
        Public Const RFC As String = "RFC"
        Public Const Conn As String = "Conn"
    End Class

    ''' <summary>
    ''' Returns the same two strings as Fields, through properties a subclass can override.
    ''' </summary>
    Public Class FieldNames

        Public Overridable ReadOnly Property RFC() As String
            Get
                Return ("RFC")
            End Get
        End Property
        Public Overridable ReadOnly Property Conn() As String
            Get
                Return ("Conn")
            End Get
        End Property
    End Class
#End Region


End Class

''' <summary>
''' Configuration for a stored-procedure import: server and credential strings, port, protocol,
''' package, function and procedure names, plus a multi-company flag, a project id, an action type
''' and a cancellations table name.
''' </summary>
Public Class CLS_Conf_Import_SPInfo
#Region "Variables Globales"
    ''' <summary>
    ''' None of these fields has an initializer, so by the language's defaults the strings start as
    ''' Nothing, the integers as 0 and MultiEmpresa as False. Callers that read a string before
    ''' setting it get Nothing rather than "", unlike the other classes here.
    ''' </summary>
    Private _Id As Integer
    Private _Servidor As String
    Private _USR As String
    ''' <summary>
    ''' Held as a plain string and returned by the getter exactly as stored; this class neither
    ''' hides nor transforms it.
    ''' </summary>
    Private _Password As String
    Private _DataBase As String
    Private _Service_Name As String
    Private _Puerto As String
    ''' <summary>
    ''' Puerto is a string here, not a number, so no numeric conversion or range check happens in
    ''' this class.
    ''' </summary>
    Private _Protocolo As String
    Private _Origen As String
    Private _Paquete As String
    Private _Funcion As String
    Private _Procedimiento As String
    Private _MultiEmpresa As Boolean
    ''' <summary>
    ''' Int32 is the same type as Integer, so this behaves like the other integer ids.
    ''' </summary>
    Private _Id_Proyecto As Int32
    Private _LicenciaM As String

    Private _TipoAcccion As Integer

    Private _TablaCancelaciones As String

#End Region

#Region "Constructor"
    Public Sub New()
    End Sub
#End Region

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Public Property Servidor() As String
        Get
            Return _Servidor
        End Get
        Set(ByVal value As String)
            _Servidor = value
        End Set
    End Property

    Public Property USR() As String
        Get
            Return _USR
        End Get
        Set(ByVal value As String)
            _USR = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(ByVal value As String)
            _Password = value
        End Set
    End Property

    Public Property DataBase() As String
        Get
            Return _DataBase
        End Get
        Set(ByVal value As String)
            _DataBase = value
        End Set
    End Property

    Public Property Service_Name() As String
        Get
            Return _Service_Name
        End Get
        Set(ByVal value As String)
            _Service_Name = value
        End Set
    End Property

    Public Property Puerto() As String
        Get
            Return _Puerto
        End Get
        Set(ByVal value As String)
            _Puerto = value
        End Set
    End Property

    Public Property Protocolo() As String
        Get
            Return _Protocolo
        End Get
        Set(ByVal value As String)
            _Protocolo = value
        End Set
    End Property

    Public Property Origen() As String
        Get
            Return _Origen
        End Get
        Set(ByVal value As String)
            _Origen = value
        End Set
    End Property

    Public Property Paquete() As String
        Get
            Return _Paquete
        End Get
        Set(ByVal value As String)
            _Paquete = value
        End Set
    End Property

    Public Property Funcion() As String
        Get
            Return _Funcion
        End Get
        Set(ByVal value As String)
            _Funcion = value
        End Set
    End Property

    Public Property Procedimiento() As String
        Get
            Return _Procedimiento
        End Get
        Set(ByVal value As String)
            _Procedimiento = value
        End Set
    End Property
    Public Property MultiEmpresa() As Boolean
        Get
            Return _MultiEmpresa
        End Get
        Set(ByVal value As Boolean)
            _MultiEmpresa = value
        End Set
    End Property


    Public Property Id_Proyecto() As Int32
        Get
            Return _Id_Proyecto
        End Get
        Set(ByVal value As Int32)
            _Id_Proyecto = value
        End Set
    End Property

    Public Property LicenciaM() As String
        Get
            Return _LicenciaM
        End Get
        Set(ByVal value As String)
            _LicenciaM = value
        End Set
    End Property


    Public Property TipoAcccion() As Integer
        Get
            Return _TipoAcccion
        End Get
        Set(ByVal value As Integer)
            _TipoAcccion = value
        End Set
    End Property


    Public Property TablaCancelaciones() As String
        Get
            Return _TablaCancelaciones
        End Get
        Set(ByVal value As String)
            _TablaCancelaciones = value
        End Set
    End Property


    ''' <summary>
    ''' Unlike the other classes, FieldNames here holds Public Const values rather than overridable
    ''' properties, and there is no separate Fields class; the keys read without an instance and no
    ''' subclass can change them. Id pairs with "Num_Doc", whose case differs from the "NUM_DOC"
    ''' used elsewhere, so a case-sensitive comparison will not treat them as equal.
    ''' </summary>
    Public Class FieldNames
        Public Const Id As String = "Num_Doc"
        Public Const Servidor As String = "Servidor"
        Public Const USR As String = "USR"
        Public Const Password As String = "Password"
        Public Const DataBase As String = "DataBase"
        Public Const Service_Name As String = "Service_Name"
        Public Const Puerto As String = "Puerto"
        Public Const Protocolo As String = "Protocolo"
        Public Const Origen As String = "Origen"
        Public Const Paquete As String = "Paquete"
        Public Const Funcion As String = "Funcion"
        Public Const Procedimiento As String = "Procedimiento"
        Public Const MultiEmpresa As String = "MultiEmpresa"
        Public Const Id_Proyecto As String = "Id_Proyecto"
        Public Const LicenciaM As String = "LicenciaM"
        Public Const TipoAccion As String = "TipoAccion"
        Public Const TablaCancelaciones As String = "TablaCancelaciones"

    End Class
End Class


''' <summary>
''' A related-document record that ties a UUID string to an Id and an OperacionId.
''' </summary>
Public Class CLS_gCFDIRelacionadoInfo
#Region "Variables Globales"
    Private _ID As Integer = 0
    Private _OperacionId As Integer = 0
    ''' <summary>
    ''' The UUID is kept as text starting at ""; no format or length is enforced, so any string is
    ''' accepted.
    ''' </summary>
    Private _UUID As String = ""

#End Region

#Region "Constructor"
    Public Sub New()
    End Sub
#End Region


#Region "Propiedades del Componente"
    Public Property Id() As Integer
        Get
            Return (_ID)
        End Get
        Set(ByVal Value As Integer)
            _ID = Value
        End Set
    End Property
    Public Property OperacionId() As Integer
        Get
            Return (_OperacionId)
        End Get
        Set(ByVal Value As Integer)
            _OperacionId = Value
        End Set
    End Property
    Public Property UUID() As String
        Get
            Return (_UUID)
        End Get
        Set(ByVal Value As String)
            _UUID = Value
        End Set
    End Property
#End Region

#Region "Indices del Componente"
    ''' <summary>
    ''' Id pairs with "NUM_DOC" and the other two keys reuse their property names.
    ''' </summary>
    Public Class Fields
        Public Const ID As String = "NUM_DOC"
        Public Const OperacionId As String = "OperacionId"
        Public Const UUID As String = "UUID"
    End Class


    ''' <summary>
    ''' Repeats the Fields strings through overridable properties; the property is named Id while
    ''' the Fields constant is ID, and both give "NUM_DOC".
    ''' </summary>
    Public Class FieldNames
        Public Overridable ReadOnly Property Id() As String
            Get
                Return ("NUM_DOC")
            End Get
        End Property
        Public Overridable ReadOnly Property OperacionId() As String
            Get
                Return ("OperacionId")
            End Get
        End Property
        Public Overridable ReadOnly Property UUID() As String
            Get
                Return ("UUID")
            End Get
        End Property
    End Class
#End Region

End Class

''' <summary>
''' Top of the payment-complement graph: a version string and a list of CLS_Pago, with three
''' operation ids. Each payment in turn owns its own document and tax lists.
''' </summary>
Public Class CLS_ComplementosPagosInfo
#Region "Variables Globales"
    Private _ID As Integer = 0
    ''' <summary>
    ''' Version starts as "1.0", so a new complement reports that value until a caller sets another.
    ''' </summary>
    Private _version As String = "1.0"
    ''' <summary>
    ''' The list is created with the instance, so payments can be added right away; the setter
    ''' replaces it and accepts Nothing.
    ''' </summary>
    Private _Pagos As New Generic.List(Of CLS_Pago)
    Private _OperacionId As Integer = 0
    ''' <summary>
    ''' OperacionBookId and OperacionGenericId start at 0 like OperacionId, so a zero means the
    ''' setter was never called or was given 0.
    ''' </summary>
    Private _OperacionBookId As Integer = 0
    Private _OperacionGenericId As Integer = 0
#End Region

#Region "Constructor"
    Public Sub New()
    End Sub
#End Region


#Region "Propiedades del Componente"
    Public Property Id() As Integer
        Get
            Return (_ID)
        End Get
        Set(ByVal Value As Integer)
            _ID = Value
        End Set
    End Property
    Public Property Version() As String
        Get
            Return (_version)
        End Get
        Set(ByVal Value As String)
            _version = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the live list, so adding a CLS_Pago through this getter adds it to this complement.
    ''' </summary>
    Public Property Pagos() As Generic.List(Of CLS_Pago)
        Get
            Return (_Pagos)
        End Get
        Set(ByVal Value As Generic.List(Of CLS_Pago))
            _Pagos = Value
        End Set
    End Property
    Public Property OperacionId() As Integer
        Get
            Return (_OperacionId)
        End Get
        Set(ByVal Value As Integer)
            _OperacionId = Value
        End Set
    End Property
    Public Property OperacionBookId() As Integer
        Get
            Return (_OperacionBookId)
        End Get
        Set(ByVal Value As Integer)
            _OperacionBookId = Value
        End Set
    End Property

    Public Property OperacionGenericId() As Integer
        Get
            Return (_OperacionGenericId)
        End Get
        Set(ByVal Value As Integer)
            _OperacionGenericId = Value
        End Set
    End Property

#End Region


#Region "Indices del Componente"
    ''' <summary>
    ''' Pagos has no key, so only the scalar values have paired names; ID uses "NUM_DOC".
    ''' </summary>
    Public Class Fields
        Public Const ID As String = "NUM_DOC"
        Public Const Version As String = "Version"
        Public Const OperacionId As String = "OperacionId"
        Public Const OperacionBookId As String = "OperacionBookId"
        Public Const OperacionGenericId As String = "OperacionGenericId"
    End Class


    ''' <summary>
    ''' Mirrors Fields with the same five strings, also leaving out Pagos.
    ''' </summary>
    Public Class FieldNames
        Public Overridable ReadOnly Property Id() As String
            Get
                Return ("NUM_DOC")
            End Get
        End Property
        Public Overridable ReadOnly Property Version() As String
            Get
                Return ("Version")
            End Get
        End Property
        Public Overridable ReadOnly Property OperacionId() As String
            Get
                Return ("OperacionId")
            End Get
        End Property
        Public Overridable ReadOnly Property OperacionBookId() As String
            Get
                Return ("OperacionBookId")
            End Get
        End Property
        Public Overridable ReadOnly Property OperacionGenericId() As String
            Get
                Return ("OperacionGenericId")
            End Get
        End Property
    End Class
#End Region

End Class


''' <summary>
''' One payment: date, method, currency, exchange rate, amount, bank and account data,
''' signature-chain fields, plus lists of related documents and taxes and the generation and receipt
''' references.
''' </summary>
Public Class CLS_Pago
#Region "Variables Globales"
    ''' <summary>
    ''' Apart from Id and OperacionId, every scalar starts as "", so a fresh payment has no Nothing
    ''' strings; for example, new CLS_Pago gives Monto = "" and Documentos.Count = 0.
    ''' </summary>
    Private _ID As Integer = 0
    ''' <summary>
    ''' Date, exchange rate and amount are strings, not Date or Decimal, so this class does no
    ''' parsing, rounding or culture formatting; the text is stored and returned unchanged, for
    ''' example "1500.00" stays "1500.00".
    ''' </summary>
    Private _FechaPago As String = ""
    Private _FormaDePagoP As String = ""
    Private _MonedaP As String = ""
    Private _TipoCambioP As String = ""
    Private _Monto As String = ""

    ''' <summary>
    ''' Operation number and the ordering and beneficiary bank fields all start empty; this class
    ''' does not require them to be filled.
    ''' </summary>
    Private _NumOperacion As String = ""
    Private _RfcEmisorCtaOrd As String = ""
    Private _NomBancoOrdExt As String = ""
    Private _CtaOrdenante As String = ""
    Private _RfcEmisorCtaBen As String = ""
    Private _CtaBeneficiario As String = ""

    ''' <summary>
    ''' The signature-chain fields TipoCadPago, CertPago, CadPago and SelloPago are plain strings
    ''' with no link between them enforced here; setting one does not touch the others.
    ''' </summary>
    Private _TipoCadPago As String = ""
    Private _CertPago As String = ""
    Private _CadPago As String = ""
    Private _SelloPago As String = ""
    ''' <summary>
    ''' Each payment creates its own two empty lists, so items can be added without a null check;
    ''' the getters return the lists themselves and the setters may replace them with Nothing.
    ''' </summary>
    Private _Documentos As New Generic.List(Of CLS_DoctoRelacionado)
    Private _Impuestos As New Generic.List(Of CLS_Impuestos)

    ''' <summary>
    ''' OperacionId is an integer defaulting to 0, while RFC defaults to "".
    ''' </summary>
    Private _OperacionId As Integer = 0
    Private _RFC As String = ""

    ''' <summary>
    ''' IsGenerated is a string, not a Boolean, so it holds whatever text is assigned and starts as
    ''' "".
    ''' </summary>
    Private _IsGenerated As String = ""
    ''' <summary>
    ''' Both receipt references are strings starting at ""; nothing here checks them against each
    ''' other.
    ''' </summary>
    Private _ComprobanteId As String = ""
    Private _ComprobanteBookId As String = ""
#End Region

#Region "Constructor"
    Public Sub New()
    End Sub
#End Region


#Region "Propiedades del Componente"
    Public Property Id() As Integer
        Get
            Return (_ID)
        End Get
        Set(ByVal Value As Integer)
            _ID = Value
        End Set
    End Property
    Public Property FechaPago() As String
        Get
            Return (_FechaPago)
        End Get
        Set(ByVal Value As String)
            _FechaPago = Value
        End Set
    End Property
    Public Property FormaDePagoP() As String
        Get
            Return (_FormaDePagoP)
        End Get
        Set(ByVal Value As String)
            _FormaDePagoP = Value
        End Set
    End Property
    Public Property MonedaP() As String
        Get
            Return (_MonedaP)
        End Get
        Set(ByVal Value As String)
            _MonedaP = Value
        End Set
    End Property
    Public Property TipoCambioP() As String
        Get
            Return (_TipoCambioP)
        End Get
        Set(ByVal Value As String)
            _TipoCambioP = Value
        End Set
    End Property
    Public Property Monto() As String
        Get
            Return (_Monto)
        End Get
        Set(ByVal Value As String)
            _Monto = Value
        End Set
    End Property

    Public Property NumOperacion() As String
        Get
            Return (_NumOperacion)
        End Get
        Set(ByVal Value As String)
            _NumOperacion = Value
        End Set
    End Property
    Public Property RfcEmisorCtaOrd() As String
        Get
            Return (_RfcEmisorCtaOrd)
        End Get
        Set(ByVal Value As String)
            _RfcEmisorCtaOrd = Value
        End Set
    End Property
    Public Property NomBancoOrdExt() As String
        Get
            Return (_NomBancoOrdExt)
        End Get
        Set(ByVal Value As String)
            _NomBancoOrdExt = Value
        End Set
    End Property
    Public Property CtaOrdenante() As String
        Get
            Return (_CtaOrdenante)
        End Get
        Set(ByVal Value As String)
            _CtaOrdenante = Value
        End Set
    End Property
    Public Property RfcEmisorCtaBen() As String
        Get
            Return (_RfcEmisorCtaBen)
        End Get
        Set(ByVal Value As String)
            _RfcEmisorCtaBen = Value
        End Set
    End Property
    Public Property CtaBeneficiario() As String
        Get
            Return (_CtaBeneficiario)
        End Get
        Set(ByVal Value As String)
            _CtaBeneficiario = Value
        End Set
    End Property
    Public Property TipoCadPago() As String
        Get
            Return (_TipoCadPago)
        End Get
        Set(ByVal Value As String)
            _TipoCadPago = Value
        End Set
    End Property
    Public Property CertPago() As String
        Get
            Return (_CertPago)
        End Get
        Set(ByVal Value As String)
            _CertPago = Value
        End Set
    End Property
    Public Property CadPago() As String
        Get
            Return (_CadPago)
        End Get
        Set(ByVal Value As String)
            _CadPago = Value
        End Set
    End Property
    Public Property SelloPago() As String
        Get
            Return (_SelloPago)
        End Get
        Set(ByVal Value As String)
            _SelloPago = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the stored list reference, so changes made through it show on this payment.
    ''' </summary>
    Public Property Documentos() As Generic.List(Of CLS_DoctoRelacionado)
        Get
            Return (_Documentos)
        End Get
        Set(ByVal Value As Generic.List(Of CLS_DoctoRelacionado))
            _Documentos = Value
        End Set
    End Property
    Public Property Impuestos() As Generic.List(Of CLS_Impuestos)
        Get
            Return (_Impuestos)
        End Get
        Set(ByVal Value As Generic.List(Of CLS_Impuestos))
            _Impuestos = Value
        End Set
    End Property
    Public Property OperacionId() As Integer
        Get
            Return (_OperacionId)
        End Get
        Set(ByVal Value As Integer)
            _OperacionId = Value
        End Set
    End Property
    Public Property RFC() As String
        Get
            Return (_RFC)
        End Get
        Set(ByVal Value As String)
            _RFC = Value
        End Set
    End Property
    Public Property IsGenerated() As String
        Get
            Return (_IsGenerated)
        End Get
        Set(ByVal Value As String)
            _IsGenerated = Value
        End Set
    End Property
    Public Property ComprobanteId() As String
        Get
            Return (_ComprobanteId)
        End Get
        Set(ByVal Value As String)
            _ComprobanteId = Value
        End Set
    End Property

    Public Property ComprobanteBookId() As String
        Get
            Return (_ComprobanteBookId)
        End Get
        Set(ByVal Value As String)
            _ComprobanteBookId = Value
        End Set
    End Property
#End Region

#Region "Indices del Componente"
    ''' <summary>
    ''' Every scalar property has a key, ID pairing with "NUM_DOC" and the others reusing their
    ''' names; Documentos and Impuestos have none.
    ''' </summary>
    Public Class Fields
        Public Const ID As String = "NUM_DOC"
        Public Const FechaPago As String = "FechaPago"
        Public Const FormaDePagoP As String = "FormaDePagoP"
        Public Const MonedaP As String = "MonedaP"
        Public Const TipoCambioP As String = "TipoCambioP"
        Public Const Monto As String = "Monto"
        Public Const NumOperacion As String = "NumOperacion"
        Public Const RfcEmisorCtaOrd As String = "RfcEmisorCtaOrd"
        Public Const NomBancoOrdExt As String = "NomBancoOrdExt"
        Public Const CtaOrdenante As String = "CtaOrdenante"
        Public Const RfcEmisorCtaBen As String = "RfcEmisorCtaBen"
        Public Const CtaBeneficiario As String = "CtaBeneficiario"
        Public Const TipoCadPago As String = "TipoCadPago"
        Public Const CertPago As String = "CertPago"
        Public Const CadPago As String = "CadPago"
        Public Const SelloPago As String = "SelloPago"
        Public Const OperacionId As String = "OperacionId"
        Public Const RFC As String = "RFC"
        Public Const IsGenerated As String = "IsGenerated"
        Public Const ComprobanteId As String = "ComprobanteId"

        Public Const ComprobanteBookId As String = "ComprobanteBookId"

    End Class


    ''' <summary>
    ''' Holds the same strings as Fields through overridable properties, so a subclass can change a
    ''' single key; when a key changes, edit it here and in Fields together.
    ''' </summary>
    Public Class FieldNames
        Public Overridable ReadOnly Property ID() As String
            Get
                Return ("NUM_DOC")
            End Get
        End Property
        Public Overridable ReadOnly Property FechaPago() As String
            Get
                Return ("FechaPago")
            End Get
        End Property
        Public Overridable ReadOnly Property FormaDePagoP() As String
            Get
                Return ("FormaDePagoP")
            End Get
        End Property
        Public Overridable ReadOnly Property MonedaP() As String
            Get
                Return ("MonedaP")
            End Get
        End Property
        Public Overridable ReadOnly Property TipoCambioP() As String
            Get
                Return ("TipoCambioP")
            End Get
        End Property
        Public Overridable ReadOnly Property Monto() As String
            Get
                Return ("Monto")
            End Get
        End Property
        Public Overridable ReadOnly Property NumOperacion() As String
            Get
                Return ("NumOperacion")
            End Get
        End Property
        Public Overridable ReadOnly Property RfcEmisorCtaOrd() As String
            Get
                Return ("RfcEmisorCtaOrd")
            End Get
        End Property
        Public Overridable ReadOnly Property NomBancoOrdExt() As String
            Get
                Return ("NomBancoOrdExt")
            End Get
        End Property
        Public Overridable ReadOnly Property CtaOrdenante() As String
            Get
                Return ("CtaOrdenante")
            End Get
        End Property
        Public Overridable ReadOnly Property RfcEmisorCtaBen() As String
            Get
                Return ("RfcEmisorCtaBen")
            End Get
        End Property
        Public Overridable ReadOnly Property CtaBeneficiario() As String
            Get
                Return ("CtaBeneficiario")
            End Get
        End Property
        Public Overridable ReadOnly Property TipoCadPago() As String
            Get
                Return ("TipoCadPago")
            End Get
        End Property
        Public Overridable ReadOnly Property CertPago() As String
            Get
                Return ("CertPago")
            End Get
        End Property
        Public Overridable ReadOnly Property CadPago() As String
            Get
                Return ("CadPago")
            End Get
        End Property
        Public Overridable ReadOnly Property SelloPago() As String
            Get
                Return ("SelloPago")
            End Get
        End Property
        Public Overridable ReadOnly Property OperacionId() As String
            Get
                Return ("OperacionId")
            End Get
        End Property
        Public Overridable ReadOnly Property RFC() As String
            Get
                Return ("RFC")
            End Get
        End Property
        Public Overridable ReadOnly Property IsGenerated() As String
            Get
                Return ("IsGenerated")
            End Get
        End Property
        Public Overridable ReadOnly Property ComprobanteId() As String
            Get
                Return ("ComprobanteId")
            End Get
        End Property

        Public Overridable ReadOnly Property ComprobanteBookId() As String
            Get
                Return ("ComprobanteBookId")
            End Get
        End Property
    End Class
#End Region

End Class
End Namespace
