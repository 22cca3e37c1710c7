' Holds the in-memory data for a goods line and for a notified party as plain properties over
' private fields, with no checks in any setter. The goods line has one optional weight-detail
' object and a list of transported-quantity rows that the constructor starts empty. Three more
' lists and their integer ids start as Nothing and zero. Each record implements ICloneable: its
' Clone starts from MemberwiseClone and then swaps chosen child references for clones of their
' own, so only those children become independent in the copy. Nested FieldName classes pair
' properties with string names, most of them the property's own name.
Imports MinetraCore
Imports EDICartaPorteCore.eFacCore

Namespace EntityObjects

#Region "CartaPorteMercancia"
    ''' <summary>
    ''' One goods line. Scalar properties are returned exactly as stored, so any defaulting or range
    ''' checks on quantities, weights or codes must happen in the code that fills or reads the
    ''' record. Value-type members that are never set read as 0, False or Date.MinValue, not as
    ''' Nothing.
    ''' </summary>
    Public Class CLS_CartaPorteMercancia_Info
        Implements ICloneable

        ''' <summary>
        ''' MemberwiseClone copies this value unchanged, so a clone has the same Id as its source
        ''' until the caller assigns a new one. FieldName maps this property to "NUM_DOC", not to
        ''' "Id".
        ''' </summary>
        Private _Id As Integer
        Private _OperacionBookId As Integer
        Private _OperacionId As Integer
        Private _CartaPorteId As Integer
        Private _Clave As String
        Private _BienesTransportados As String
        Private _ClaveSTCC As String
        Private _Descripcion As String
        Private _Cantidad As Decimal
        Private _ClaveUnidad As String
        Private _Unidad As String
        Private _Dimensiones As String
        Private _MaterialPeligroso As Boolean
        Private _CveMaterialPeligroso As String
        Private _Embalaje As String
        Private _DescripcionEmbalaje As String
        Private _PesoEnKg As Decimal
        Private _ValorMercancia As Decimal
        Private _Moneda As String
        Private _FraccionArancelaria As String
        Private _UUIDComercioExterior As String
        Private _SectorCOFEPRIS As String
        Private _NombreIngredienteActivo As String
        Private _NomQuimico As String
        Private _DenominacionGenericaProd As String
        Private _DenominacionDistintivaProd As String
        Private _Fabricante As String
        ''' <summary>
        ''' Date is a value type, so an unset expiry date reads as Date.MinValue (January 1 of year
        ''' 1). Code that reads it must test for that value; it cannot test for Nothing.
        ''' </summary>
        Private _FechaCaducidad As Date
        Private _LoteMedicamento As String
        Private _FormaFarmaceutica As String
        Private _CondicionesEspTransp As String
        Private _RegistroSanitarioFolioAutorizacion As String
        Private _PermisoImportacion As String
        Private _FolioImpoVUCEM As String
        Private _NumCAS As String
        Private _RazonSocialEmpImp As String
        Private _NumRegSanPlagCOFEPRIS As String
        Private _DatosFabricante As String
        Private _DatosFormulador As String
        Private _DatosMaquilador As String
        Private _UsoAutorizado As String
        Private _TipoMateria As String
        Private _DescripcionMateria As String
        ''' <summary>
        ''' Not created by the constructor. It stays Nothing until a caller assigns it, so every
        ''' read must check for Nothing, as Clone does.
        ''' </summary>
        Private _DetalleMercancia As CLS_DetalleMercancia_Info
        ''' <summary>
        ''' The only child collection the constructor creates, so a new record can take Add calls at
        ''' once without a null check.
        ''' </summary>
        Private _CantidadesTransportadas As List(Of CLS_CantidadTransporta_Info)
        ''' <summary>
        ''' Each of the three lists below has an integer id next to it. Nothing in this class keeps
        ''' an id and its list in step: setting one leaves the other as it was.
        ''' </summary>
        Private _PedimentosId As Integer
        Private _Pedimentos As List(Of CLS_CartaPortePedimento_Info.CLS_Pedimento_Info)
        Private _GuiasIdentificacionId As Integer
        Private _GuiasIdentificacion As List(Of CLS_CartaPorteGuiaIdentificacion_Info.CLS_GuiaIdentificacion_Info)
        Private _DocumentacionAduanerasId As Integer
        Private _DocumentacionAduaneras As List(Of CLS_CartaPorteDocumentacionAduanera_Info.CLS_DocumentacionAduanera_Info)
        Private _ComprobanteId As Integer

        ''' <summary>
        ''' Leaves every scalar at its type default and every reference except
        ''' CantidadesTransportadas at Nothing.
        ''' </summary>
        Public Sub New()
            ' Goes through the property setter rather than the field, so any logic later added to
            ' the setter also runs at construction.
            CantidadesTransportadas = New List(Of CLS_CantidadTransporta_Info)
        End Sub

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

        Public Property Clave As String
            Get
                Return _Clave
            End Get
            Set(value As String)
                _Clave = value
            End Set
        End Property

        Public Property BienesTransportados As String
            Get
                Return _BienesTransportados
            End Get
            Set(value As String)
                _BienesTransportados = value
            End Set
        End Property

        Public Property ClaveSTCC As String
            Get
                Return _ClaveSTCC
            End Get
            Set(value As String)
                _ClaveSTCC = value
            End Set
        End Property

        Public Property Descripcion As String
            Get
                Return _Descripcion
            End Get
            Set(value As String)
                _Descripcion = value
            End Set
        End Property

        Public Property Cantidad As Decimal
            Get
                Return _Cantidad
            End Get
            Set(value As Decimal)
                _Cantidad = value
            End Set
        End Property

        Public Property ClaveUnidad As String
            Get
                Return _ClaveUnidad
            End Get
            Set(value As String)
                _ClaveUnidad = value
            End Set
        End Property

        Public Property Unidad As String
            Get
                Return _Unidad
            End Get
            Set(value As String)
                _Unidad = value
            End Set
        End Property

        Public Property Dimensiones As String
            Get
                Return _Dimensiones
            End Get
            Set(value As String)
                _Dimensiones = value
            End Set
        End Property

        ''' <summary>
        ''' Stored apart from CveMaterialPeligroso. Nothing here requires a key when this is True or
        ''' clears the key when it is False.
        ''' </summary>
        Public Property MaterialPeligroso As Boolean
            Get
                Return _MaterialPeligroso
            End Get
            Set(value As Boolean)
                _MaterialPeligroso = value
            End Set
        End Property

        Public Property CveMaterialPeligroso As String
            Get
                Return _CveMaterialPeligroso
            End Get
            Set(value As String)
                _CveMaterialPeligroso = value
            End Set
        End Property

        Public Property Embalaje As String
            Get
                Return _Embalaje
            End Get
            Set(value As String)
                _Embalaje = value
            End Set
        End Property

        Public Property DescripcionEmbalaje As String
            Get
                Return _DescripcionEmbalaje
            End Get
            Set(value As String)
                _DescripcionEmbalaje = value
            End Set
        End Property

        ''' <summary>
        ''' Separate from the gross, net and tare weights in DetalleMercancia. The record does not
        ''' keep them consistent; the caller decides which weight applies.
        ''' </summary>
        Public Property PesoEnKg As Decimal
            Get
                Return _PesoEnKg
            End Get
            Set(value As Decimal)
                _PesoEnKg = value
            End Set
        End Property

        Public Property ValorMercancia As Decimal
            Get
                Return _ValorMercancia
            End Get
            Set(value As Decimal)
                _ValorMercancia = value
            End Set
        End Property

        Public Property Moneda As String
            Get
                Return _Moneda
            End Get
            Set(value As String)
                _Moneda = value
            End Set
        End Property

        Public Property FraccionArancelaria As String
            Get
                Return _FraccionArancelaria
            End Get
            Set(value As String)
                _FraccionArancelaria = value
            End Set
        End Property

        Public Property UUIDComercioExterior As String
            Get
                Return _UUIDComercioExterior
            End Get
            Set(value As String)
                _UUIDComercioExterior = value
            End Set
        End Property

        Public Property SectorCOFEPRIS As String
            Get
                Return _SectorCOFEPRIS
            End Get
            Set(value As String)
                _SectorCOFEPRIS = value
            End Set
        End Property

        Public Property NombreIngredienteActivo As String
            Get
                Return _NombreIngredienteActivo
            End Get
            Set(value As String)
                _NombreIngredienteActivo = value
            End Set
        End Property

        Public Property NomQuimico As String
            Get
                Return _NomQuimico
            End Get
            Set(value As String)
                _NomQuimico = value
            End Set
        End Property

        Public Property DenominacionGenericaProd As String
            Get
                Return _DenominacionGenericaProd
            End Get
            Set(value As String)
                _DenominacionGenericaProd = value
            End Set
        End Property

        Public Property DenominacionDistintivaProd As String
            Get
                Return _DenominacionDistintivaProd
            End Get
            Set(value As String)
                _DenominacionDistintivaProd = value
            End Set
        End Property

        Public Property Fabricante As String
            Get
                Return _Fabricante
            End Get
            Set(value As String)
                _Fabricante = value
            End Set
        End Property

        Public Property FechaCaducidad As Date
            Get
                Return _FechaCaducidad
            End Get
            Set(value As Date)
                _FechaCaducidad = value
            End Set
        End Property

        Public Property LoteMedicamento As String
            Get
                Return _LoteMedicamento
            End Get
            Set(value As String)
                _LoteMedicamento = value
            End Set
        End Property

        Public Property FormaFarmaceutica As String
            Get
                Return _FormaFarmaceutica
            End Get
            Set(value As String)
                _FormaFarmaceutica = value
            End Set
        End Property

        Public Property CondicionesEspTransp As String
            Get
                Return _CondicionesEspTransp
            End Get
            Set(value As String)
                _CondicionesEspTransp = value
            End Set
        End Property

        Public Property RegistroSanitarioFolioAutorizacion As String
            Get
                Return _RegistroSanitarioFolioAutorizacion
            End Get
            Set(value As String)
                _RegistroSanitarioFolioAutorizacion = value
            End Set
        End Property

        Public Property PermisoImportacion As String
            Get
                Return _PermisoImportacion
            End Get
            Set(value As String)
                _PermisoImportacion = value
            End Set
        End Property

        Public Property FolioImpoVUCEM As String
            Get
                Return _FolioImpoVUCEM
            End Get
            Set(value As String)
                _FolioImpoVUCEM = value
            End Set
        End Property

        Public Property NumCAS As String
            Get
                Return _NumCAS
            End Get
            Set(value As String)
                _NumCAS = value
            End Set
        End Property

        Public Property RazonSocialEmpImp As String
            Get
                Return _RazonSocialEmpImp
            End Get
            Set(value As String)
                _RazonSocialEmpImp = value
            End Set
        End Property

        Public Property NumRegSanPlagCOFEPRIS As String
            Get
                Return _NumRegSanPlagCOFEPRIS
            End Get
            Set(value As String)
                _NumRegSanPlagCOFEPRIS = value
            End Set
        End Property

        Public Property DatosFabricante As String
            Get
                Return _DatosFabricante
            End Get
            Set(value As String)
                _DatosFabricante = value
            End Set
        End Property

        Public Property DatosFormulador As String
            Get
                Return _DatosFormulador
            End Get
            Set(value As String)
                _DatosFormulador = value
            End Set
        End Property

        Public Property DatosMaquilador As String
            Get
                Return _DatosMaquilador
            End Get
            Set(value As String)
                _DatosMaquilador = value
            End Set
        End Property

        Public Property UsoAutorizado As String
            Get
                Return _UsoAutorizado
            End Get
            Set(value As String)
                _UsoAutorizado = value
            End Set
        End Property

        Public Property TipoMateria As String
            Get
                Return _TipoMateria
            End Get
            Set(value As String)
                _TipoMateria = value
            End Set
        End Property

        Public Property DescripcionMateria As String
            Get
                Return _DescripcionMateria
            End Get
            Set(value As String)
                _DescripcionMateria = value
            End Set
        End Property

        ''' <summary>
        ''' The setter stores the reference it is given, so the caller and this record share one
        ''' detail object until Clone makes a separate copy.
        ''' </summary>
        Public Property DetalleMercancia As CLS_DetalleMercancia_Info
            Get
                Return _DetalleMercancia
            End Get
            Set(value As CLS_DetalleMercancia_Info)
                _DetalleMercancia = value
            End Set
        End Property

        ''' <summary>
        ''' Can be set to Nothing or to a list another record also holds. Clone copies it only when
        ''' it is not Nothing, and a shared list would then be split into two independent copies.
        ''' </summary>
        Public Property CantidadesTransportadas As List(Of CLS_CantidadTransporta_Info)
            Get
                Return _CantidadesTransportadas
            End Get
            Set(value As List(Of CLS_CantidadTransporta_Info))
                _CantidadesTransportadas = value
            End Set
        End Property

        Public Property PedimentosId As Integer
            Get
                Return _PedimentosId
            End Get
            Set(value As Integer)
                _PedimentosId = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as Nothing. Clone does not copy this list, so a clone and its source keep
        ''' pointing at the same list and the same entries.
        ''' </summary>
        Public Property Pedimentos As List(Of CLS_CartaPortePedimento_Info.CLS_Pedimento_Info)
            Get
                Return _Pedimentos
            End Get
            Set(value As List(Of CLS_CartaPortePedimento_Info.CLS_Pedimento_Info))
                _Pedimentos = value
            End Set
        End Property

        Public Property GuiasIdentificacionId As Integer
            Get
                Return _GuiasIdentificacionId
            End Get
            Set(value As Integer)
                _GuiasIdentificacionId = value
            End Set
        End Property

        ''' <summary>
        ''' Like Pedimentos: Nothing until assigned, and shared rather than copied by Clone.
        ''' </summary>
        Public Property GuiasIdentificacion As List(Of CLS_CartaPorteGuiaIdentificacion_Info.CLS_GuiaIdentificacion_Info)
            Get
                Return _GuiasIdentificacion
            End Get
            Set(value As List(Of CLS_CartaPorteGuiaIdentificacion_Info.CLS_GuiaIdentificacion_Info))
                _GuiasIdentificacion = value
            End Set
        End Property

        Public Property DocumentacionAduanerasId As Integer
            Get
                Return _DocumentacionAduanerasId
            End Get
            Set(value As Integer)
                _DocumentacionAduanerasId = value
            End Set
        End Property

        ''' <summary>
        ''' Like Pedimentos: Nothing until assigned, and shared rather than copied by Clone.
        ''' </summary>
        Public Property DocumentacionAduaneras As List(Of CLS_CartaPorteDocumentacionAduanera_Info.CLS_DocumentacionAduanera_Info)
            Get
                Return _DocumentacionAduaneras
            End Get
            Set(value As List(Of CLS_CartaPorteDocumentacionAduanera_Info.CLS_DocumentacionAduanera_Info))
                _DocumentacionAduaneras = value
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
        ''' MemberwiseClone copies every field as it stands: value types and strings are taken over
        ''' directly, and reference fields still point at the source's objects. The method then
        ''' replaces only DetalleMercancia and CantidadesTransportadas with new copies. So adding a
        ''' row to the clone's quantity list leaves the source unchanged, but adding a pedimento to
        ''' the clone also changes the source.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone returns Object typed as the runtime class. The CType cast makes the
            ' child members reachable through e.
            Dim e As CLS_CartaPorteMercancia_Info = CType(MemberwiseClone(), CLS_CartaPorteMercancia_Info)
            ' The guard lets a record without weight details be cloned; the copy then also has
            ' Nothing here.
            If e.DetalleMercancia IsNot Nothing Then
                e.DetalleMercancia = CType(e.DetalleMercancia.Clone(), CLS_DetalleMercancia_Info)
            End If
            If e.CantidadesTransportadas IsNot Nothing Then
                ' Each row is cloned one by one into a new list. Clone returns Object, so the Cast
                ' brings the sequence back to the row type before ToList. A Nothing entry in the
                ' list would make x.Clone() throw, so entries are expected to be real rows. For
                ' example, a source with two rows gives a clone with two new row objects of equal
                ' values, and the two lists can then change separately.
                e.CantidadesTransportadas = e.CantidadesTransportadas.Select(Function(x) x.Clone()).Cast(Of CLS_CantidadTransporta_Info)().ToList()
            End If
            Return e
        End Function

        ''' <summary>
        ''' String names for the goods-line data, all kept as constants. Almost all equal their
        ''' property's name, so renaming a property does not change its constant unless both are
        ''' edited.
        ''' </summary>
        Public Class FieldName
            ''' <summary>
            ''' The one constant whose value differs from its property name. Any code that looks up
            ''' the id by name has to use "NUM_DOC".
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const OperacionBookId As String = "OperacionBookId"
            Public Const OperacionId As String = "OperacionId"
            Public Const CartaPorteId As String = "CartaPorteId"
            Public Const Clave As String = "Clave"
            Public Const BienesTransportados As String = "BienesTransportados"
            Public Const ClaveSTCC As String = "ClaveSTCC"
            Public Const Descripcion As String = "Descripcion"
            Public Const Cantidad As String = "Cantidad"
            Public Const ClaveUnidad As String = "ClaveUnidad"
            Public Const Unidad As String = "Unidad"
            Public Const Dimensiones As String = "Dimensiones"
            Public Const MaterialPeligroso As String = "MaterialPeligroso"
            Public Const CveMaterialPeligroso As String = "CveMaterialPeligroso"
            Public Const Embalaje As String = "Embalaje"
            Public Const DescripcionEmbalaje As String = "DescripcionEmbalaje"
            Public Const PesoEnKg As String = "PesoEnKg"
            Public Const ValorMercancia As String = "ValorMercancia"
            Public Const Moneda As String = "Moneda"
            Public Const FraccionArancelaria As String = "FraccionArancelaria"
            Public Const UUIDComercioExterior As String = "UUIDComercioExterior"
            Public Const SectorCOFEPRIS As String = "SectorCOFEPRIS"
            Public Const NombreIngredienteActivo As String = "NombreIngredienteActivo"
            Public Const NomQuimico As String = "NomQuimico"
            Public Const DenominacionGenericaProd As String = "DenominacionGenericaProd"
            Public Const DenominacionDistintivaProd As String = "DenominacionDistintivaProd"
            Public Const Fabricante As String = "Fabricante"
            Public Const FechaCaducidad As String = "FechaCaducidad"
            Public Const LoteMedicamento As String = "LoteMedicamento"
            Public Const FormaFarmaceutica As String = "FormaFarmaceutica"
            Public Const CondicionesEspTransp As String = "CondicionesEspTransp"
            Public Const RegistroSanitarioFolioAutorizacion As String = "RegistroSanitarioFolioAutorizacion"
            Public Const PermisoImportacion As String = "PermisoImportacion"
            Public Const FolioImpoVUCEM As String = "FolioImpoVUCEM"
            Public Const NumCAS As String = "NumCAS"
            Public Const RazonSocialEmpImp As String = "RazonSocialEmpImp"
            Public Const NumRegSanPlagCOFEPRIS As String = "NumRegSanPlagCOFEPRIS"
            Public Const DatosFabricante As String = "DatosFabricante"
            Public Const DatosFormulador As String = "DatosFormulador"
            Public Const DatosMaquilador As String = "DatosMaquilador"
            Public Const UsoAutorizado As String = "UsoAutorizado"
            Public Const TipoMateria As String = "TipoMateria"
            Public Const DescripcionMateria As String = "DescripcionMateria"
            ''' <summary>
            ''' These Det-prefixed names match the properties of the nested
            ''' CLS_DetalleMercancia_Info (UnidadPeso, PesoBruto, PesoNeto, PesoTara, NumPiezas).
            ''' They put the detail object's values in the same flat set of names as the goods line.
            ''' </summary>
            Public Const DetUnidadPeso As String = "DetUnidadPeso"
            Public Const DetPesoBruto As String = "DetPesoBruto"
            Public Const DetPesoNeto As String = "DetPesoNeto"
            Public Const DetPesoTara As String = "DetPesoTara"
            Public Const DetNumPiezas As String = "DetNumPiezas"
            ''' <summary>
            ''' Only the integer ids of the three lists have names here. The lists themselves and
            ''' CantidadesTransportadas have no FieldName constant in this class.
            ''' </summary>
            Public Const PedimentosId As String = "PedimentosId"
            Public Const GuiasIdentificacionId As String = "GuiasIdentificacionId"
            Public Const DocumentacionAduanerasId As String = "DocumentacionAduanerasId"
            Public Const ComprobanteId As String = "ComprobanteId"

            ''' <summary>
            ''' Names for the members of one transported-quantity row. Id maps to "idDet", not to
            ''' "Id", which keeps it apart from the goods line's own "NUM_DOC".
            ''' </summary>
            Public Class Details
                Public Const Id As String = "idDet"
                Public Const CantidadTransporta As String = "CantidadTransporta"
                Public Const IDOrigen As String = "IDOrigen"
                Public Const IDDestino As String = "IDDestino"
                Public Const CveTransporte As String = "CveTransporte"
            End Class
        End Class

        ''' <summary>
        ''' Weight and piece-count details for one goods line, held in the parent's
        ''' DetalleMercancia. All members are strings or decimals with no link between them, so
        ''' gross, net and tare are not checked against each other.
        ''' </summary>
        Public Class CLS_DetalleMercancia_Info
            Implements ICloneable

            Private _UnidadPeso As String
            Private _PesoBruto As Decimal
            Private _PesoNeto As Decimal
            Private _PesoTara As Decimal
            ''' <summary>
            ''' NumPiezas is a Decimal, not an integer, so fractional counts are stored as given.
            ''' </summary>
            Private _NumPiezas As Decimal

            Public Property UnidadPeso As String
                Get
                    Return _UnidadPeso
                End Get
                Set(value As String)
                    _UnidadPeso = value
                End Set
            End Property

            Public Property PesoBruto As Decimal
                Get
                    Return _PesoBruto
                End Get
                Set(value As Decimal)
                    _PesoBruto = value
                End Set
            End Property

            Public Property PesoNeto As Decimal
                Get
                    Return _PesoNeto
                End Get
                Set(value As Decimal)
                    _PesoNeto = value
                End Set
            End Property

            Public Property PesoTara As Decimal
                Get
                    Return _PesoTara
                End Get
                Set(value As Decimal)
                    _PesoTara = value
                End Set
            End Property

            Public Property NumPiezas As Decimal
                Get
                    Return _NumPiezas
                End Get
                Set(value As Decimal)
                    _NumPiezas = value
                End Set
            End Property

            ''' <summary>
            ''' A shallow copy is enough here: every field is a value type or an immutable string,
            ''' so the copy shares nothing that can be changed.
            ''' </summary>
            Public Function Clone() As Object Implements ICloneable.Clone
                Return MemberwiseClone()
            End Function
        End Class

        ''' <summary>
        ''' One row of the quantity moved between two points. IDOrigen and IDDestino are plain
        ''' strings, and nothing here checks them against any place list.
        ''' </summary>
        Public Class CLS_CantidadTransporta_Info
            Implements ICloneable

            Private _Id As Integer
            Private _CantidadTransporta As Decimal
            Private _IDOrigen As String
            Private _IDDestino As String
            Private _CveTransporte As String

            Public Property Id As Integer
                Get
                    Return _Id
                End Get
                Set(value As Integer)
                    _Id = value
                End Set
            End Property

            Public Property CantidadTransporta As Decimal
                Get
                    Return _CantidadTransporta
                End Get
                Set(value As Decimal)
                    _CantidadTransporta = value
                End Set
            End Property

            Public Property IDOrigen As String
                Get
                    Return _IDOrigen
                End Get
                Set(value As String)
                    _IDOrigen = value
                End Set
            End Property

            Public Property IDDestino As String
                Get
                    Return _IDDestino
                End Get
                Set(value As String)
                    _IDDestino = value
                End Set
            End Property

            Public Property CveTransporte As String
                Get
                    Return _CveTransporte
                End Get
                Set(value As String)
                    _CveTransporte = value
                End Set
            End Property

            ''' <summary>
            ''' Shallow copy; as with the weight details, all fields are value types or strings, so
            ''' the parent's Clone gets a fully separate row.
            ''' </summary>
            Public Function Clone() As Object Implements ICloneable.Clone
                Return MemberwiseClone()
            End Function
        End Class
    End Class
#End Region 'CartaPorteMercancia

#Region "CartaPorteLocalidad"
#End Region 'CartaPorteLocalidad

#Region "Notificados"
    ''' <summary>
    ''' A notified party tied to the same four integer ids as the goods line. Everything else,
    ''' Domicilio included, comes from the base CLS_TipoFigura_Info.
    ''' </summary>
    Public Class CLS_CartaPorteNotificado_Info
        Inherits CLS_TipoFigura_Info
        Implements ICloneable

        ''' <summary>
        ''' These four ids use the same names and FieldName strings as the goods line's matching
        ''' properties, so both records can be matched on them.
        ''' </summary>
        Private _OperacionBookId As Integer
        Private _OperacionId As Integer
        Private _CartaPorteId As Integer
        Private _ComprobanteId As Integer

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
        ''' Overrides the base Clone, so a call through a base-class reference still reaches this
        ''' version and returns this derived type.
        ''' </summary>
        Public Overrides Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone copies the inherited fields too, so members declared in
            ' CLS_TipoFigura_Info appear in the copy without being listed here.
            Dim e As CLS_CartaPorteNotificado_Info = CType(MemberwiseClone(), CLS_CartaPorteNotificado_Info)
            ' Only the inherited Domicilio is copied again. Any other reference-type member of the
            ' base stays shared between the clone and its source.
            If e.Domicilio IsNot Nothing Then
                e.Domicilio = CType(e.Domicilio.Clone(), CLS_Domicilio_Info)
            End If
            Return e
        End Function

        ''' <summary>
        ''' Inherits the base FieldName class, so constants the base declares can be reached through
        ''' this class's name as well, beside the four added below.
        ''' </summary>
        Public Class FieldName
            Inherits CLS_TipoFigura_Info.FieldName

            Public Const OperacionBookId As String = "OperacionBookId"
            Public Const OperacionId As String = "OperacionId"
            Public Const CartaPorteId As String = "CartaPorteId"
            Public Const ComprobanteId As String = "ComprobanteId"
        End Class
    End Class
#End Region 'Notificados

#Region "CorreoElectronico"

#End Region 'CorreoElectronico

End Namespace
