' Holds the maritime transport data of a carta porte and the route locations it refers to, as
' mutable property bags. Each class also has nested FieldName string constants that pair a
' property with a name. The maritime class owns a list of containers, and each container owns a
' list of remolques. The location class owns one domicilio. Each Clone copies its object with
' MemberwiseClone and then replaces the owned children with copies, so a clone gets its own
' container list and domicilio but shares the remolque lists inside its containers. The imported
' enumerator class supplies the navigation traffic and location type enums used by the location
' class.
Imports CartaPorteCore.General.CLS_Enumeradores

Namespace EntityObjects
''' <summary>
''' Carries the vessel, permit, insurance, shipping line and voyage data for one maritime transport
''' entry. Every property is a plain get/set over a private field with no validation. Until a caller
''' assigns them, strings are Nothing, numbers are 0 and Contenedores is Nothing.
''' </summary>
Public Class CLS_CartaPorteTransporteMaritimo_Info
    Implements ICloneable


    Private _Id As Integer
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    ''' <summary>
    ''' The Integer keys here (Id, OperacionBookId, OperacionId, CartaPorteId, ComprobanteId) all
    ''' default to 0, so a 0 cannot be told apart from a key that was never set.
    ''' </summary>
    Private _OperacionBookId As Integer
    Public Property OperacionBookId() As Integer
        Get
            Return _OperacionBookId
        End Get
        Set(ByVal value As Integer)
            _OperacionBookId = value
        End Set
    End Property


    Private _OperacionId As Integer
    Public Property OperacionId() As Integer
        Get
            Return _OperacionId
        End Get
        Set(ByVal value As Integer)
            _OperacionId = value
        End Set
    End Property

    'NO TIENEN UN CAMPO RELACIONADO EN MINETRA, POR MIENTRAS NO SE USA
    Private _CartaPorteId As Integer
    Public Property CartaPorteId() As Integer
        Get
            Return _CartaPorteId
        End Get
        Set(ByVal value As Integer)
            _CartaPorteId = value
        End Set
    End Property



    Private _PermisoSCT As String
    Public Property PermisoSCT() As String
        Get
            Return _PermisoSCT
        End Get
        Set(ByVal value As String)
            _PermisoSCT = value
        End Set
    End Property

    'NO TIENE UNA RELACION DIRECTA EN MINETRA
    Private _NumPermisoSCT As String
    Public Property NumPermisoSCT() As String
        Get
            Return _NumPermisoSCT
        End Get
        Set(ByVal value As String)
            _NumPermisoSCT = value
        End Set
    End Property

    'NO TIENE UNA RELACION DIRECTA EN MINETRA
    Private _NombreAseguradora As String
    Public Property NombreAseguradora() As String
        Get
            Return _NombreAseguradora
        End Get
        Set(ByVal value As String)
            _NombreAseguradora = value
        End Set
    End Property

    'NO TIENE UNA RELACION DIRECTA EN MINETRA
    Private _NumPolizaSeguro As String
    Public Property NumPolizaSeguro() As String
        Get
            Return _NumPolizaSeguro
        End Get
        Set(ByVal value As String)
            _NumPolizaSeguro = value
        End Set
    End Property

    Private _TipoEmbarcacion As String
    Public Property TipoEmbarcacion() As String
        Get
            Return _TipoEmbarcacion
        End Get
        Set(ByVal value As String)
            _TipoEmbarcacion = value
        End Set
    End Property

    Private _Matricula As String
    Public Property Matricula() As String
        Get
            Return _Matricula
        End Get
        Set(ByVal value As String)
            _Matricula = value
        End Set
    End Property


    Private _NumeroOMI As String
    Public Property NumeroOMI() As String
        Get
            Return _NumeroOMI
        End Get
        Set(ByVal value As String)
            _NumeroOMI = value
        End Set
    End Property

    ''' <summary>
    ''' The year is stored as a Decimal, so nothing forces a whole number; 0 means it was never
    ''' assigned.
    ''' </summary>
    Private _AnioEmbarcacion As Decimal
    Public Property AnioEmbarcacion() As Decimal
        Get
            Return _AnioEmbarcacion
        End Get
        Set(ByVal value As Decimal)
            _AnioEmbarcacion = value
        End Set
    End Property

    Private _NombreEmbarcacion As String
    Public Property NombreEmbarcacion() As String
        Get
            Return _NombreEmbarcacion
        End Get
        Set(ByVal value As String)
            _NombreEmbarcacion = value
        End Set
    End Property

    Private _NacionalidadEmbarcacion As String
    Public Property NacionalidadEmbarcacion() As String
        Get
            Return _NacionalidadEmbarcacion
        End Get
        Set(ByVal value As String)
            _NacionalidadEmbarcacion = value
        End Set
    End Property

    Private _UnidadesArqueoBruto As Decimal
    Public Property UnidadesArqueoBruto() As Decimal
        Get
            Return _UnidadesArqueoBruto
        End Get
        Set(ByVal value As Decimal)
            _UnidadesArqueoBruto = value
        End Set
    End Property


    Private _TipoCarga As String
    Public Property TipoCarga() As String
        Get
            Return _TipoCarga
        End Get
        Set(ByVal value As String)
            _TipoCarga = value
        End Set
    End Property

    Private _NumeroCertificadoITC As String
    Public Property NumeroCertificadoITC() As String
        Get
            Return _NumeroCertificadoITC
        End Get
        Set(ByVal value As String)
            _NumeroCertificadoITC = value
        End Set
    End Property

    ''' <summary>
    ''' Eslora, Manga, Calado and the later Puntal are Decimal with no range check, so zero or
    ''' negative values are stored unchanged.
    ''' </summary>
    Private _Eslora As Decimal
    Public Property Eslora() As Decimal
        Get
            Return _Eslora
        End Get
        Set(ByVal value As Decimal)
            _Eslora = value
        End Set
    End Property

    Private _Manga As Decimal
    Public Property Manga() As Decimal
        Get
            Return _Manga
        End Get
        Set(ByVal value As Decimal)
            _Manga = value
        End Set
    End Property

    Private _Calado As Decimal
    Public Property Calado() As Decimal
        Get
            Return _Calado
        End Get
        Set(ByVal value As Decimal)
            _Calado = value
        End Set
    End Property

    Private _LineaNaviera As String
    Public Property LineaNaviera() As String
        Get
            Return _LineaNaviera
        End Get
        Set(ByVal value As String)
            _LineaNaviera = value
        End Set
    End Property

    Private _NombreAgenteNaviero As String
    Public Property NombreAgenteNaviero() As String
        Get
            Return _NombreAgenteNaviero
        End Get
        Set(ByVal value As String)
            _NombreAgenteNaviero = value
        End Set
    End Property


    Private _NumAutorizacionNaviero As String
    Public Property NumAutorizacionNaviero() As String
        Get
            Return _NumAutorizacionNaviero
        End Get
        Set(ByVal value As String)
            _NumAutorizacionNaviero = value
        End Set
    End Property

    Private _NumViaje As String
    Public Property NumViaje() As String
        Get
            Return _NumViaje
        End Get
        Set(ByVal value As String)
            _NumViaje = value
        End Set
    End Property


    Private _NumConocimientoEmbarque As String
    Public Property NumConocimientoEmbarque() As String
        Get
            Return _NumConocimientoEmbarque
        End Get
        Set(ByVal value As String)
            _NumConocimientoEmbarque = value
        End Set
    End Property

    'AGREGADO EN LA VERSION 2 / EXPORTACION
    Private _Puntal As Decimal
    Public Property Puntal() As Decimal
        Get
            Return _Puntal
        End Get
        Set(ByVal value As Decimal)
            _Puntal = value
        End Set
    End Property

    Private _PermisoTempNavegacion As String
    Public Property PermisoTempNavegacion() As String
        Get
            Return _PermisoTempNavegacion
        End Get
        Set(ByVal value As String)
            _PermisoTempNavegacion = value
        End Set
    End Property


    '=====================
    ' NIVEL DE DETALLE
    '=====================
    Class FieldName
        ''' <summary>
        ''' Most constants equal their property names, but Id maps to NUM_DOC rather than Id, so any
        ''' lookup made through FieldName.Id uses NUM_DOC.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const OperacionBookId = "OperacionBookId"
        Public Const OperacionId As String = "OperacionId"
        Public Const CartaPorteId As String = "CartaPorteId"
        Public Const PermisoSCT As String = "PermisoSCT"
        Public Const NumPermisoSCT As String = "NumPermisoSCT"
        Public Const NombreAseguradora As String = "NombreAseguradora"
        Public Const NumPolizaSeguro As String = "NumPolizaSeguro"
        Public Const TipoEmbarcacion As String = "TipoEmbarcacion"
        Public Const Matricula As String = "Matricula"
        Public Const NumeroOMI As String = "NumeroOMI"
        Public Const AnioEmbarcacion As String = "AnioEmbarcacion"
        Public Const NombreEmbarcacion As String = "NombreEmbarcacion"
        Public Const NacionalidadEmbarcacion As String = "NacionalidadEmbarcacion"
        Public Const UnidadesArqueoBruto As String = "UnidadesArqueoBruto"
        Public Const TipoCarga As String = "TipoCarga"
        Public Const NumeroCertificadoITC As String = "NumeroCertificadoITC"
        Public Const Eslora As String = "Eslora"
        Public Const Manga As String = "Manga"
        Public Const Calado As String = "Calado"
        Public Const LineaNaviera As String = "LineaNaviera"
        Public Const NombreAgenteNaviero As String = "NombreAgenteNaviero"
        Public Const NumAutorizacionNaviero As String = "NumAutorizacionNaviero"
        Public Const NumViaje As String = "NumViaje"
        Public Const NumConocimientoEmbarque As String = "NumConocimientoEmbarque"
        Public Const Puntal As String = "Puntal"
        Public Const PermisoTempNavegacion As String = "PermisoTempNavegacion"
        ''' <summary>
        ''' ComprobanteId has a constant here even though its property is declared after the
        ''' Contenedores list; constant order does not follow property order.
        ''' </summary>
        Public Const ComprobanteId As String = "ComprobanteId"


        ''' <summary>
        ''' These are the names for the container fields. Id maps to idDet, and the other names
        ''' equal the CLS_Contenedor_Info property names. RemolquesCCP has no entry here.
        ''' </summary>
        Class Details
            Public Const Id As String = "idDet"
            Public Const TipoContenedor As String = "TipoContenedor"
            Public Const MatriculaContenedor As String = "MatriculaContenedor"
            Public Const NumPrecinto As String = "NumPrecinto"
            Public Const IdCCPRelacionado As String = "IdCCPRelacionado"
            Public Const PlacaVMCCP As String = "PlacaVMCCP"
            Public Const FechaCertificacionCCP As String = "FechaCertificacionCCP"
        End Class

    End Class

    ''' <summary>
    ''' Dim inside a class declares a Private field. It stays Nothing until a list is assigned, and
    ''' Clone tests for that before copying.
    ''' </summary>
    Dim _Contenedores As List(Of CLS_Contenedor_Info)
    Public Property Contenedores() As List(Of CLS_Contenedor_Info)
        Get
            Return _Contenedores
        End Get
        Set(ByVal value As List(Of CLS_Contenedor_Info))
            _Contenedores = value
        End Set
    End Property

    Private _ComprobanteId As Integer
    Public Property ComprobanteId() As Integer
        Get
            Return _ComprobanteId
        End Get
        Set(ByVal value As Integer)
            _ComprobanteId = value
        End Set
    End Property


    ''' <summary>
    ''' MemberwiseClone copies every field as it stands. That is enough for the Integer, Decimal and
    ''' String members, because strings cannot change in place. It would leave the original and the
    ''' copy pointing at one container list, which is why the list is rebuilt below.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim nCart As CLS_CartaPorteTransporteMaritimo_Info = DirectCast(MemberwiseClone(), CLS_CartaPorteTransporteMaritimo_Info)

        ' A Nothing list stays Nothing in the copy; only a list that exists is rebuilt.
        If Not nCart.Contenedores Is Nothing Then
            ' Builds a new List from each container's Clone result, keeping order and count. For
            ' example, three containers in the original give three new container objects in the
            ' same order. Cast is needed because Clone returns Object. A Nothing item in the list
            ' would throw here when its Clone is called.
            nCart.Contenedores = (From x As CLS_Contenedor_Info In nCart.Contenedores Select c = x.Clone).Cast(Of CLS_Contenedor_Info).ToList
        End If

        Return nCart

    End Function

