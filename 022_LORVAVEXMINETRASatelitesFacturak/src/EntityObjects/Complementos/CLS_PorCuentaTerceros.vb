' Holds a third-party-account complement as a tree of plain objects. The root
' CLS_PorCuentadeTercerosInfo carries the third party's identity, its fiscal address, its taxes
' split into retention and transfer lists, a list of parts with their own customs entries, a
' property-tax account and one separate customs entry. All properties are bare getters and setters
' over private fields, with no checks or computed values. Defaults come from the constructors and
' field initializers and differ per class: some set empty strings, some leave strings as Nothing,
' and integer ids always start at 0. Each class has a nested FieldNames class of key names, and
' the id of each class that has one is keyed as NUM_DOC.
Namespace EntityObjects.Complementos

    ''' <summary>
    ''' Root of the complement. The constructor builds InformacionTercero, Impuestos, Parte and
    ''' CuentaPredial, but not Aduana.
    ''' </summary>
    Public Class CLS_PorCuentadeTercerosInfo

        Private _ID As Integer
        Private _Version As String
        Private _RFC As String
        Private _Nombre As String
        Private _InformacionTercero As CLS_InformacionFiscalTercero
        Private _Impuestos As CLS_ImpuestosTerceros
        ''' <summary>
        ''' Unlike the other child objects, this one is not created by the constructor and stays
        ''' Nothing until assigned. Reading, for example, Aduana.Numero on a new instance throws
        ''' NullReferenceException.
        ''' </summary>
        Private _Aduana As CLS_InformacionAduanera
        ''' <summary>
        ''' A list of parts. Each part also holds its own list of customs entries, separate from the
        ''' single Aduana above.
        ''' </summary>
        Private _Parte As List(Of CLS_Parte)
        Private _CuentaPredial As CLS_CuentaPredial
        ''' <summary>
        ''' Three integer ids left at 0 by the constructor, each with its own key in FieldNames.
        ''' </summary>
        Private _OperacionId As Integer
        Private _OperacionBookId As Integer
        Private _ConceptoId As Integer
        Private _RegimenFiscal As String

        Public Property Id As Integer
            Set(ByVal value As Integer)
                _ID = value
            End Set
            Get
                Return _ID
            End Get
        End Property

        Public Property Version As String
            Set(ByVal value As String)
                _Version = value
            End Set
            Get
                Return _Version
            End Get
        End Property
        Public Property RFC As String
            Set(ByVal value As String)
                _RFC = value
            End Set
            Get
                Return _RFC
            End Get
        End Property
        Public Property Nombre As String
            Set(ByVal value As String)
                _Nombre = value
            End Set
            Get
                Return _Nombre
            End Get
        End Property

        Public Property InformacionTercero As CLS_InformacionFiscalTercero
            Set(ByVal value As CLS_InformacionFiscalTercero)
                _InformacionTercero = value
            End Set
            Get
                Return _InformacionTercero
            End Get
        End Property

        Public Property Impuestos As CLS_ImpuestosTerceros
            Set(ByVal value As CLS_ImpuestosTerceros)
                _Impuestos = value
            End Set
            Get
                Return _Impuestos
            End Get
        End Property

        Public Property Aduana As CLS_InformacionAduanera
            Set(ByVal value As CLS_InformacionAduanera)
                _Aduana = value
            End Set
            Get
                Return _Aduana
            End Get
        End Property

        Public Property Parte As List(Of CLS_Parte)
            Set(ByVal value As List(Of CLS_Parte))
                _Parte = value
            End Set
            Get
                Return _Parte
            End Get
        End Property

        Public Property CuentaPredial As CLS_CuentaPredial
            Set(ByVal value As CLS_CuentaPredial)
                _CuentaPredial = value
            End Set
            Get
                Return _CuentaPredial
            End Get
        End Property

        Public Property OperacionId As Integer
            Set(ByVal value As Integer)
                _OperacionId = value
            End Set
            Get
                Return _OperacionId
            End Get
        End Property

        Public Property OperacionBookId As Integer
            Set(ByVal value As Integer)
                _OperacionBookId = value
            End Set
            Get
                Return _OperacionBookId
            End Get
        End Property

        Public Property ConceptoId As Integer
            Set(ByVal value As Integer)
                _ConceptoId = value
            End Set
            Get
                Return _ConceptoId
            End Get
        End Property

        Public Property RegimenFiscal As String
            Set(ByVal value As String)
                _RegimenFiscal = value
            End Set
            Get
                Return _RegimenFiscal
            End Get
        End Property

        Public Sub New()
            _ID = 0
            ' Version defaults to "1.1" here, while CLS_ComercioExteriorInfo and
            ' CLS_LeyendasFiscalesInfo default to "1.0".
            _Version = "1.1"
            ' RFC, Nombre and RegimenFiscal start as empty strings rather than Nothing.
            _RFC = ""
            _Nombre = ""
            _RegimenFiscal = ""
            ' The child objects are created here so callers can fill them through the properties,
            ' for example Impuestos.Traslados.Add, without creating them first.
            _InformacionTercero = New CLS_InformacionFiscalTercero()
            _Impuestos = New CLS_ImpuestosTerceros()
            _Parte = New List(Of CLS_Parte)
            _CuentaPredial = New CLS_CuentaPredial()
        End Sub
        ''' <summary>
        ''' Keys for the scalar values only; the nested objects and lists have no key here. ID maps
        ''' to NUM_DOC.
        ''' </summary>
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

    End Class

    ''' <summary>
    ''' The third party's address as ten strings, all empty after construction. No field is required
    ''' or validated.
    ''' </summary>
    Public Class CLS_InformacionFiscalTercero

        Private _Calle As String
        Private _CodigoPostal As String
        Private _Colonia As String
        Private _Estado As String
        Private _Localidad As String
        Private _Municipio As String
        Private _NoExterior As String
        Private _NoInterior As String
        Private _Pais As String
        Private _Referencia As String
        Public Property Calle As String
            Set(ByVal value As String)
                _Calle = value
            End Set
            Get
                Return _Calle
            End Get
        End Property
        Public Property CodigoPostal As String
            Set(ByVal value As String)
                _CodigoPostal = value
            End Set
            Get
                Return _CodigoPostal
            End Get
        End Property

        Public Property Colonia As String
            Set(ByVal value As String)
                _Colonia = value
            End Set
            Get
                Return _Colonia
            End Get
        End Property

        Public Property Estado As String
            Set(ByVal value As String)
                _Estado = value
            End Set
            Get
                Return _Estado
            End Get
        End Property

        Public Property Localidad As String
            Set(ByVal value As String)
                _Localidad = value
            End Set
            Get
                Return _Localidad
            End Get
        End Property

        Public Property Municipio As String
            Set(ByVal value As String)
                _Municipio = value
            End Set
            Get
                Return _Municipio
            End Get
        End Property

        Public Property NoExterior As String
            Set(ByVal value As String)
                _NoExterior = value
            End Set
            Get
                Return _NoExterior
            End Get
        End Property
        Public Property NoInterior As String
            Set(ByVal value As String)
                _NoInterior = value
            End Set
            Get
                Return _NoInterior
            End Get
        End Property

        Public Property Pais As String
            Set(ByVal value As String)
                _Pais = value
            End Set
            Get
                Return _Pais
            End Get
        End Property
        Public Property Referencia As String
            Set(ByVal value As String)
                _Referencia = value
            End Set
            Get
                Return _Referencia
            End Get
        End Property

        Public Sub New()
            _Calle = ""
            _CodigoPostal = ""
            _Colonia = ""
            _Estado = ""
            _Localidad = ""
            _Municipio = ""
            _NoExterior = ""
            _NoInterior = ""
            _Pais = ""
            _Referencia = ""
        End Sub

        ''' <summary>
        ''' Each key is the property name unchanged.
        ''' </summary>
        Public Class FieldNames

            Public Const Calle As String = "Calle"
            Public Const CodigoPostal As String = "CodigoPostal"
            Public Const Colonia As String = "Colonia"
            Public Const Estado As String = "Estado"
            Public Const Localidad As String = "Localidad"
            Public Const Municipio As String = "Municipio"
            Public Const NoExterior As String = "NoExterior"
            Public Const NoInterior As String = "NoInterior"
            Public Const Pais As String = "Pais"
            Public Const Referencia As String = "Referencia"

        End Class
    End Class

    ''' <summary>
    ''' Groups the retention and transfer lists. Both start empty, and the getters return those same
    ''' lists, so items added through them remain in the object.
    ''' </summary>
    Public Class CLS_ImpuestosTerceros

        Private _Retenciones As List(Of CLS_RetencionTerceros)
        Private _Traslados As List(Of CLS_TrasladoTerceros)

        Public Property Retenciones As List(Of CLS_RetencionTerceros)
            Set(ByVal value As List(Of CLS_RetencionTerceros))
                _Retenciones = value
            End Set
            Get
                Return _Retenciones
            End Get
        End Property

        Public Property Traslados As List(Of CLS_TrasladoTerceros)
            Set(ByVal value As List(Of CLS_TrasladoTerceros))
                _Traslados = value
            End Set
            Get
                Return _Traslados
            End Get
        End Property

        Public Sub New()
            _Traslados = New List(Of CLS_TrasladoTerceros)
            _Retenciones = New List(Of CLS_RetencionTerceros)
        End Sub

        Public Class FieldNames
            ''' <summary>
            ''' A single key for the whole group rather than one key per list.
            ''' </summary>
            Public Const RetencionTraslado As String = "RetencionTraslado"
        End Class
    End Class

    ''' <summary>
    ''' One retained tax. Importe and Impuesto get their defaults, 0 and an empty string, from field
    ''' initializers, so the empty constructor still leaves them set. Id and IDPagoTercero start at
    ''' 0.
    ''' </summary>
    Public Class CLS_RetencionTerceros
        Private _ID As Integer
        Private _Importe As Decimal = 0D
        Private _Impuesto As String = ""
        Private _IDPagoTercero As Integer

        Public Property Id As Integer
            Set(ByVal value As Integer)
                _ID = value
            End Set
            Get
                Return _ID
            End Get
        End Property

        Public Property Importe As Decimal
            Set(ByVal value As Decimal)
                _Importe = value
            End Set
            Get
                Return _Importe
            End Get
        End Property


        Public Property Impuesto As String
            Set(ByVal value As String)
                _Impuesto = value
            End Set
            Get
                Return _Impuesto
            End Get
        End Property

        Public Property IDPagoTercero As Integer
            Set(ByVal value As Integer)
                _IDPagoTercero = value
            End Set
            Get
                Return _IDPagoTercero
            End Get
        End Property

        ''' <summary>
        ''' Empty: all defaults come from the field initializers above.
        ''' </summary>
        Public Sub New()



        End Sub
        ''' <summary>
        ''' Keys mirror the property names, except Id, which is keyed as NUM_DOC.
        ''' </summary>
        Public Class FieldNames

            Public Const ID As String = "NUM_DOC"
            Public Const Importe As String = "Importe"
            Public Const Impuesto As String = "Impuesto"
            Public Const IDPagoTercero As String = "IDPagoTercero"
        End Class
    End Class

    ''' <summary>
    ''' One transferred tax, shaped like CLS_RetencionTerceros plus a Tasa. Importe and Tasa are
    ''' independent: a Tasa of 0.16 with an Importe of 0 stays exactly as given, because nothing
    ''' here computes one from the other.
    ''' </summary>
    Public Class CLS_TrasladoTerceros
        Private _ID As Integer
        Private _Importe As Decimal = 0D
        Private _Impuesto As String = ""
        ''' <summary>
        ''' Tasa defaults to 0 through its initializer, the same way Importe does.
        ''' </summary>
        Private _Tasa As Decimal = 0D
        Private _IDPagoTercero As Integer


        Public Property Id As Integer
            Set(ByVal value As Integer)
                _ID = value
            End Set
            Get
                Return _ID
            End Get
        End Property

        Public Property Importe As Decimal
            Set(ByVal value As Decimal)
                _Importe = value
            End Set
            Get
                Return _Importe
            End Get
        End Property

        Public Property Impuesto As String
            Set(ByVal value As String)
                _Impuesto = value
            End Set
            Get
                Return _Impuesto
            End Get
        End Property
        Public Property Tasa As Decimal
            Set(ByVal value As Decimal)
                _Tasa = value
            End Set
            Get
                Return _Tasa
            End Get
        End Property
        Public Property IDPagoTercero As Integer
            Set(ByVal value As Integer)
                _IDPagoTercero = value
            End Set
            Get
                Return _IDPagoTercero
            End Get
        End Property

        Public Sub New()
        End Sub
        ''' <summary>
        ''' The same keys as the retention class, with an extra Tasa key.
        ''' </summary>
        Public Class FieldNames

            Public Const ID As String = "NUM_DOC"
            Public Const Importe As String = "Importe"
            Public Const Impuesto As String = "Impuesto"
            Public Const Tasa As String = "Tasa"
            Public Const IDPagoTercero As String = "IDPagoTercero"
        End Class
    End Class

    ''' <summary>
    ''' One part line. Importe is stored, not computed: with Cantidad 2 and ValorUnitario 10,
    ''' Importe stays whatever was assigned rather than becoming 20.
    ''' </summary>
    Public Class CLS_Parte

        Private _ID As Integer
        Private _Cantidad As Decimal
        Private _Descripcion As String
        Private _Importe As Decimal
        Private _NoIdentificacion As String
        Private _Unidad As String
        Private _ValorUnitario As Decimal
        ''' <summary>
        ''' Per-part customs entries, created empty by the constructor and returned by reference, so
        ''' entries added through the getter remain in the part.
        ''' </summary>
        Private _InformacionAduanera As List(Of CLS_InformacionAduanera)
        Private _IDPagoTercero As Integer


        Public Property Id As Integer
            Set(ByVal value As Integer)
                _ID = value
            End Set
            Get
                Return _ID
            End Get
        End Property
        Public Property Cantidad As Decimal
            Set(ByVal value As Decimal)
                _Cantidad = value
            End Set
            Get
                Return _Cantidad
            End Get
        End Property

        Public Property Descripcion As String
            Set(ByVal value As String)
                _Descripcion = value
            End Set
            Get
                Return _Descripcion
            End Get
        End Property

        Public Property Importe As Decimal
            Set(ByVal value As Decimal)
                _Importe = value
            End Set
            Get
                Return _Importe
            End Get
        End Property

        Public Property NoIdentificacion As String
            Set(ByVal value As String)
                _NoIdentificacion = value
            End Set
            Get
                Return _NoIdentificacion
            End Get
        End Property
        Public Property Unidad As String
            Set(ByVal value As String)
                _Unidad = value
            End Set
            Get
                Return _Unidad
            End Get
        End Property

        Public Property ValorUnitario As Decimal
            Set(ByVal value As Decimal)
                _ValorUnitario = value
            End Set
            Get
                Return _ValorUnitario
            End Get
        End Property

        Public Property InformacionAduanera As List(Of CLS_InformacionAduanera)
            Set(ByVal value As List(Of CLS_InformacionAduanera))
                _InformacionAduanera = value
            End Set
            Get
                Return _InformacionAduanera
            End Get
        End Property

        Public Property IDPagoTercero As Integer
            Set(ByVal value As Integer)
                _IDPagoTercero = value
            End Set
            Get
                Return _IDPagoTercero
            End Get
        End Property

        ''' <summary>
        ''' Sets every field except _ID and _IDPagoTercero, which keep the Integer default of 0.
        ''' </summary>
        Public Sub New()

            _Cantidad = 0D
            _Descripcion = ""
            _Importe = 0D
            _NoIdentificacion = ""
            _Unidad = ""
            _ValorUnitario = 0D
            _InformacionAduanera = New List(Of CLS_InformacionAduanera)

        End Sub

        Public Class FieldNames

            ''' <summary>
            ''' The constant is named Id, but its key is NUM_DOC, as in the other classes here that
            ''' carry an id.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const Cantidad As String = "Cantidad"
            Public Const Descripcion As String = "Descripcion"
            Public Const Importe As String = "Importe"
            Public Const NoIdentificacion As String = "NoIdentificacion"
            Public Const Unidad As String = "Unidad"
            Public Const ValorUnitario As String = "ValorUnitario"
            Public Const IDPagoTercero As String = "IDPagoTercero"
        End Class

    End Class

    ''' <summary>
    ''' One customs entry: a customs office, a date, a number and the integer IdParte. The entries
    ''' in CLS_Parte.InformacionAduanera and the root's single Aduana share this type.
    ''' </summary>
    Public Class CLS_InformacionAduanera
        Private _ID As Integer
        Private _Aduana As String
        ''' <summary>
        ''' Date is a value type, so this field cannot hold Nothing as a missing value.
        ''' </summary>
        Private _Fecha As Date
        Private _Numero As String
        Private _IdParte As Integer

        Public Property Id As Integer
            Set(ByVal value As Integer)
                _ID = value
            End Set
            Get
                Return _ID
            End Get
        End Property

        Public Property Aduana As String
            Set(ByVal value As String)
                _Aduana = value
            End Set
            Get
                Return _Aduana
            End Get
        End Property


        Public Property Fecha As Date
            Set(ByVal value As Date)
                _Fecha = value
            End Set
            Get
                Return _Fecha
            End Get
        End Property

        Public Property Numero As String
            Set(ByVal value As String)
                _Numero = value
            End Set
            Get
                Return _Numero
            End Get
        End Property

        Public Property IdParte As Integer
            Set(ByVal value As Integer)
                _IdParte = value
            End Set
            Get
                Return _IdParte
            End Get
        End Property

        Public Sub New()

            _Aduana = ""
            ' Assigning Nothing to a Date stores its default, midnight on 1 January of year 1
            ' (Date.MinValue). A new entry therefore carries that date, and an unset date cannot
            ' be told apart from it.
            _Fecha = Nothing
            _Numero = ""
        End Sub

        ''' <summary>
        ''' Keys match the property names, except ID, which maps to NUM_DOC.
        ''' </summary>
        Public Class FieldNames

            Public Const ID As String = "NUM_DOC"
            Public Const Aduana As String = "Aduana"
            Public Const Fecha As String = "Fecha"
            Public Const Numero As String = "Numero"
            Public Const IdParte As String = "IdParte"


        End Class

    End Class
    ''' <summary>
    ''' Holds the property-tax account number as a single string.
    ''' </summary>
    Public Class CLS_CuentaPredial
        Private _NumeroPredial As String
        Public Property NumeroPredial As String
            Set(ByVal value As String)
                _NumeroPredial = value
            End Set
            Get
                Return _NumeroPredial
            End Get
        End Property
        Public Sub New()
            ' Sets the value through the property rather than the field, so any logic placed in
            ' the setter also runs for this default empty string.
            NumeroPredial = ""
        End Sub

        Public Class FieldNames

            Public Const NumeroPredial As String = "NumeroPredial"

        End Class
    End Class
End Namespace
