' Data classes for several complement structures: local taxes with their retention and transfer
' lines, fiscal legends, and a third-party block. Child lines point back through integer
' IdComprobante, IdgMaestra and IdImpuestoLocal values, and no code here checks them. Properties
' with initializers, such as the Version strings and the pre-created lists and child objects, are
' already filled on a new instance. The others start as Nothing or 0. Each nested FieldNames class
' lists only scalar properties and never the lists or child objects.
Namespace EntityObjects.Complementos
    Public Class CLS_ImpuestosLocalesInfo
#Region "Propiedades"
        Public Property Id As Integer

        Public Property IdComprobante As Integer

        Public Property IdgMaestra As Integer

        Public Property Version As String

        ''' <summary>
        ''' The totals are stored as text, so no arithmetic or format check happens here, and they
        ''' are not derived from the line lists.
        ''' </summary>
        Public Property TotaldeRetenciones As String

        Public Property TotaldeTraslados As String

        ''' <summary>
        ''' Neither list has an initializer, so both are Nothing until assigned. Callers must check
        ''' them before enumerating, unlike Leyendas and Parte below.
        ''' </summary>
        Public Property RetencionesLocales As List(Of CLS_RetencionesLocalesInfo)

        Public Property TrasladoLocales As List(Of CLS_TrasladosLocalesInfo)


        Public Class FieldNames
            Public Const Id As String = "Num_Doc"
            Public Const IdComprobante As String = "IdComprobante"
            Public Const IdgMaestra As String = "IdgMaestra"
            Public Const Version As String = "Version"
            Public Const TotaldeRetenciones As String = "TotaldeRetenciones"
            Public Const TotaldeTraslados As String = "TotaldeTraslados"
        End Class
#End Region
    End Class

    Public Class CLS_RetencionesLocalesInfo

#Region "Propiedades"
        Public Property Id As Integer

        Public Property IdComprobante As Integer

        Public Property IdgMaestra As Integer

        ''' <summary>
        ''' An integer reference kept alongside IdComprobante and IdgMaestra. Nothing here ensures
        ''' it matches a CLS_ImpuestosLocalesInfo.Id.
        ''' </summary>
        Public Property IdImpuestoLocal As Integer

        Public Property ImpLocRetenido As String

        Public Property TasadeRetencion As String

        Public Property Importe As String

        Public Class FieldNames
            Public Const Id As String = "Num_Doc"
            Public Const IdComprobante As String = "IdComprobante"
            Public Const IdgMaestra As String = "IdgMaestra"
            Public Const IdImpuestoLocal As String = "IdImpuestoLocal"
            Public Const ImpLocRetenido As String = "ImpLocRetenido"
            Public Const TasadeRetencion As String = "TasadeRetencion"
            Public Const Importe As String = "Importe"

        End Class
#End Region

    End Class

    ''' <summary>
    ''' Mirrors CLS_RetencionesLocalesInfo field for field, with Trasladado and Traslado in the
    ''' names where that class has Retenido and Retencion.
    ''' </summary>
    Public Class CLS_TrasladosLocalesInfo

#Region "Propiedades"
        Public Property Id As Integer

        Public Property IdComprobante As Integer

        Public Property IdgMaestra As Integer

        Public Property IdImpuestoLocal As Integer

        Public Property ImpLocTrasladado As String

        Public Property TasadeTraslado As String

        Public Property Importe As String

        Public Class FieldNames
            Public Const Id As String = "Num_Doc"
            Public Const IdComprobante As String = "IdComprobante"
            Public Const IdgMaestra As String = "IdgMaestra"
            Public Const IdImpuestoLocal As String = "IdImpuestoLocal"
            Public Const ImpLocTrasladado As String = "ImpLocTrasladado"
            Public Const TasadeTraslado As String = "TasadeTraslado"
            Public Const Importe As String = "Importe"

        End Class
#End Region

    End Class

    Public Class CLS_LeyendasFiscalesInfo

#Region "Miembros"

#End Region
#Region "Propiedades"
        Public Property Id As Integer
            Get
                Return _ID
            End Get
            Set
                _ID = Value
            End Set
        End Property
        Private _ID As Integer = 0

        Public Property Version As String
            Get
                Return _Version
            End Get
            Set
                _Version = Value
            End Set
        End Property
        ''' <summary>
        ''' A new instance starts at version "1.0" without any assignment, but the setter can still
        ''' replace it with Nothing.
        ''' </summary>
        Private _Version As String = "1.0"

        Public Property Leyendas As List(Of CLS_LeyendaInfo)
            Get
                Return _Leyenda
            End Get
            Set
                _Leyenda = Value
            End Set
        End Property
        ''' <summary>
        ''' Starts as an empty list, so a new instance can be enumerated or added to immediately.
        ''' </summary>
        Private _Leyenda As List(Of CLS_LeyendaInfo) = New List(Of CLS_LeyendaInfo)
#End Region
#Region "Constructores"
        Public Class FieldNames
            Public Const ID As String = "NUM_DOC"
            Public Const Version As String = "Version"
            Public Const OperacionId As String = "OperacionId"
            Public Const OperacionBookId As String = "OperacionBookId"
        End Class

#End Region
#Region "Métodos"


#End Region
#Region "Operaciones"

#End Region
    End Class

    ''' <summary>
    ''' Three strings with no defaults, each Nothing until set, and no checks on their content.
    ''' </summary>
    Public Class CLS_LeyendaInfo