#Region "CLASSES"

    ''' <summary>
    ''' Describes one container of the maritime entry. It holds string fields for TipoContenedor,
    ''' MatriculaContenedor, NumPrecinto and the related CCP data, plus its own remolque list.
    ''' FechaCertificacionCCP is a String, so whatever format the caller supplies is kept unparsed.
    ''' </summary>
    Public Class CLS_Contenedor_Info
        Implements ICloneable

        Private _Id As Integer
        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property

        Private _TipoContenedor As String
        Public Property TipoContenedor() As String
            Get
                Return _TipoContenedor
            End Get
            Set(ByVal value As String)
                _TipoContenedor = value
            End Set
        End Property

        Private _MatriculaContenedor As String
        Public Property MatriculaContenedor() As String
            Get
                Return _MatriculaContenedor
            End Get
            Set(ByVal value As String)
                _MatriculaContenedor = value
            End Set
        End Property

        Private _NumPrecinto As String
        Public Property NumPrecinto() As String
            Get
                Return _NumPrecinto
            End Get
            Set(ByVal value As String)
                _NumPrecinto = value
            End Set
        End Property

        Private _IdCCPRelacionado As String
        Public Property IdCCPRelacionado() As String
            Get
                Return _IdCCPRelacionado
            End Get
            Set(ByVal value As String)
                _IdCCPRelacionado = value
            End Set
        End Property

        Private _PlacaVMCCP As String
        Public Property PlacaVMCCP() As String
            Get
                Return _PlacaVMCCP
            End Get
            Set(ByVal value As String)
                _PlacaVMCCP = value
            End Set
        End Property

        Private _FechaCertificacionCCP As String
        Public Property FechaCertificacionCCP() As String
            Get
                Return _FechaCertificacionCCP
            End Get
            Set(ByVal value As String)
                _FechaCertificacionCCP = value
            End Set
        End Property


        ''' <summary>
        ''' Also a Private field through Dim. It is Nothing until assigned, and CLS_Contenedor_Info
        ''' never creates it.
        ''' </summary>
        Dim _RemolquesCCP As List(Of CLS_CartaPorteRemolqueCCP_Info)
        Public Property RemolquesCCP() As List(Of CLS_CartaPorteRemolqueCCP_Info)
            Get
                Return _RemolquesCCP
            End Get
            Set(ByVal value As List(Of CLS_CartaPorteRemolqueCCP_Info))
                _RemolquesCCP = value
            End Set
        End Property

        ''' <summary>
        ''' This is a shallow copy only. The copy and the original share the same RemolquesCCP list
        ''' object, so adding or removing a remolque through either one shows in both. Because of
        ''' this, the maritime Clone's deep copy stops at the container level.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return DirectCast(MemberwiseClone(), CLS_Contenedor_Info)
        End Function

    End Class
#End Region

End Class

''' <summary>
''' Describes one location on the carta porte route: its IDUbicacion and TipoUbicacion, the party's
''' RFC or foreign tax data, station data, a FechaHora, the DistanciaRecorrida and an owned
''' Domicilio. Properties are plain get/set with no checks between them.
''' </summary>
Public Class CLS_CartaPorteUbicacion_Info
    Implements ICloneable
    Private _Id As Integer
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Private _OperacionBookId As Integer
    Public Property OperacionBookId() As Integer
        Get
            Return _OperacionBookId
        End Get
        Set(ByVal value As Integer)
            _OperacionBookId = value
        End Set
    End Property


    Private _OperacionId As Integer
    Public Property OperacionId() As Integer
        Get
            Return _OperacionId
        End Get
        Set(ByVal value As Integer)
            _OperacionId = value
        End Set
    End Property

    Private _CartaPorteId As Integer
    Public Property CartaPorteId() As Integer
        Get
            Return _CartaPorteId
        End Get
        Set(ByVal value As Integer)
            _CartaPorteId = value
        End Set
    End Property

    Private _IDUbicacion As String
    Public Property IDUbicacion() As String
        Get
            Return _IDUbicacion
        End Get
        Set(ByVal value As String)
            _IDUbicacion = value
        End Set
    End Property

    '"false cuando es domicilio o puente mexicano; true cuando es puente con ee.uu o canadá"
    Private _Extranjero As Boolean
    Public Property Extranjero() As Boolean
        Get
            Return _Extranjero
        End Get
        Set(ByVal value As Boolean)
            _Extranjero = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing here ties RFC, NumRegIdTrib or ResidenciaFiscal to the Extranjero flag. They are
    ''' independent strings, so any combination can be stored.
    ''' </summary>
    Private _RFC As String
    Public Property RFC() As String
        Get
            Return _RFC
        End Get
        Set(ByVal value As String)
            _RFC = value
        End Set
    End Property

    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property

    Private _NumRegIdTrib As String
    Public Property NumRegIdTrib() As String
        Get
            Return _NumRegIdTrib
        End Get
        Set(ByVal value As String)
            _NumRegIdTrib = value
        End Set
    End Property


    Private _ResidenciaFiscal As String
    Public Property ResidenciaFiscal() As String
        Get
            Return _ResidenciaFiscal
        End Get
        Set(ByVal value As String)
            _ResidenciaFiscal = value
        End Set
    End Property

    Private _NumEstacion As String
    Public Property NumEstacion() As String
        Get
            Return _NumEstacion
        End Get
        Set(ByVal value As String)
            _NumEstacion = value
        End Set
    End Property

    Private _NombreEstacion As String
    Public Property NombreEstacion() As String
        Get
            Return _NombreEstacion
        End Get
        Set(ByVal value As String)
            _NombreEstacion = value
        End Set
    End Property


    ''' <summary>
    ''' When never set, this holds the enum member whose underlying value is 0.
    ''' </summary>
    Private _NavegacionTrafico As eNavegacionTrafico
    Public Property NavegacionTrafico() As eNavegacionTrafico
        Get
            Return _NavegacionTrafico
        End Get
        Set(ByVal value As eNavegacionTrafico)
            _NavegacionTrafico = value
        End Set
    End Property


    ''' <summary>
    ''' Date is a value type, so an unset FechaHora is Date's minimum value rather than Nothing.
    ''' </summary>
    Private _FechaHora As Date
    Public Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal value As Date)
            _FechaHora = value
        End Set
    End Property

    Private _TipoEstacion As String
    Public Property TipoEstacion() As String
        Get
            Return _TipoEstacion
        End Get
        Set(ByVal value As String)
            _TipoEstacion = value
        End Set
    End Property

    ''' <summary>
    ''' The Decimal is stored without a range check and defaults to 0.
    ''' </summary>
    Private _DistanciaRecorrida As Decimal
    Public Property DistanciaRecorrida() As Decimal
        Get
            Return _DistanciaRecorrida
        End Get
        Set(ByVal value As Decimal)
            _DistanciaRecorrida = value
        End Set
    End Property

    ''' <summary>
    ''' The location owns this object. It is Nothing until assigned, and Clone replaces it with a
    ''' copy.
    ''' </summary>
    Private _Domicilio As CLS_Domicilio_Info
    Public Property Domicilio() As CLS_Domicilio_Info
        Get
            Return _Domicilio
        End Get
        Set(ByVal value As CLS_Domicilio_Info)
            _Domicilio = value
        End Set
    End Property

    ''' <summary>
    ''' When never set, this holds the enum member whose underlying value is 0.
    ''' </summary>
    Private _TipoUbicacion As eTipoUbicacion
    Public Property TipoUbicacion() As eTipoUbicacion
        Get
            Return _TipoUbicacion
        End Get
        Set(ByVal value As eTipoUbicacion)
            _TipoUbicacion = value
        End Set
    End Property

    ''' <summary>
    ''' Dim makes this field Private; the flag defaults to False.
    ''' </summary>
    Dim _Intermedio As Boolean
    Public Property Intermedio() As Boolean
        Get
            Return _Intermedio
        End Get
        Set(ByVal value As Boolean)
            _Intermedio = value
        End Set
    End Property

    Private _ComprobanteId As Integer
    Public Property ComprobanteId() As Integer
        Get
            Return _ComprobanteId
        End Get
        Set(ByVal value As Integer)
            _ComprobanteId = value
        End Set
    End Property


    ''' <summary>
    ''' Shallow-copies the location, then swaps Domicilio for the result of its own Clone so the
    ''' copy has a separate address object. A Nothing Domicilio is left as Nothing. The DirectCast
    ''' throws InvalidCastException if that Clone returns something other than a CLS_Domicilio_Info.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim nUbi As CLS_CartaPorteUbicacion_Info = DirectCast(MemberwiseClone(), CLS_CartaPorteUbicacion_Info)
        If Not nUbi.Domicilio Is Nothing Then
            nUbi.Domicilio = DirectCast(nUbi.Domicilio.Clone, CLS_Domicilio_Info)
        End If
        Return nUbi
    End Function

    '=====================
    ' NIVEL DE DETALLE
    '=====================
    Class FieldName
        ''' <summary>
        ''' Id maps to NUM_DOC, as in the maritime class. CodigoPostal, Calle, NumeroExterior,
        ''' NumeroInterior, Colonia, Localidad, Referencia, Municipio, Estado and Pais have no
        ''' property of that name on this class, so they name values outside its own properties.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const OperacionBookId = "OperacionBookId"
        Public Const OperacionId As String = "OperacionId"
        Public Const CartaPorteId = "CartaPorteId"
        Public Const IDUbicacion = "IDUbicacion"
        Public Const Extranjero As String = "Extranjero"
        Public Const RFC As String = "RFC"
        Public Const Nombre As String = "Nombre"
        Public Const NumRegIdTrib As String = "NumRegIdTrib"
        Public Const CodigoPostal As String = "CodigoPostal"
        Public Const ResidenciaFiscal As String = "ResidenciaFiscal"
        Public Const NumEstacion As String = "NumEstacion"
        Public Const NombreEstacion As String = "NombreEstacion"
        Public Const NavegacionTrafico As String = "NavegacionTrafico"
        Public Const FechaHora As String = "FechaHora"
        Public Const TipoEstacion As String = "TipoEstacion"
        Public Const DistanciaRecorrida As String = "DistanciaRecorrida"
        Public Const Calle As String = "Calle"
        Public Const NumeroExterior As String = "NumeroExterior"
        Public Const NumeroInterior As String = "NumeroInterior"
        Public Const Colonia As String = "Colonia"
        Public Const Localidad = "Localidad"
        Public Const Referencia As String = "Referencia"
        Public Const Municipio As String = "Municipio"
        Public Const Estado As String = "Estado"
        Public Const Pais As String = "Pais"
        Public Const TipoUbicacion As String = "TipoUbicacion"
        Public Const Intermedio As String = "Intermedio"
        Public Const ComprobanteId As String = "ComprobanteId"

    End Class
End Class

End Namespace
