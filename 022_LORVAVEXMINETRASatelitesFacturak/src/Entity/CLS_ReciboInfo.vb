' Holds one document row as a flat, mutable record of identifiers, amounts, dates, address data,
' employment data and status flags, with no behaviour beyond storing and returning values. Older
' members use explicit m_ backing fields, while later ones are auto-implemented; both kinds store
' whatever is assigned, without checks. Two nested classes give the column text for each property:
' DataBaseFieldNames as compile-time constants and FieldNames as overridable read-only properties.
' The column text mostly matches the property name, except Id, which maps to NUM_DOC, and the
' Jubilacion and Separacion groups, whose text uses the shorter Jub and Sep prefixes. Instances
' share no state, and no order of calls is needed.
Namespace Entity
    ''' <summary>
    ''' There is no constructor and none of the value types is Nullable, so a new instance starts
    ''' with strings as Nothing, numbers as 0, Booleans as False and dates as Date.MinValue. Because
    ''' of this, "never set" cannot be told apart from a real zero, False or minimum date. Code that
    ''' fills this object from a row with NULL columns must pick one of these defaults or another
    ''' value.
    ''' </summary>
    Public Class CLS_ReciboInfo
        ''' <summary>
        ''' The m_ fields below back the expanded properties one to one. Only those property
        ''' accessors read or write them, so any check or conversion added inside a property body
        ''' covers every access in this class.
        ''' </summary>
        Private m_Id As Integer
        Private m_Folio As String
        ''' <summary>
        ''' This is a plain Integer rather than a Boolean, and the class puts no range on it, so any
        ''' Integer assigned to Procesado is returned unchanged.
        ''' </summary>
        Private m_Procesado As Integer
        Private m_IdOperation As Integer
        ''' <summary>
        ''' Decimal keeps amounts in base ten without binary drift. For example, 0.1D + 0.2D equals
        ''' 0.3D exactly, which matters when amounts are summed and compared.
        ''' </summary>
        Private m_ImportePagadoHorasExtra As Decimal
        ''' <summary>
        ''' This holds whole hours only. If a fractional value reaches it through CInt or an
        ''' implicit conversion, it is rounded half to even: 2.5 becomes 2 and 3.5 becomes 4.
        ''' </summary>
        Private m_HorasExtra As Integer
        Private m_TipoHorasExtra As String
        Private m_DiasHorasExtra As Integer
        Private m_DescuentoIncapacidad As Decimal
        ''' <summary>
        ''' Unlike the other Tipo members, which are String, this is an Integer. A text code with
        ''' leading zeros loses them when converted, so "01" is stored as 1 and read back as 1, not
        ''' "01".
        ''' </summary>
        Private m_TipoIncapacidad As Integer
        ''' <summary>
        ''' DiasIncapacidad is Decimal and can hold part days such as 1.5, while DiasHorasExtra is
        ''' an Integer and holds only whole days.
        ''' </summary>
        Private m_DiasIncapacidad As Decimal
        ''' <summary>
        ''' The exempt and taxed amounts are kept separately, and the class never adds them
        ''' together. A total for a line must be computed by the caller, for example 300.00 plus
        ''' 700.00 giving 1000.00.
        ''' </summary>
        Private m_ImporteExento As Decimal
        Private m_ImporteGravado As Decimal
        Private m_Concepto As String
        Private m_Clave As String
        Private m_TipoPercepcion_Deduccion As String
        Private m_TipoMovimiento As String
        Private m_SalarioDiarioIntegrado As Decimal
        Private m_RiesgoPuesto As String
        Private m_SalarioBaseCotApor As Decimal
        Private m_PeriodicidadPago As String
        Private m_TipoJornada As String
        Private m_TipoContrato As String
        Private m_Puesto As String
        ''' <summary>
        ''' Antiguedad is free text stored apart from FechaInicioRelLaboral. Nothing here derives
        ''' one from the other, so updating the start date leaves this value unchanged.
        ''' </summary>
        Private m_Antiguedad As String
        ''' <summary>
        ''' This Date is not Nullable. An unset value reads as Date.MinValue, so a caller that tests
        ''' for "no start date" must compare against that value, not Nothing.
        ''' </summary>
        Private m_FechaInicioRelLaboral As Date
        Private m_Banco As String
        Private m_CLABE As String
        Private m_Departamento As String
        ''' <summary>
        ''' The paid-day count is stored as given and is not computed from FechaInicialPago and
        ''' FechaFinalPago. A period from day 1 to day 15 can still carry 14.5 here, since the class
        ''' keeps no link between these values.
        ''' </summary>
        Private m_NumDiasPagados As Decimal
        ''' <summary>
        ''' These three dates are independent values. The class does not check that the initial date
        ''' comes on or before the final date, or that FechaPago falls anywhere in relation to them.
        ''' </summary>
        Private m_FechaFinalPago As Date
        Private m_FechaInicialPago As Date
        Private m_FechaPago As Date
        ''' <summary>
        ''' Identity strings such as this one, CURP and NumEmpleado are kept as text. Leading zeros
        ''' and letters survive unchanged, which would not happen if they were numeric types.
        ''' </summary>
        Private m_NumSeguridadSocial As String
        Private m_TipoRegimen As String
        Private m_CURP As String
        Private m_NumEmpleado As String
        Private m_RegistroPatronal As String
        ''' <summary>
        ''' Total, IVAImporte and Subtotal are stored separately, and no relation between them is
        ''' enforced. Setting Subtotal to 100 and IVAImporte to 16 leaves Total at whatever was last
        ''' assigned, 0 if never set.
        ''' </summary>
        Private m_Total As Decimal
        ''' <summary>
        ''' IVAImporte is an Integer while Subtotal and Total are Decimal. A Decimal tax amount
        ''' converted with CInt is rounded half to even, so 16.5 becomes 16 and 17.5 becomes 18.
        ''' </summary>
        Private m_IVAImporte As Integer
        Private m_Subtotal As Decimal
        ''' <summary>
        ''' The address and contact strings from here down start as Nothing. A caller that
        ''' concatenates or trims them must handle Nothing, because no empty-string default is set.
        ''' </summary>
        Private m_Email As String
        Private m_CodigoPostal As String
        Private m_Pais As String
        Private m_Estado As String
        Private m_Municipio As String
        Private m_Referencia As String
        Private m_Localidad As String
        Private m_Colonia As String
        Private m_NoExterior As String
        Private m_Calle As String

        ''' <summary>
        ''' Constants in this nested class are fixed at compile time and are copied into any code
        ''' that uses them. After changing a value here, code in other assemblies that reads it
        ''' keeps the old text until it is rebuilt. The constants need no instance and are read as
        ''' CLS_ReciboInfo.DataBaseFieldNames followed by the member name.
        ''' </summary>
        Public Class DataBaseFieldNames

            ''' <summary>
            ''' The Id property maps to the column text NUM_DOC, not "Id". Code that pairs columns
            ''' with properties by matching their names as text will not link this one.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            ''' <summary>
            ''' Series_Folios, Serie and Folio are three separate columns and properties. The class
            ''' never builds one from the others.
            ''' </summary>
            Public Const Series_Folios As String = "Series_Folios"
            Public Const IdOperation As String = "IdOperation"
            Public Const Serie As String = "Serie"
            Public Const Folio As String = "Folio"
            Public Const Sucursal As String = "Sucursal"
            Public Const Moneda As String = "Moneda"
            Public Const TipodeCambio As String = "TipodeCambio"
            ''' <summary>
            ''' Version, like its neighbours, is a column text. The matching property is the String
            ''' Version further down, not a number.
            ''' </summary>
            Public Const Version = "Version"
            Public Const NoControl As String = "NoControl"
            Public Const RFC As String = "RFC"
            Public Const RazonSocial As String = "RazonSocial"
            Public Const Calle As String = "Calle"
            Public Const NoExterior As String = "NoExterior"
            Public Const NoInterior As String = "NoInterior"
            Public Const Referencia As String = "Referencia"
            Public Const Colonia As String = "Colonia"
            Public Const Localidad As String = "Localidad"
            Public Const Municipio As String = "Municipio"
            Public Const Estado As String = "Estado"
            Public Const Pais As String = "Pais"
            Public Const CodigoPostal As String = "CodigoPostal"
            Public Const Email As String = "Email"
            Public Const Subtotal As String = "Subtotal"
            Public Const IVAImporte As String = "IVAImporte"
            Public Const Total As String = "Total"
            Public Const RegistroPatronal As String = "RegistroPatronal"
            Public Const NumEmpleado As String = "NumEmpleado"
            Public Const CURP As String = "CURP"
            Public Const TipoRegimen As String = "TipoRegimen"
            Public Const NumSeguridadSocial As String = "NumSeguridadSocial"
            Public Const FechaPago As String = "FechaPago"
            Public Const FechaInicialPago As String = "FechaInicialPago"
            Public Const FechaFinalPago As String = "FechaFinalPago"
            Public Const NumDiasPagados As String = "NumDiasPagados"
            Public Const Departamento As String = "Departamento"
            Public Const CLABE As String = "CLABE"
            Public Const Banco As String = "Banco"
            Public Const FechaInicioRelLaboral As String = "FechaInicioRelLaboral"
            Public Const Antiguedad As String = "Antiguedad"
            Public Const Puesto As String = "Puesto"
            Public Const TipoContrato As String = "TipoContrato"
            Public Const TipoJornada As String = "TipoJornada"
            Public Const PeriodicidadPago As String = "PeriodicidadPago"
            Public Const SalarioBaseCotApor As String = "SalarioBaseCotApor"
            Public Const RiesgoPuesto As String = "RiesgoPuesto"
            Public Const SalarioDiarioIntegrado As String = "SalarioDiarioIntegrado"
            Public Const TipoMovimiento As String = "TipoMovimiento"
            Public Const TipoPercepcion_Deduccion As String = "TipoPercepcion_Deduccion"
            Public Const Clave As String = "Clave"
            Public Const Concepto As String = "Concepto"
            Public Const ImporteGravado As String = "ImporteGravado"
            Public Const ImporteExento As String = "ImporteExento"
            Public Const DiasIncapacidad As String = "DiasIncapacidad"
            Public Const TipoIncapacidad As String = "TipoIncapacidad"
            Public Const DescuentoIncapacidad As String = "DescuentoIncapacidad"
            Public Const DiasHorasExtra As String = "DiasHorasExtra"
            Public Const TipoHorasExtra As String = "TipoHorasExtra"
            Public Const HorasExtra As String = "HorasExtra"
            Public Const ImportePagadoHorasExtra As String = "ImportePagadoHorasExtra"
            ''' <summary>
            ''' Procesado, IdBitacora and ErrorMessage name columns for status and log data. They
            ''' pair with the Integer Procesado, the Integer IdBitacora and the String ErrorMessage
            ''' properties.
            ''' </summary>
            Public Const Procesado As String = "Procesado"
            Public Const IdBitacora As String = "IdBitacora"
            Public Const ErrorMessage As String = "ErrorMessage"
            'Implementa 3.3
            Public Const MetodoPago As String = "MetodoPago"
            Public Const CondicionesDePago As String = "CondicionesDePago"
            Public Const FormaPago As String = "FormaPago"
            Public Const ClaveNomina As String = "ClaveNomina"
            Public Const ConceptoPago As String = "ConceptoPago"
            ''' <summary>
            ''' ComprobanteId and ComprobanteBookId map to Integer properties, while IsCanceled and
            ''' IsInZalrevik map to Boolean properties that start as False.
            ''' </summary>
            Public Const ComprobanteId As String = "ComprobanteId"
            Public Const ComprobanteBookId As String = "ComprobanteBookId"
            Public Const IsCanceled As String = "IsCanceled"
            Public Const IsInZalrevik As String = "IsInZalrevik"
            Public Const CuentaBancaria As String = "CuentaBancaria"
            Public Const TipoNomina As String = "TipoNomina"

            Public Const EmisorCurp As String = "EmisorCurp"
            Public Const RfcPatronOrigen As String = "RfcPatronOrigen"

            Public Const OrigenRecurso As String = "OrigenRecurso"
            Public Const MontoRecursoPropio As String = "MontoRecursoPropio"
            Public Const Sindicalizado As String = "Sindicalizado"
            Public Const ClaveEntFed As String = "ClaveEntFed"
            Public Const SubRFCLabora As String = "SubRFCLabora"
            Public Const SubPorcentajeTiempo As String = "SubPorcentajeTiempo"
            Public Const AccionValorMercado As String = "AccionValorMercado"
            Public Const AccionPrecioAlOtorgarse As String = "AccionPrecioAlOtorgarse"

            ''' <summary>
            ''' From here, the column texts drop the long prefix used in the constant names. For
            ''' example, JubilacionTotalPagado holds "JubTotalPagado", so a search for the column by
            ''' its text must use the short form.
            ''' </summary>
            Public Const JubilacionTotalPagado As String = "JubTotalPagado"
            ''' <summary>
            ''' This constant's name and its text differ by more than the prefix: the text is
            ''' JubTotalParcialidad. A search by column text must therefore use that exact spelling,
            ''' not the spelling of the constant's name.
            ''' </summary>
            Public Const JubilacionTotalPacialidad As String = "JubTotalParcialidad"
            Public Const JubilacionMontoDiario As String = "JubMontoDiario"
            Public Const JubilacionIngresoAcumulable As String = "JubIngresoAcumulable"
            Public Const JubilacionIngresoNoAcumulable As String = "JubIngresoNoAcumulable"

            ''' <summary>
            ''' The Separacion group follows the same rule with the "Sep" prefix. For example,
            ''' SeparacionNumAniosServicio holds "SepNumAniosServicio".
            ''' </summary>
            Public Const SeparacionTotalPagado As String = "SepTotalPagado"
            Public Const SeparacionNumAniosServicio As String = "SepNumAniosServicio"
            Public Const SeparacionUltimoSueldoMensOrd As String = "SepUltimoSueldoMensOrd"
            Public Const SeparacionIngresoAcumulable As String = "SepIngresoAcumulable"
            Public Const SeparacionIngresoNoAcumulable As String = "SepIngresoNoAcumulable"


            ''' <summary>
            ''' The OtroPago group and the Compensacion group below keep their full names as column
            ''' text, unlike the Jubilacion and Separacion groups.
            ''' </summary>
            Public Const TipoOtroPago As String = "TipoOtroPago"
            Public Const OtroPagoClave As String = "OtroPagoClave"
            Public Const OtroPagoConcepto As String = "OtroPagoConcepto"
            Public Const OtroPagoImporte As String = "OtroPagoImporte"
            Public Const OtroPagoSubsidioCausado As String = "OtroPagoSubsidioCausado"

            Public Const CompensacionSaldoAFavor As String = "CompensacionSaldoAFavor"
            Public Const CompensacionAnio As String = "CompensacionAnio"
            Public Const CompensacionRemanenteSalFav As String = "CompensacionRemanenteSalFav"

            ''' <summary>
            ''' ImporteMonetario and DeduccionImporte close the list. Each maps to a Decimal
            ''' property of the same name near the end of the class.
            ''' </summary>
            Public Const ImporteMonetario As String = "ImporteMonetario"
            Public Const DeduccionImporte As String = "DeduccionImporte"
        End Class

        ''' <summary>
        ''' Id is an Integer, while its column text in both name classes is NUM_DOC. A NUM_DOC value
        ''' that does not fit in an Integer cannot be stored here without conversion failing.
        ''' </summary>
        Public Property Id As Integer
            Get
                Return m_Id
            End Get
            Set(value As Integer)
                m_Id = value
            End Set
        End Property

        ''' <summary>
        ''' Folio is text, so values like "000123" keep their leading zeros when read back.
        ''' </summary>
        Public Property Folio As String
            Get
                Return m_Folio
            End Get
            Set(value As String)
                m_Folio = value
            End Set
        End Property

        ''' <summary>
        ''' The getter and setter pass the value straight through. Any Integer, including negatives,
        ''' is stored and returned as is.
        ''' </summary>
        Public Property Procesado As Integer
            Get
                Return m_Procesado
            End Get
            Set(value As Integer)
                m_Procesado = value
            End Set
        End Property

        Public Property IdOperation As Integer
            Get
                Return m_IdOperation
            End Get
            Set(value As Integer)
                m_IdOperation = value
            End Set
        End Property

        Public Property ImportePagadoHorasExtra As Decimal
            Get
                Return m_ImportePagadoHorasExtra
            End Get
            Set(value As Decimal)
                m_ImportePagadoHorasExtra = value
            End Set
        End Property

        ''' <summary>
        ''' As with its backing field, only whole hours fit. The paid amount for these hours is kept
        ''' separately in ImportePagadoHorasExtra and is not derived from the hour count.
        ''' </summary>
        Public Property HorasExtra As Integer
            Get
                Return m_HorasExtra
            End Get
            Set(value As Integer)
                m_HorasExtra = value
            End Set
        End Property

        Public Property TipoHorasExtra As String
            Get
                Return m_TipoHorasExtra
            End Get
            Set(value As String)
                m_TipoHorasExtra = value
            End Set
        End Property

        Public Property DiasHorasExtra As Integer
            Get
                Return m_DiasHorasExtra
            End Get
            Set(value As Integer)
                m_DiasHorasExtra = value
            End Set
        End Property

        Public Property DescuentoIncapacidad As Decimal
            Get
                Return m_DescuentoIncapacidad
            End Get
            Set(value As Decimal)
                m_DescuentoIncapacidad = value
            End Set
        End Property

        ''' <summary>
        ''' This property is Integer-typed, so a code arriving as text must be converted before
        ''' assignment. An unset value reads as 0.
        ''' </summary>
        Public Property TipoIncapacidad As Integer
            Get
                Return m_TipoIncapacidad
            End Get
            Set(value As Integer)
                m_TipoIncapacidad = value
            End Set
        End Property

        ''' <summary>
        ''' This Decimal property accepts part days. For example, 0.5 is stored and returned as 0.5,
        ''' with no rounding.
        ''' </summary>
        Public Property DiasIncapacidad As Decimal
            Get
                Return m_DiasIncapacidad
            End Get
            Set(value As Decimal)
                m_DiasIncapacidad = value
            End Set
        End Property

        Public Property ImporteExento As Decimal
            Get
                Return m_ImporteExento
            End Get
            Set(value As Decimal)
                m_ImporteExento = value
            End Set
        End Property

        Public Property ImporteGravado As Decimal
            Get
                Return m_ImporteGravado
            End Get
            Set(value As Decimal)
                m_ImporteGravado = value
            End Set
        End Property

        Public Property Concepto As String
            Get
                Return m_Concepto
            End Get
            Set(value As String)
                m_Concepto = value
            End Set
        End Property

        Public Property Clave As String
            Get
                Return m_Clave
            End Get
            Set(value As String)
                m_Clave = value
            End Set
        End Property

        Public Property TipoPercepcion_Deduccion As String
            Get
                Return m_TipoPercepcion_Deduccion
            End Get
            Set(value As String)
                m_TipoPercepcion_Deduccion = value
            End Set
        End Property

        Public Property TipoMovimiento As String
            Get
                Return m_TipoMovimiento
            End Get
            Set(value As String)
                m_TipoMovimiento = value
            End Set
        End Property

        ''' <summary>
        ''' The two salary figures here and in SalarioBaseCotApor are stored independently. Neither
        ''' is computed from the other or from any amount in this class.
        ''' </summary>
        Public Property SalarioDiarioIntegrado As Decimal
            Get
                Return m_SalarioDiarioIntegrado
            End Get
            Set(value As Decimal)
                m_SalarioDiarioIntegrado = value
            End Set
        End Property

        Public Property RiesgoPuesto As String
            Get
                Return m_RiesgoPuesto
            End Get
            Set(value As String)
                m_RiesgoPuesto = value
            End Set
        End Property

        Public Property SalarioBaseCotApor As Decimal
            Get
                Return m_SalarioBaseCotApor
            End Get
            Set(value As Decimal)
                m_SalarioBaseCotApor = value
            End Set
        End Property

        Public Property PeriodicidadPago As String
            Get
                Return m_PeriodicidadPago
            End Get
            Set(value As String)
                m_PeriodicidadPago = value
            End Set
        End Property

        Public Property TipoJornada As String
            Get
                Return m_TipoJornada
            End Get
            Set(value As String)
                m_TipoJornada = value
            End Set
        End Property

        Public Property TipoContrato As String
            Get
                Return m_TipoContrato
            End Get
            Set(value As String)
                m_TipoContrato = value
            End Set
        End Property

        Public Property Puesto As String
            Get
                Return m_Puesto
            End Get
            Set(value As String)
                m_Puesto = value
            End Set
        End Property

        Public Property Antiguedad As String
            Get
                Return m_Antiguedad
            End Get
            Set(value As String)
                m_Antiguedad = value
            End Set
        End Property

        ''' <summary>
        ''' A value read back before any assignment is Date.MinValue, not a missing value. Compare
        ''' against that when checking whether the date was filled.
        ''' </summary>
        Public Property FechaInicioRelLaboral As Date
            Get
                Return m_FechaInicioRelLaboral
            End Get
            Set(value As Date)
                m_FechaInicioRelLaboral = value
            End Set
        End Property

        Public Property Banco As String
            Get
                Return m_Banco
            End Get
            Set(value As String)
                m_Banco = value
            End Set
        End Property

        Public Property CLABE As String
            Get
                Return m_CLABE
            End Get
            Set(value As String)
                m_CLABE = value
            End Set
        End Property

        Public Property Departamento As String
            Get
                Return m_Departamento
            End Get
            Set(value As String)
                m_Departamento = value
            End Set
        End Property

        ''' <summary>
        ''' Any Decimal is accepted, including 0 and negatives. The property keeps no link to the
        ''' pay-period dates.
        ''' </summary>
        Public Property NumDiasPagados As Decimal
            Get
                Return m_NumDiasPagados
            End Get
            Set(value As Decimal)
                m_NumDiasPagados = value
            End Set
        End Property

        Public Property FechaFinalPago As Date
            Get
                Return m_FechaFinalPago
            End Get
            Set(value As Date)
                m_FechaFinalPago = value
            End Set
        End Property

        Public Property FechaInicialPago As Date
            Get
                Return m_FechaInicialPago
            End Get
            Set(value As Date)
                m_FechaInicialPago = value
            End Set
        End Property

        ''' <summary>
        ''' This date has the same Date.MinValue default as the other date properties. Nothing here
        ''' orders it against FechaInicialPago or FechaFinalPago.
        ''' </summary>
        Public Property FechaPago As Date
            Get
                Return m_FechaPago
            End Get
            Set(value As Date)
                m_FechaPago = value
            End Set
        End Property

        Public Property NumSeguridadSocial As String
            Get
                Return m_NumSeguridadSocial
            End Get
            Set(value As String)
                m_NumSeguridadSocial = value
            End Set
        End Property

        Public Property TipoRegimen As String
            Get
                Return m_TipoRegimen
            End Get
            Set(value As String)
                m_TipoRegimen = value
            End Set
        End Property

        Public Property CURP As String
            Get
                Return m_CURP
            End Get
            Set(value As String)
                m_CURP = value
            End Set
        End Property

        Public Property NumEmpleado As String
            Get
                Return m_NumEmpleado
            End Get
            Set(value As String)
                m_NumEmpleado = value
            End Set
        End Property

        Public Property RegistroPatronal As String
            Get
                Return m_RegistroPatronal
            End Get
            Set(value As String)
                m_RegistroPatronal = value
            End Set
        End Property

        ''' <summary>
        ''' Total is returned exactly as assigned. It is not recomputed from Subtotal and IVAImporte
        ''' when either one changes.
        ''' </summary>
        Public Property Total As Decimal
            Get
                Return m_Total
            End Get
            Set(value As Decimal)
                m_Total = value
            End Set
        End Property

        ''' <summary>
        ''' This setter takes an Integer, so callers passing a Decimal need a conversion.
        ''' CInt(16.5D) gives 16 and CInt(17.5D) gives 18, because VB rounds half to even.
        ''' </summary>
        Public Property IVAImporte As Integer
            Get
                Return m_IVAImporte
            End Get
            Set(value As Integer)
                m_IVAImporte = value
            End Set
        End Property

        Public Property Subtotal As Decimal
            Get
                Return m_Subtotal
            End Get
            Set(value As Decimal)
                m_Subtotal = value
            End Set
        End Property

        ''' <summary>
        ''' Email and the address properties below pass text through untouched, including Nothing,
        ''' empty strings and surrounding spaces.
        ''' </summary>
        Public Property Email As String
            Get
                Return m_Email
            End Get
            Set(value As String)
                m_Email = value
            End Set
        End Property

        Public Property CodigoPostal As String
            Get
                Return m_CodigoPostal
            End Get
            Set(value As String)
                m_CodigoPostal = value
            End Set
        End Property

        Public Property Pais As String
            Get
                Return m_Pais
            End Get
            Set(value As String)
                m_Pais = value
            End Set
        End Property

        Public Property Estado As String
            Get
                Return m_Estado
            End Get
            Set(value As String)
                m_Estado = value
            End Set
        End Property

        Public Property Municipio As String
            Get
                Return m_Municipio
            End Get
            Set(value As String)
                m_Municipio = value
            End Set
        End Property

        Public Property Referencia As String
            Get
                Return m_Referencia
            End Get
            Set(value As String)
                m_Referencia = value
            End Set
        End Property

        Public Property Localidad As String
            Get
                Return m_Localidad
            End Get
            Set(value As String)
                m_Localidad = value
            End Set
        End Property

        Public Property Colonia As String
            Get
                Return m_Colonia
            End Get
            Set(value As String)
                m_Colonia = value
            End Set
        End Property

        Public Property NoExterior As String
            Get
                Return m_NoExterior
            End Get
            Set(value As String)
                m_NoExterior = value
            End Set
        End Property

        Public Property Calle As String
            Get
                Return m_Calle
            End Get
            Set(value As String)
                m_Calle = value
            End Set
        End Property
        ''' <summary>
        ''' From here on, properties are auto-implemented with compiler-generated backing fields.
        ''' They behave like the expanded ones above: no checks, and language defaults until set.
        ''' Adding logic to one of them means rewriting it in the expanded form.
        ''' </summary>
        Public Property RazonSocial As String
        Public Property RFC As String

        Public Property NoControl As String

        ''' <summary>
        ''' TipodeCambio is an Integer. A value with a fraction that reaches it through CInt is
        ''' rounded half to even, so 17.5 becomes 18 and 18.5 becomes 18.
        ''' </summary>
        Public Property TipodeCambio As Integer

        Public Property Moneda As String

        ''' <summary>
        ''' Sucursal is an Integer, so a text value for it must be numeric to convert. For example,
        ''' "12" converts to 12, while "A1" makes the conversion throw.
        ''' </summary>
        Public Property Sucursal As Integer

        Public Property Serie As String

        ''' <summary>
        ''' IdBitacora and ErrorMessage are plain storage. Nothing in the class sets ErrorMessage or
        ''' clears it when Procesado changes.
        ''' </summary>
        Public Property IdBitacora As Integer
        Public Property ErrorMessage As String
        Public Property NoInterior As String

        'Implementa 3.3

        Public Property MetodoPago As String

        Public Property CondicionesDePago As String

        Public Property FormaPago As String
        Public Property ClaveNomina As String
        Public Property ConceptoPago As String

        ''' <summary>
        ''' Both identifiers start at 0 until assigned, so 0 cannot be told apart from "not
        ''' assigned".
        ''' </summary>
        Public Property ComprobanteId As Integer
        Public Property ComprobanteBookId As Integer
        ''' <summary>
        ''' IsCanceled starts as False, so a record read without this column looks like it was not
        ''' cancelled.
        ''' </summary>
        Public Property IsCanceled As Boolean

        ''' <summary>
        ''' Series_Folios is kept apart from Serie and Folio. Changing either of those leaves this
        ''' value as it was.
        ''' </summary>
        Public Property Series_Folios As String
        Public Property Version As String
        ''' <summary>
        ''' IsInZalrevik, like IsCanceled, defaults to False until set.
        ''' </summary>
        Public Property IsInZalrevik As Boolean

        Public Property CuentaBancaria As String
        Public Property TipoNomina As String

        Public Property EmisorCurp As String
        Public Property RfcPatronOrigen As String

        Public Property OrigenRecurso As String
        ''' <summary>
        ''' MontoRecursoPropio is stored separately from OrigenRecurso. No rule here ties a non-zero
        ''' amount to any particular OrigenRecurso text.
        ''' </summary>
        Public Property MontoRecursoPropio As Decimal
        Public Property Sindicalizado As String
        Public Property ClaveEntFed As String
        Public Property SubRFCLabora As String
        ''' <summary>
        ''' No bounds are applied, so both 100 and 1.0 are accepted. The class does not fix which
        ''' scale the value uses.
        ''' </summary>
        Public Property SubPorcentajeTiempo As Decimal

        ''' <summary>
        ''' The two Accion amounts are independent Decimals, and neither is derived from the other.
        ''' </summary>
        Public Property AccionValorMercado As Decimal
        Public Property AccionPrecioAlOtorgarse As Decimal

        ''' <summary>
        ''' Each Jubilacion amount pairs with a column text that starts with "Jub". None of the five
        ''' is computed from another, so TotalPagado is not the sum of the two Ingreso values unless
        ''' the caller makes it so.
        ''' </summary>
        Public Property JubilacionTotalPagado As Decimal
        Public Property JubilacionTotalPacialidad As Decimal
        Public Property JubilacionMontoDiario As Decimal
        Public Property JubilacionIngresoAcumulable As Decimal
        Public Property JubilacionIngresoNoAcumulable As Decimal

        Public Property SeparacionTotalPagado As Decimal
        ''' <summary>
        ''' The years of service are a whole number, so 10.5 assigned through CInt rounds to 10. The
        ''' four Separacion amounts around it are Decimal.
        ''' </summary>
        Public Property SeparacionNumAniosServicio As Integer
        Public Property SeparacionUltimoSueldoMensOrd As Decimal
        Public Property SeparacionIngresoAcumulable As Decimal
        Public Property SeparacionIngresoNoAcumulable As Decimal

        ''' <summary>
        ''' TipoOtroPago and OtroPagoClave are text, while OtroPagoImporte and
        ''' OtroPagoSubsidioCausado are Decimal amounts that start at 0.
        ''' </summary>
        Public Property TipoOtroPago As String
        Public Property OtroPagoClave As String
        Public Property OtroPagoConcepto As String
        Public Property OtroPagoImporte As Decimal
        Public Property OtroPagoSubsidioCausado As Decimal

        Public Property CompensacionSaldoAFavor As Decimal
        ''' <summary>
        ''' CompensacionAnio is a plain Integer with no range check. The two Compensacion amounts
        ''' beside it are Decimal.
        ''' </summary>
        Public Property CompensacionAnio As Integer
        Public Property CompensacionRemanenteSalFav As Decimal

        ''' <summary>
        ''' These two Decimals are the last properties. Their column texts match their names in both
        ''' name classes.
        ''' </summary>
        Public Property ImporteMonetario As Decimal
        Public Property DeduccionImporte As Decimal

        ''' <summary>
        ''' Unlike the constants above, these are instance properties, so a caller must create a
        ''' FieldNames object first. Because they are Overridable, a derived class can return
        ''' different column text, such as another name for Id, without changing the constants.
        ''' Their literals return the same texts as the constants but are written separately, so
        ''' editing one copy does not change the other.
        ''' </summary>
        Public Class FieldNames

            Public Overridable ReadOnly Property Id As String
                Get
                    ' Matches DataBaseFieldNames.Id. A change to the column name has to be made in
                    ' both places to keep the two lookups in step.
                    Return "NUM_DOC"
                End Get
            End Property

            Public Overridable ReadOnly Property Folio As String
                Get
                    Return "Folio"
                End Get
            End Property

            Public Overridable ReadOnly Property Procesado As String
                Get
                    Return "Procesado"
                End Get
            End Property

            Public Overridable ReadOnly Property IdOperation As String
                Get
                    Return "IdOperation"
                End Get
            End Property

            Public Overridable ReadOnly Property ImportePagadoHorasExtra As String
                Get
                    Return "ImportePagadoHorasExtra"
                End Get
            End Property

            Public Overridable ReadOnly Property HorasExtra As String
                Get
                    Return "HorasExtra"
                End Get
            End Property

            Public Overridable ReadOnly Property TipoHorasExtra As String
                Get
                    Return "TipoHorasExtra"
                End Get
            End Property

            Public Overridable ReadOnly Property DiasHorasExtra As String
                Get
                    Return "DiasHorasExtra"
                End Get
            End Property

            Public Overridable ReadOnly Property DescuentoIncapacidad As String
                Get
                    Return "DescuentoIncapacidad"
                End Get
            End Property

            Public Overridable ReadOnly Property TipoIncapacidad As String
                Get
                    Return "TipoIncapacidad"
                End Get
            End Property

            Public Overridable ReadOnly Property DiasIncapacidad As String
                Get
                    Return "DiasIncapacidad"
                End Get
            End Property

            Public Overridable ReadOnly Property ImporteExento As String
                Get
                    Return "ImporteExento"
                End Get
            End Property

            Public Overridable ReadOnly Property ImporteGravado As String
                Get
                    Return "ImporteGravado"
                End Get
            End Property

            Public Overridable ReadOnly Property Concepto As String
                Get
                    Return "Concepto"
                End Get
            End Property

            Public Overridable ReadOnly Property Clave As String
                Get
                    Return "Clave"
                End Get
            End Property

            Public Overridable ReadOnly Property TipoPercepcion_Deduccion As String
                Get
                    Return "TipoPercepcion_Deduccion"
                End Get
            End Property

            Public Overridable ReadOnly Property TipoMovimiento As String
                Get
                    Return "TipoMovimiento"
                End Get
            End Property

            Public Overridable ReadOnly Property SalarioDiarioIntegrado As String
                Get
                    Return "SalarioDiarioIntegrado"
                End Get
            End Property

            Public Overridable ReadOnly Property RiesgoPuesto As String
                Get
                    Return "RiesgoPuesto"
                End Get
            End Property

            Public Overridable ReadOnly Property SalarioBaseCotApor As String
                Get
                    Return "SalarioBaseCotApor"
                End Get
            End Property

            Public Overridable ReadOnly Property PeriodicidadPago As String
                Get
                    Return "PeriodicidadPago"
                End Get
            End Property

            Public Overridable ReadOnly Property TipoJornada As String
                Get
                    Return "TipoJornada"
                End Get
            End Property

            Public Overridable ReadOnly Property TipoContrato As String
                Get
                    Return "TipoContrato"
                End Get
            End Property

            Public Overridable ReadOnly Property Puesto As String
                Get
                    Return "Puesto"
                End Get
            End Property

            Public Overridable ReadOnly Property Antiguedad As String
                Get
                    Return "Antiguedad"
                End Get
            End Property

            Public Overridable ReadOnly Property FechaInicioRelLaboral As String
                Get
                    Return "FechaInicioRelLaboral"
                End Get
            End Property

            Public Overridable ReadOnly Property Banco As String
                Get
                    Return "Banco"
                End Get
            End Property

            Public Overridable ReadOnly Property CLABE As String
                Get
                    Return "CLABE"
                End Get
            End Property

            Public Overridable ReadOnly Property Departamento As String
                Get
                    Return "Departamento"
                End Get
            End Property

            Public Overridable ReadOnly Property NumDiasPagados As String
                Get
                    Return "NumDiasPagados"
                End Get
            End Property

            Public Overridable ReadOnly Property FechaFinalPago As String
                Get
                    Return "FechaFinalPago"
                End Get
            End Property

            Public Overridable ReadOnly Property FechaInicialPago As String
                Get
                    Return "FechaInicialPago"
                End Get
            End Property

            Public Overridable ReadOnly Property FechaPago As String
                Get
                    Return "FechaPago"
                End Get
            End Property

            Public Overridable ReadOnly Property NumSeguridadSocial As String
                Get
                    Return "NumSeguridadSocial"
                End Get
            End Property

            Public Overridable ReadOnly Property TipoRegimen As String
                Get
                    Return "TipoRegimen"
                End Get
            End Property

            Public Overridable ReadOnly Property CURP As String
                Get
                    Return "CURP"
                End Get
            End Property

            Public Overridable ReadOnly Property NumEmpleado As String
                Get
                    Return "NumEmpleado"
                End Get
            End Property

            Public Overridable ReadOnly Property RegistroPatronal As String
                Get
                    Return "RegistroPatronal"
                End Get
            End Property

            Public Overridable ReadOnly Property Total As String
                Get
                    Return "Total"
                End Get
            End Property

            Public Overridable ReadOnly Property IVAImporte As String
                Get
                    Return "IVAImporte"
                End Get
            End Property

            Public Overridable ReadOnly Property Subtotal As String
                Get
                    Return "Subtotal"
                End Get
            End Property

            Public Overridable ReadOnly Property Email As String
                Get
                    Return "Email"
                End Get
            End Property

            Public Overridable ReadOnly Property CodigoPostal As String
                Get
                    Return "CodigoPostal"
                End Get
            End Property

            Public Overridable ReadOnly Property Pais As String
                Get
                    Return "Pais"
                End Get
            End Property

            Public Overridable ReadOnly Property Estado As String
                Get
                    Return "Estado"
                End Get
            End Property

            Public Overridable ReadOnly Property Municipio As String
                Get
                    Return "Municipio"
                End Get
            End Property

            Public Overridable ReadOnly Property Referencia As String
                Get
                    Return "Referencia"
                End Get
            End Property

            Public Overridable ReadOnly Property Localidad As String
                Get
                    Return "Localidad"
                End Get
            End Property

            Public Overridable ReadOnly Property Colonia As String
                Get
                    Return "Colonia"
                End Get
            End Property

            Public Overridable ReadOnly Property NoExterior As String
                Get
                    Return "NoExterior"
                End Get
            End Property

            Public Overridable ReadOnly Property Calle As String
                Get
                    Return "Calle"
                End Get
            End Property

            ''' <summary>
            ''' RazonSocial and the members after it cover the auto-implemented properties, in a
            ''' different order from the constants. Order has no effect, because each text is looked
            ''' up by member name.
            ''' </summary>
            Public Overridable ReadOnly Property RazonSocial As String
                Get
                    Return "RazonSocial"
                End Get
            End Property

            Public Overridable ReadOnly Property RFC As String
                Get
                    Return "RFC"
                End Get
            End Property

            Public Overridable ReadOnly Property NoControl As String
                Get
                    Return "NoControl"
                End Get
            End Property

            Public Overridable ReadOnly Property TipodeCambio As String
                Get
                    Return "TipodeCambio"
                End Get
            End Property

            Public Overridable ReadOnly Property Moneda As String
                Get
                    Return "Moneda"
                End Get
            End Property

            Public Overridable ReadOnly Property Sucursal As String
                Get
                    Return "Sucursal"
                End Get
            End Property

            Public Overridable ReadOnly Property Serie As String
                Get
                    Return "Serie"
                End Get
            End Property

            Public Overridable ReadOnly Property IdBitacora As String
                Get
                    Return "IdBitacora"
                End Get
            End Property

            Public Overridable ReadOnly Property ErrorMessage As String
                Get
                    Return "ErrorMessage"
                End Get
            End Property

            Public Overridable ReadOnly Property NoInterior As String
                Get
                    Return "NoInterior"
                End Get
            End Property

            Public Overridable ReadOnly Property MetodoPago As String
                Get
                    Return "MetodoPago"
                End Get
            End Property

            Public Overridable ReadOnly Property CondicionesDePago As String
                Get
                    Return "CondicionesDePago"
                End Get
            End Property

            Public Overridable ReadOnly Property FormaPago As String
                Get
                    Return "FormaPago"
                End Get
            End Property

            Public Overridable ReadOnly Property ClaveNomina As String
                Get
                    Return "ClaveNomina"
                End Get
            End Property

            Public Overridable ReadOnly Property ConceptoPago As String
                Get
                    Return "ConceptoPago"
                End Get
            End Property

            Public Overridable ReadOnly Property ComprobanteId As String
                Get
                    Return "ComprobanteId"
                End Get
            End Property

            Public Overridable ReadOnly Property ComprobanteBookId As String
                Get
                    Return "ComprobanteBookId"
                End Get
            End Property

            Public Overridable ReadOnly Property IsCanceled As String
                Get
                    Return "IsCanceled"
                End Get
            End Property

            Public Overridable ReadOnly Property Series_Folios As String
                Get
                    Return "Series_Folios"
                End Get
            End Property

            Public Overridable ReadOnly Property Version As String
                Get
                    Return "Version"
                End Get
            End Property

            ''' <summary>
            ''' This is returned as text although the property it names is a Boolean. Converting
            ''' between the column value and True or False is left to the caller.
            ''' </summary>
            Public Overridable ReadOnly Property IsInZalrevik As String
                Get
                    Return "IsInZalrevik"
                End Get
            End Property

            Public Overridable ReadOnly Property ImporteMonetario As String
                Get
                    Return "ImporteMonetario"
                End Get
            End Property

            Public Overridable ReadOnly Property CuentaBancaria As String
                Get
                    Return "CuentaBancaria"
                End Get
            End Property

            Public Overridable ReadOnly Property TipoNomina As String
                Get
                    Return "TipoNomina"
                End Get
            End Property

            Public Overridable ReadOnly Property EmisorCurp As String
                Get
                    Return "EmisorCurp"
                End Get
            End Property

            Public Overridable ReadOnly Property RfcPatronOrigen As String
                Get
                    Return "RfcPatronOrigen"
                End Get
            End Property

            Public Overridable ReadOnly Property OrigenRecurso As String
                Get
                    Return "OrigenRecurso"
                End Get
            End Property

            Public Overridable ReadOnly Property MontoRecursoPropio As String
                Get
                    Return "MontoRecursoPropio"
                End Get
            End Property

            Public Overridable ReadOnly Property Sindicalizado As String
                Get
                    Return "Sindicalizado"
                End Get
            End Property

            Public Overridable ReadOnly Property ClaveEntFed As String
                Get
                    Return "ClaveEntFed"
                End Get
            End Property

            Public Overridable ReadOnly Property SubRFCLabora As String
                Get
                    Return "SubRFCLabora"
                End Get
            End Property

            Public Overridable ReadOnly Property SubPorcentajeTiempo As String
                Get
                    Return "SubPorcentajeTiempo"
                End Get
            End Property

            Public Overridable ReadOnly Property DeduccionImporte As String
                Get
                    Return "DeduccionImporte"
                End Get
            End Property

            Public Overridable ReadOnly Property TipoOtroPago As String
                Get
                    Return "TipoOtroPago"
                End Get
            End Property

            Public Overridable ReadOnly Property OtroPagoImporte As String
                Get
                    Return "OtroPagoImporte"
                End Get
            End Property

            Public Overridable ReadOnly Property OtroPagoClave As String
                Get
                    Return "OtroPagoClave"
                End Get
            End Property

            Public Overridable ReadOnly Property OtroPagoConcepto As String
                Get
                    Return "OtroPagoConcepto"
                End Get
            End Property

            Public Overridable ReadOnly Property OtroPagoSubsidioCausado As String
                Get
                    Return "OtroPagoSubsidioCausado"
                End Get
            End Property

            Public Overridable ReadOnly Property AccionValorMercado As String
                Get
                    Return "AccionValorMercado"
                End Get
            End Property

            Public Overridable ReadOnly Property AccionPrecioAlOtorgarse As String
                Get
                    Return "AccionPrecioAlOtorgarse"
                End Get
            End Property

            ''' <summary>
            ''' As with the constants, the text uses the short "Jub" prefix, not the full member
            ''' name.
            ''' </summary>
            Public Overridable ReadOnly Property JubilacionTotalPagado As String
                Get
                    Return "JubTotalPagado"
                End Get
            End Property

            ''' <summary>
            ''' The text returned is JubTotalParcialidad, the same as the matching constant, even
            ''' though the member name is spelled differently.
            ''' </summary>
            Public Overridable ReadOnly Property JubilacionTotalPacialidad As String
                Get
                    Return "JubTotalParcialidad"
                End Get
            End Property

            Public Overridable ReadOnly Property JubilacionMontoDiario As String
                Get
                    Return "JubMontoDiario"
                End Get
            End Property

            Public Overridable ReadOnly Property JubilacionIngresoAcumulable As String
                Get
                    Return "JubIngresoAcumulable"
                End Get
            End Property

            Public Overridable ReadOnly Property JubilacionIngresoNoAcumulable As String
                Get
                    Return "JubIngresoNoAcumulable"
                End Get
            End Property

            ''' <summary>
            ''' The Separacion members return texts with the "Sep" prefix, which match the
            ''' DataBaseFieldNames values.
            ''' </summary>
            Public Overridable ReadOnly Property SeparacionTotalPagado As String
                Get
                    Return "SepTotalPagado"
                End Get
            End Property

            Public Overridable ReadOnly Property SeparacionUltimoSueldoMensOrd As String
                Get
                    Return "SepUltimoSueldoMensOrd"
                End Get
            End Property

            ''' <summary>
            ''' This is listed after SeparacionUltimoSueldoMensOrd here but before it among the
            ''' constants. The text itself is the same in both places.
            ''' </summary>
            Public Overridable ReadOnly Property SeparacionNumAniosServicio As String
                Get
                    Return "SepNumAniosServicio"
                End Get
            End Property

            Public Overridable ReadOnly Property SeparacionIngresoAcumulable As String
                Get
                    Return "SepIngresoAcumulable"
                End Get
            End Property

            Public Overridable ReadOnly Property SeparacionIngresoNoAcumulable As String
                Get
                    Return "SepIngresoNoAcumulable"
                End Get
            End Property

            ''' <summary>
            ''' The three Compensacion members return their full names as text. The last of them is
            ''' the final mapping in this class.
            ''' </summary>
            Public Overridable ReadOnly Property CompensacionAnio As String
                Get
                    Return "CompensacionAnio"
                End Get
            End Property

            Public Overridable ReadOnly Property CompensacionSaldoAFavor As String
                Get
                    Return "CompensacionSaldoAFavor"
                End Get
            End Property

            Public Overridable ReadOnly Property CompensacionRemanenteSalFav As String
                Get
                    Return "CompensacionRemanenteSalFav"
                End Get
            End Property
        End Class

    End Class
End Namespace