#Region "Miembros"

#End Region
#Region "Propiedades"
        Public Property DisposicionFiscal As String
        Public Property Norma As String
        Public Property TextoLeyenda As String
#End Region
#Region "Constructores"
        Public Class FieldNames
            Public Const DisposicionFiscal As String = "DisposicionFiscal"
            Public Const Norma As String = "Norma"
            Public Const TextoLeyenda As String = "TextoLeyenda"
        End Class
#End Region
#Region "Métodos"


#End Region
#Region "Operaciones"

#End Region
    End Class

    Public Class CLS_PorCuentadeTercerosInfo
#Region "Miembros"

#End Region
#Region "Propiedades"
        Public Property Id As Integer
            Get
                Return _ID
            End Get
            Set
                _ID = Value
            End Set
        End Property
        Private _ID As Integer = 0

        Public Property Version As String
            Get
                Return _Version
            End Get
            Set
                _Version = Value
            End Set
        End Property
        ''' <summary>
        ''' Defaults to "1.1", so new instances carry this version without any assignment.
        ''' </summary>
        Private _Version As String = "1.1"

        Public Property RFC As String
            Get
                Return _RFC
            End Get
            Set
                _RFC = Value
            End Set
        End Property
        Private _RFC As String = ""

        Public Property Nombre As String
            Get
                Return _Nombre
            End Get
            Set
                _Nombre = Value
            End Set
        End Property
        Private _Nombre As String = ""

        Public Property InformacionTercero As CLS_InformacionFiscalTercero
            Get
                Return _InformacionTercero
            End Get
            Set
                _InformacionTercero = Value
            End Set
        End Property
        ''' <summary>
        ''' This object, Impuestos, Parte and CuentaPredial are all created along with the parent. A
        ''' new instance has no Nothing in these four unless a caller assigns it.
        ''' </summary>
        Private _InformacionTercero As CLS_InformacionFiscalTercero = New CLS_InformacionFiscalTercero

        Public Property Impuestos As CLS_ImpuestosTerceros
            Get
                Return _Impuestos
            End Get
            Set
                _Impuestos = Value
            End Set
        End Property
        Private _Impuestos As CLS_ImpuestosTerceros = New CLS_ImpuestosTerceros

        ''' <summary>
        ''' Unlike the other child objects, this auto-property has no initializer, so it stays
        ''' Nothing until assigned.
        ''' </summary>
        Public Property Aduana As CLS_InformacionAduanera

        Public Property Parte As List(Of CLS_Parte)
            Get
                Return _Parte
            End Get
            Set
                _Parte = Value
            End Set
        End Property
        Private _Parte As List(Of CLS_Parte) = New List(Of CLS_Parte)

        Public Property CuentaPredial As CLS_CuentaPredial
            Get
                Return _CuentaPredial
            End Get
            Set
                _CuentaPredial = Value
            End Set
        End Property
        Private _CuentaPredial As CLS_CuentaPredial = New CLS_CuentaPredial

        ''' <summary>
        ''' OperacionId, OperacionBookId and ConceptoId default to 0, and an unassigned value cannot
        ''' be told apart from a real 0.
        ''' </summary>
        Public Property OperacionId As Integer

        Public Property OperacionBookId As Integer

        Public Property ConceptoId As Integer

        ''' <summary>
        ''' This setter names its parameter explicitly where the others use the implicit Value. It
        ''' behaves the same way, and the default is an empty string, like RFC and Nombre.
        ''' </summary>
        Public Property RegimenFiscal As String
            Get
                Return _RegimenFiscal
            End Get
            Set(value As String)
                _RegimenFiscal = value
            End Set
        End Property
        Private _RegimenFiscal As String = ""
#End Region
#Region "Constructores"
        Public Class FieldNames
            Public Const ID As String = "NUM_DOC"
            Public Const Version As String = "Version"
            Public Const RFC As String = "RFC"
            Public Const Nombre As String = "Nombre"
            Public Const RegimenFiscal As String = "RegimenFiscal"
            Public Const OperacionId As String = "OperacionId"
            Public Const OperacionBookId As String = "OperacionBookId"
            Public Const ConceptoId As String = "ConceptoId"
        End Class

#End Region
#Region "Métodos"


#End Region
#Region "Operaciones"

#End Region
    End Class

End Namespace
