' Holds the settings of one pre-invoice interface: input and output directories, IVA and ISH
' rates, product key and description, series, a detail list, integer switches, and auto-properties
' for further series, RFCPublicoGral, HoraGeneraFG, CorreoFG and the TCA connection values.
' FieldName gives the key each setting is stored under, and a few keys differ from their property
' names. The backed properties start at empty text, 0 or True, while the auto-properties start at
' the language defaults.
Namespace EntityObjects.Interfaces
Public Class CLS_GalbedexOnQInfo
    Private m_DirectorioDeEntrada As String = ""
    Private m_DirectorioDeSalida As String = ""
    Private m_IVA As Double = 0
    Private m_ISH As Double = 0
    Private m_ClaveProducto As String = ""
    Private m_Descripcion As String = ""
    Private m_Serie As String = ""
    ''' <summary>
    ''' Left Nothing, because no initializer or constructor creates the list, so Detalle must be
    ''' assigned before items are added.
    ''' </summary>
    Protected m_DETALLE As List(Of CLS_RenvovikOnQDetalleInfo)

    Property DirectorioDeEntrada() As String
        Get
            Return m_DirectorioDeEntrada
        End Get
        Set(ByVal Value As String)
            m_DirectorioDeEntrada = Value
        End Set
    End Property

    Property DirectorioDeSalida() As String
        Get
            Return m_DirectorioDeSalida
        End Get
        Set(ByVal Value As String)
            m_DirectorioDeSalida = Value
        End Set
    End Property

    Property IVA() As Double
        Get
            Return m_IVA
        End Get
        Set(ByVal Value As Double)
            m_IVA = Value
        End Set
    End Property

    Property ISH() As Double
        Get
            Return m_ISH
        End Get
        Set(ByVal Value As Double)
            m_ISH = Value
        End Set
    End Property

    Property ClaveProducto() As String
        Get
            Return m_ClaveProducto
        End Get
        Set(ByVal Value As String)
            m_ClaveProducto = Value
        End Set
    End Property

    Property Descripcion() As String
        Get
            Return m_Descripcion
        End Get
        Set(ByVal Value As String)
            m_Descripcion = Value
        End Set
    End Property

    Property Serie() As String
        Get
            Return m_Serie
        End Get
        Set(ByVal Value As String)
            m_Serie = Value
        End Set
    End Property

    Property Detalle() As List(Of CLS_RenvovikOnQDetalleInfo)
        Get
            Return m_DETALLE
        End Get
        Set(ByVal value As List(Of CLS_RenvovikOnQDetalleInfo))
            m_DETALLE = value
        End Set
    End Property

    ''' <summary>
    ''' The only setting that defaults to True; the other Boolean, FacturaMasDeUnaRazonSocial, is an
    ''' auto-property and starts as False.
    ''' </summary>
    Private m_PreFactPorUser As Boolean = True
    Property PreFactPorUser() As Boolean
        Get
            Return m_PreFactPorUser
        End Get
        Set(ByVal Value As Boolean)
            m_PreFactPorUser = Value
        End Set
    End Property
    ''' <summary>
    ''' The value 4 is the OnQs4 member of EnumTipoInterFaz; the default 0 is not a named member of
    ''' that enum.
    ''' </summary>
    Private m_TipoInterfaz As Integer = 0
    Property TipoInterfaz() As Integer
        Get
            Return m_TipoInterfaz
        End Get
        Set(ByVal Value As Integer)
            m_TipoInterfaz = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike TipoInterfaz, TipoCuenta and TipoBusqueda, TipoVariable has no FieldName key.
    ''' </summary>
    Private m_TipoVariable As Integer = 0
    Property TipoVariable() As Integer
        Get
            Return m_TipoVariable
        End Get
        Set(ByVal Value As Integer)
            m_TipoVariable = Value
        End Set
    End Property

    Private m_TipoCuenta As Integer = 0
    Property TipoCuenta() As Integer
        Get
            Return m_TipoCuenta
        End Get
        Set(ByVal Value As Integer)
            m_TipoCuenta = Value
        End Set
    End Property

    Private m_TipoBusqueda As Integer = 0
    Property TipoBusqueda() As Integer
        Get
            Return m_TipoBusqueda
        End Get
        Set(ByVal Value As Integer)
            m_TipoBusqueda = Value
        End Set
    End Property

    ''' <summary>
    ''' These have no initializers: the strings start as Nothing rather than empty text,
    ''' HoraGeneraFG starts at Date's minimum value, and the Integer switches start at 0.
    ''' </summary>
    Property RFCPublicoGral As String
    Property SeriePublicoGral As String
    Property SerieCXC As String
    Property SerieBoletos As String
    Property SerieConsumos As String
    Property HoraGeneraFG As Date
    Property CorreoFG As String
    Property ServidorTCA As String
    Property UsuarioTCA As String
    Property PassTCA As String
    Property dbTCA As String
    ''' <summary>
    ''' AgruparDetalle, EditarDetalle and ImprimirFactura are Integer rather than Boolean, so they
    ''' can hold values other than 0 and 1, and nothing here limits them.
    ''' </summary>
    Property AgruparDetalle As Integer
    Property EditarDetalle As Integer
    Property ImprimirFactura As Integer
    Property FacturaMasDeUnaRazonSocial As Boolean

    Public Class FieldName
        Public Const DirectorioDeEntrada = "DirectorioDeEntrada"
        Public Const DirectorioDeSalida = "DirectorioDeSalida"
        ''' <summary>
        ''' The IVA and ISH rates are stored under IVAPorcentaje and ISHPorcentaje, not under their
        ''' property names.
        ''' </summary>
        Public Const IVA = "IVAPorcentaje"
        Public Const ISH = "ISHPorcentaje"
        Public Const Serie = "Serie"
        Public Const PreFactPorUser = "PreFactPorUser"
        Public Const TipoInterfaz = "TipoInterfaz"
        ''' <summary>
        ''' The key is cut short to FacturaMasDeUnaRazon; use this text, not the property name, when
        ''' reading or writing the setting.
        ''' </summary>
        Public Const FacturaMasDeUnaRazonSocial = "FacturaMasDeUnaRazon"
        Public Const TipoBusqueda = "TipoBusqueda"
        Public Const RFCPublicoGral As String = "RFCPublicoGral"
        Public Const SeriePublicoGral As String = "SeriePublicoGral"
        Public Const SerieCXC As String = "SerieCXC"
        Public Const SerieBoletos As String = "SerieBoletos"
        Public Const SerieConsumos As String = "SerieConsumos"
        Public Const HoraGeneraFG As String = "HoraGeneraFG"
        Public Const CorreoFG As String = "CorreoFG"
        Public Const ServidorTCA As String = "ServidorTCA"
        Public Const UsuarioTCA As String = "UsuarioTCA"
        Public Const PassTCA As String = "PassTCA"
        Public Const dbTCA As String = "dbTCA"
        Public Const AgruparDetalle As String = "AgruparDetalle"
        Public Const EditarDetalle As String = "EditarDetalle"
        Public Const ImprimirFactura As String = "ImprimirFactura"
        Public Const ClaveProducto As String = "ClaveProducto"
        Public Const Descripcion As String = "Descripcion"
        Public Const TipoCuenta As String = "TipoCuenta"
    End Class
End Class

''' <summary>Values of CLS_GeneralConfigInfo.ImportProcessPrefacturas that the pre-invoice screens test.</summary>
Public Enum EnumImportProcessPrefacturas
    ''' <summary>The OnQ pre-invoice import (CLS_GalbedexOnQBAL).</summary>
    FacturacionQNew = 2
End Enum

''' <summary>Values of CLS_GalbedexOnQInfo.TipoInterfaz that the pre-invoice screens test.</summary>
Public Enum EnumTipoInterFaz
    ''' <summary>OnQ s4: the files come as XML (ImportXMLOnQ) instead of CSV.</summary>
    OnQs4 = 4
End Enum
End Namespace
