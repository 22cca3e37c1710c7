' Describes one fiscal-document record (issuer and receiver RFC, UUID, series and folio, amounts,
' SAT status, payroll and accounting flags) and the text names used for its columns. OrigenDatos
' checks whether an origin label is one of three accepted values. DataBaseFieldName (as constants)
' and FieldNames (as overridable read-only properties) give two parallel sets of column-name
' strings. The outer class's get/set properties hold the values of a single record. Apart from
' Exist there is no logic, and no call order is required: every setter stores its value as given,
' with no validation or recalculation.
Imports System.Xml


Namespace Entity
    ''' <summary>
    ''' The record type. Value-type members start at their .NET defaults (0, False, Date.MinValue)
    ''' and String members start as Nothing, so an unset amount cannot be told apart from a real
    ''' zero.
    ''' </summary>
    Public Class CLS_gMaestraInfo
        ''' <summary>
        ''' Holds the three accepted origin labels, which are plain Spanish text rather than codes.
        ''' Exist is the only way the code here checks a label against them.
        ''' </summary>
        Public Class OrigenDatos
            Public Const Facturak = "Clientes" 'Es un documento Facturak.
            Public Const ValidaNET = "Proveedores" 'Comprobante que recibimos y validamos.
            Public Const ReciboNET = "Recibos de Nómina" 'Documento de recibos de nómina.

            ''' <summary>
            ''' Returns True only when Origen matches one of the three constants, ignoring case.
            ''' Both sides go through the same ToUpper, so "clientes" becomes "CLIENTES" and matches
            ''' Facturak. "Recibos de Nomina" without the accent becomes "NOMINA", which differs
            ''' from "NÓMINA" and returns False, so accents must match exactly.
            ''' </summary>
            Public Shared Function Exist(ByVal Origen As String) As Boolean
                ' Calling ToUpper on Nothing raises NullReferenceException, so callers must pass a
                ' non-null string. ToUpper follows the current culture, and it is applied to both
                ' the input and the constants.
                Select Case Origen.ToUpper
                    Case OrigenDatos.Facturak.ToUpper
                        Return True
                    Case OrigenDatos.ReciboNET.ToUpper
                        Return True
                    Case OrigenDatos.ValidaNET.ToUpper
                        Return True

                    ' Any other text, including an empty string or one with extra spaces, falls
                    ' through to here, because no trimming is done.
                    Case Else : Return False
                End Select
            End Function
        End Class
        ''' <summary>
        ''' No explicit values are given, so the members are numbered 0, 1 and 2 in declared order.
        ''' Reordering or inserting members changes the numbers anywhere they have been stored or
        ''' compared as integers. ToString returns the member names as written.
        ''' </summary>
        Enum FuncionesFenreVik
            UFN_GENERAR_REPORTE_PROVEEDOR
            UFN_GENERAR_REPORTE_ACREEDOR
            UFN_GENERAR_REPORTE
        End Enum
        ''' <summary>
        ''' Numbered implicitly 0 = PROVEEDOR, 1 = ACREEDOR, 2 = CLIENTE. These values are
        ''' independent of the String TipoComprobante property below, which holds free text.
        ''' </summary>
        Enum TipoComprobanteFenreVik
            PROVEEDOR
            ACREEDOR
            CLIENTE
        End Enum

        ''' <summary>
        ''' Also numbered implicitly from 0 in declared order. ToString yields the member name
        ''' exactly as written.
        ''' </summary>
        Enum PaquetesFenreVik
            FACTELECI_AUDITANET_CFDI
            PRVD_AUDITANET_CFDI
        End Enum

        ''' <summary>
        ''' Column names as Const strings. Const values are copied into calling code when it is
        ''' compiled, so changing one here reaches other assemblies only after those assemblies are
        ''' rebuilt. The same strings appear again as FieldNames properties, and neither class reads
        ''' the other, so an edit must be made in both.
        ''' </summary>
        Public Class DataBaseFieldName
            ''' <summary>
            ''' The member name differs from its text. Id maps to "Num_Doc", not "Id".
            ''' </summary>
            Public Const Id = "Num_Doc"
            Public Const IdPDF = "IdPDF"
            Public Const AgrupacionId = "AgrupacionId"
            ''' <summary>
            ''' The text avoids the ñ ("Anio"), although the member name uses it.
            ''' </summary>
            Public Const Año = "Anio"
            Public Const Mes = "Mes"
            Public Const Cancelado = "Cancelado"
            Public Const FechaTimbrado = "FechaTimbrado"
            Public Const FechaFacturacion = "FechaFacturacion"
            Public Const Origen = "Origen"
            Public Const uuid = "UUID"
            Public Const Serie = "Serie"
            Public Const Folio = "Folio"
            Public Const RFCEmisor = "RFCEmisor"
            Public Const RFCReceptor = "RFCReceptor"
            Public Const RazonSocialEmisor = "RazonSocialEmisor"
            Public Const RazonSocialReceptor = "RazonSocialReceptor"
            Public Const Subtotal = "Subtotal"
            Public Const Iva = "Iva"
            Public Const Total = "Total"
            Public Const XML = "Xml"
            Public Const TipoComprobante = "TipoComprobante"
            Public Const Moneda = "Moneda"
            ''' <summary>
            ''' The member name and its text differ: TipoDeCambio maps to "TipoCambio".
            ''' </summary>
            Public Const TipoDeCambio = "TipoCambio"
            Public Const Informacion = "Informacion"
            Public Const IsValid = "IsValid"
            Public Const ClaveNomina = "ClaveNomina"
            Public Const TipoNomina = "TipoNomina"
            Public Const PeriodicidadPago = "PeriodicidadPago"
            Public Const FechaPago = "FechaPago"
            Public Const PolizaGenerada = "PolizaGenerada"
            Public Const FechaGeneracionPoliza = "FechaGeneracionPoliza"
            Public Const CanceladoContabilizado = "CanceladoContabilizado"
            Public Const AcuseCancelado = "AcuseCancelado"
            Public Const Descuento = "Descuento"
            Public Const ISHPorcentaje = "ISHPorcentaje"
            Public Const ISHImporte = "ISHImporte"
            Public Const Sucursal = "Sucursal"
            ''' <summary>
            ''' Only one "Version" column is named here. The record class has both Version and
            ''' VersionCFDI, and FieldNames maps both of them to this same text.
            ''' </summary>
            Public Const Version = "Version"
            Public Const FormaDePago = "FormaDePago"
            Public Const MetodoDePago = "MetodoDePago"
            Public Const EstatusSAT = "EstatusSAT"
            Public Const FechaIniSAT = "FechaIniSAT"
            ''' <summary>
            ''' FechaUltSAT maps to "FechaActualizacionSAT", not to a string matching its own name.
            ''' </summary>
            Public Const FechaUltSAT = "FechaActualizacionSAT"
            ''' <summary>
            ''' Addenda has a constant here but no property in FieldNames, so code that reads names
            ''' only through FieldNames cannot reach this column.
            ''' </summary>
            Public Const Addenda = "Addenda"
            Public Const MontoPago = "MontoPago"
            Public Const FechaCancelacion = "FechaCancelacion"
            Public Const FechaCambioEstatus = "FechaCambioEstatus"
            Public Const LugarExpedicion = "LugarExpedicion"
            Public Const DeduccionImporteSAT = "DeduccionImporteSAT"
            ''' <summary>
            ''' Only Observaciones1 to 5 are named. The record also has Observaciones6 to 10 and
            ''' ExtraNumerico1 to 10, which have no name in either name class.
            ''' </summary>
            Public Const Observaciones1 = "Observaciones1"
            Public Const Observaciones2 = "Observaciones2"
            Public Const Observaciones3 = "Observaciones3"
            Public Const Observaciones4 = "Observaciones4"
            Public Const Observaciones5 = "Observaciones5"
        End Class
        ''' <summary>
        ''' The same column names as DataBaseFieldName, but exposed as Overridable read-only
        ''' properties, so a derived class can return different text for any column. It must be
        ''' instantiated to be used. Callers that read names through an instance get any override,
        ''' while callers that use the constants do not.
        ''' </summary>
        Public Class FieldNames
            Private m_EstatusSAT As String
            Private m_FechaIniSAT As String
            Private m_FechaUltSAT As String
            Private m_FechaPago As Date
            Private m_informacion As String
            Private m_RazonSocialReceptor As String
            Private m_TipoDeCambio As Double
            Private m_CanceladoContabilizado As Boolean
            Private m_LugarExpedicion As String
            Private m_Observaciones1 As String
            Private m_Observaciones2 As String
            Private m_Observaciones3 As String
            Private m_Observaciones4 As String
            Private m_Observaciones5 As String

            ''' <summary>
            ''' Like the constant Id, ID returns "Num_Doc". This is the name of the column, not the
            ''' record's numeric ID value.
            ''' </summary>
            Public Overridable ReadOnly Property ID As String
                Get
                    Return "Num_Doc"
                End Get
            End Property
            Public Overridable ReadOnly Property EstatusSAT As String
                Get
                    Return "EstatusSAT"
                End Get
            End Property
            Public Overridable ReadOnly Property FechaIniSAT As String
                Get
                    Return "FechaIniSAT"
                End Get
            End Property
            Public Overridable ReadOnly Property FechaUltSAT As String
                Get
                    Return "FechaActualizacionSAT"
                End Get
            End Property
            Public Overridable ReadOnly Property FechaPago As String
                Get
                    Return "FechaPago"
                End Get
            End Property
            Public Overridable ReadOnly Property FechaFacturacion As String
                Get
                    Return "FechaFacturacion"
                End Get
            End Property
            Public Overridable ReadOnly Property PeriodicidadPago As String
                Get
                    Return "PeriodicidadPago"
                End Get
            End Property
            Public Overridable ReadOnly Property TipoNomina As String
                Get
                    Return "TipoNomina"
                End Get
            End Property
            Public Overridable ReadOnly Property IsValid As String
                Get
                    Return "IsValid"
                End Get
            End Property
            Public Overridable ReadOnly Property Cancelado As String
                Get
                    Return "Cancelado"
                End Get
            End Property
            Public Overridable ReadOnly Property AcuseCancelado As String
                Get
                    Return "AcuseCancelado"
                End Get
            End Property
            Public Overridable ReadOnly Property Moneda As String
                Get
                    Return "Moneda"
                End Get
            End Property
            Public Overridable ReadOnly Property Informacion As String
                Get
                    Return "Informacion"
                End Get
            End Property
            ''' <summary>
            ''' Returns "Anio", matching DataBaseFieldName.Año.
            ''' </summary>
            Public Overridable ReadOnly Property Año As String
                Get
                    Return "Anio"
                End Get
            End Property
            Public Overridable ReadOnly Property Mes As String
                Get
                    Return "Mes"
                End Get
            End Property
            Public Overridable ReadOnly Property AgrupacionId As String
                Get
                    Return "AgrupacionId"
                End Get
            End Property
            Public Overridable ReadOnly Property TipoComprobante As String
                Get
                    Return "TipoComprobante"
                End Get
            End Property
            Public Overridable ReadOnly Property FechaTimbrado As String
                Get
                    Return "FechaTimbrado"
                End Get
            End Property
            Public Overridable ReadOnly Property Origen As String
                Get
                    Return "Origen"
                End Get
            End Property
            Public Overridable ReadOnly Property uuid As String
                Get
                    Return "UUID"
                End Get
            End Property
            Public Overridable ReadOnly Property Serie As String
                Get
                    Return "Serie"
                End Get
            End Property
            Public Overridable ReadOnly Property Folio As String
                Get
                    Return "Folio"
                End Get
            End Property
            Public Overridable ReadOnly Property RFCEmisor As String
                Get
                    Return "RFCEmisor"
                End Get
            End Property
            Public Overridable ReadOnly Property RFCReceptor As String
                Get
                    Return "RFCReceptor"
                End Get
            End Property
            Public Overridable ReadOnly Property RazonSocialEmisor As String
                Get
                    Return "RazonSocialEmisor"
                End Get
            End Property
            Public Overridable ReadOnly Property RazonSocialReceptor As String
                Get
                    Return "RazonSocialReceptor"
                End Get
            End Property
            Public Overridable ReadOnly Property Subtotal As String
                Get
                    Return "Subtotal"
                End Get
            End Property
            Public Overridable ReadOnly Property Descuento As String
                Get
                    Return "Descuento"
                End Get
            End Property
            Public Overridable ReadOnly Property Iva As String
                Get
                    Return "Iva"
                End Get
            End Property
            Public Overridable ReadOnly Property Total As String
                Get
                    Return "Total"
                End Get
            End Property
            Public Overridable ReadOnly Property XML As String
                Get
                    Return "Xml"
                End Get
            End Property
            Public Overridable ReadOnly Property IdPDF As String
                Get
                    Return "IdPDF"
                End Get
            End Property
            ''' <summary>
            ''' Returns "TipoCambio", matching the constant rather than the property name.
            ''' </summary>
            Public Overridable ReadOnly Property TipoDeCambio As String
                Get
                    Return "TipoCambio"
                End Get
            End Property
            Public Overridable ReadOnly Property ClaveNomina As String
                Get
                    Return "ClaveNomina"
                End Get
            End Property
            Public Overridable ReadOnly Property PolizaGenerada As String
                Get
                    Return "PolizaGenerada"
                End Get
            End Property
            Public Overridable ReadOnly Property FechaGeneracionPoliza As String
                Get
                    Return "FechaGeneracionPoliza"
                End Get
            End Property
            Public Overridable ReadOnly Property CanceladoContabilizado As String
                Get
                    Return "CanceladoContabilizado"
                End Get
            End Property
            Public Overridable ReadOnly Property ISHPorcentaje As String
                Get
                    Return "ISHPorcentaje"
                End Get
            End Property
            Public Overridable ReadOnly Property ISHImporte As String
                Get
                    Return "ISHImporte"
                End Get
            End Property
            Public Overridable ReadOnly Property Sucursal As String
                Get
                    Return "Sucursal"
                End Get
            End Property
            ''' <summary>
            ''' VersionCFDI and Version below both return "Version". Code that builds a column list
            ''' from both properties will therefore get the same name twice.
            ''' </summary>
            Public Overridable ReadOnly Property VersionCFDI As String
                Get
                    Return "Version"
                End Get
            End Property
            Public Overridable ReadOnly Property Version As String
                Get
                    Return "Version"
                End Get
            End Property
            Public Overridable ReadOnly Property FormaDePago As String
                Get
                    Return "FormaDePago"
                End Get
            End Property
            ''' <summary>
            ''' FormaDePago and MetodoDePago are separate columns with distinct names, even though
            ''' both describe payment.
            ''' </summary>
            Public Overridable ReadOnly Property MetodoDePago As String
                Get
                    Return "MetodoDePago"
                End Get
            End Property
            Public Overridable ReadOnly Property MontoPago As String
                Get
                    Return "MontoPago"
                End Get
            End Property
            Public Overridable ReadOnly Property FechaCancelacion As String
                Get
                    Return "FechaCancelacion"
                End Get
            End Property
            Public Overridable ReadOnly Property FechaCambioEstatus As String
                Get
                    Return "FechaCambioEstatus"
                End Get
            End Property
            Public Overridable ReadOnly Property LugarExpedicion As String
                Get
                    Return "LugarExpedicion"
                End Get
            End Property
            Public Overridable ReadOnly Property DeduccionImporteSAT As String
                Get
                    Return "DeduccionImporteSAT"
                End Get
            End Property
            ''' <summary>
            ''' The last column-name property is Observaciones5. There are no FieldNames entries for
            ''' the extra observation and numeric fields of the record.
            ''' </summary>
            Public Overridable ReadOnly Property Observaciones1 As String
                Get
                    Return "Observaciones1"
                End Get
            End Property
            Public Overridable ReadOnly Property Observaciones2 As String
                Get
                    Return "Observaciones2"
                End Get
            End Property
            Public Overridable ReadOnly Property Observaciones3 As String
                Get
                    Return "Observaciones3"
                End Get
            End Property
            Public Overridable ReadOnly Property Observaciones4 As String
                Get
                    Return "Observaciones4"
                End Get
            End Property
            Public Overridable ReadOnly Property Observaciones5 As String
                Get
                    Return "Observaciones5"
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Backing fields for the explicit properties below. Each property reads or writes only its
        ''' own field, so no field is derived from another.
        ''' </summary>
        Private m_ID As Integer
        Private m_FechaPago As Date
        Private m_FechaFacturacion As Date
        Private m_PeriodicidadPago As String
        Private m_TipoNomina As String
        Private m_IsValid As Boolean
        Private m_Cancelado As Boolean
        Private m_AcuseCancelado As String
        Private m_Moneda As String
        Private m_informacion As String
        ''' <summary>
        ''' Año is an Integer while Mes is a String, so the month is kept as whatever text the
        ''' caller supplies, with no numeric range check.
        ''' </summary>
        Private m_Año As Integer
        Private m_Mes As String
        ''' <summary>
        ''' AgrupacionId defaults to 0, which is indistinguishable from an explicit 0.
        ''' </summary>
        Private m_AgrupacionId As Integer
        Private m_TipoComprobante As String
        Private m_FechaTimbrado As Date
        Private m_Origen As String
        Private m_uuid As String
        Private m_Serie As String
        Private m_Folio As String
        Private m_RFCEmisor As String
        Private m_RFCReceptor As String
        Private m_RazonSocialEmisor As String
        Private m_RazonSocialReceptor As String
        ''' <summary>
        ''' Subtotal, Descuento, Iva and Total are independent Doubles. For example, setting
        ''' Subtotal = 100 and Iva = 16 on a new instance leaves Total at 0 until it is set. Double
        ''' arithmetic on these values can leave binary rounding remainders.
        ''' </summary>
        Private m_Subtotal As Double
        Private m_Descuento As Double
        Private m_Iva As Double
        Private m_Total As Double
        Private m_XML As String
        Private m_IdPDF As Integer
        Private m_TipoDeCambio As Double
        Private m_ClaveNomina As String
        ''' <summary>
        ''' Auto-implemented properties with hidden compiler backing fields. PolizaGenerada starts
        ''' False and FechaGeneracionPoliza starts at Date.MinValue until assigned.
        ''' </summary>
        Public Property PolizaGenerada As Boolean
        Public Property FechaGeneracionPoliza As Date
        Private m_CanceladoContabilizado As Boolean
        Private m_ISHPorcentaje As Double
        Private m_ISHImporte As Double
        ''' <summary>
        ''' Sucursal is an Integer here, while its column name in both name classes is the text
        ''' "Sucursal".
        ''' </summary>
        Public Property Sucursal As Integer
        ''' <summary>
        ''' A private auto-property used as storage for VersionCFDI. Version below has its own
        ''' private store, so setting one never changes the other.
        ''' </summary>
        Private Property m_VersionCFDI As String
        Public Property VersionCFDI As String
            Get
                Return m_VersionCFDI
            End Get
            Set(value As String)
                m_VersionCFDI = value
            End Set
        End Property
        ''' <summary>
        ''' Separate store for Version, independent of m_VersionCFDI even though both map to one
        ''' column name.
        ''' </summary>
        Private Property m_Version As String
        Public Property Version As String
            Get
                Return m_Version
            End Get
            Set(value As String)
                m_Version = value
            End Set
        End Property
        ''' <summary>
        ''' The payment form and method are kept as free text and are not compared against any list
        ''' in this code.
        ''' </summary>
        Private Property m_FormaDePago As String
        Public Property FormaDePago As String
            Get
                Return m_FormaDePago
            End Get
            Set(value As String)
                m_FormaDePago = value
            End Set
        End Property
        Private Property m_MetodoDePago As String
        Public Property MetodoDePago As String
            Get
                Return m_MetodoDePago
            End Get
            Set(value As String)
                m_MetodoDePago = value
            End Set
        End Property
        ''' <summary>
        ''' The SAT status and its two dates are Strings here, not Dates, so no date parsing or
        ''' format check happens when they are set.
        ''' </summary>
        Private m_EstatusSAT As String
        Private m_FechaIniSAT As String
        Private m_FechaUltSAT As String
        ''' <summary>
        ''' Addenda is a Boolean flag on the record, although its column name sits only in
        ''' DataBaseFieldName.
        ''' </summary>
        Private m_Addenda As Boolean
        ''' <summary>
        ''' MontoPago is a Decimal while the other amounts are Double. Mixing them in one expression
        ''' needs an explicit conversion under Option Strict.
        ''' </summary>
        Private m_MontoPago As Decimal
        Private m_FechaCancelacion As Date
        Private m_FechaCambioEstatus As Date
        ''' <summary>
        ''' LugarExpedicion is an auto-property. The private m_LugarExpedicion field in FieldNames
        ''' has no connection to it.
        ''' </summary>
        Public Property LugarExpedicion As String
        ''' <summary>
        ''' Backs SeConvirtioMXN. Neither name class holds a column name for it.
        ''' </summary>
        Private m_SeConvirtioMXN As Boolean
        ''' <summary>
        ''' DeduccionImporteSAT is a Double auto-property, mapped by name in both name classes.
        ''' </summary>
        Public Property DeduccionImporteSAT As Double
        Public Property Observaciones1 As String
        Public Property Observaciones2 As String
        Public Property Observaciones3 As String
        Public Property Observaciones4 As String
        Public Property Observaciones5 As String
        ''' <summary>
        ''' Observaciones6 to 10 exist only on the record. Neither name class returns a column name
        ''' for them.
        ''' </summary>
        Public Property Observaciones6 As String
        Public Property Observaciones7 As String
        Public Property Observaciones8 As String
        Public Property Observaciones9 As String
        Public Property Observaciones10 As String
        ''' <summary>
        ''' Despite their names, the ExtraNumerico properties are typed String. Values are kept as
        ''' text, and any numeric conversion is left to the caller.
        ''' </summary>
        Public Property ExtraNumerico1 As String
        Public Property ExtraNumerico2 As String
        Public Property ExtraNumerico3 As String
        Public Property ExtraNumerico4 As String
        Public Property ExtraNumerico5 As String
        Public Property ExtraNumerico6 As String
        Public Property ExtraNumerico7 As String
        Public Property ExtraNumerico8 As String
        Public Property ExtraNumerico9 As String
        Public Property ExtraNumerico10 As String
        ''' <summary>
        ''' The record's numeric identifier. Its column name comes from FieldNames.ID or
        ''' DataBaseFieldName.Id, both "Num_Doc".
        ''' </summary>
        Public Property ID As Integer
            Get
                Return m_ID
            End Get
            Set(ByVal value As Integer)
                m_ID = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to Date.MinValue (1/1/0001) until set, which is the value a record without a
        ''' payment date carries.
        ''' </summary>
        Public Property FechaPago As Date
            Get
                Return m_FechaPago
            End Get
            Set(ByVal value As Date)
                m_FechaPago = value
            End Set
        End Property
        ''' <summary>
        ''' Also defaults to Date.MinValue, so date comparisons on an unset record treat it as
        ''' earlier than any real date.
        ''' </summary>
        Public Property FechaFacturacion As Date
            Get
                Return m_FechaFacturacion
            End Get
            Set(ByVal value As Date)
                m_FechaFacturacion = value
            End Set
        End Property
        Public Property PeriodicidadPago As String
            Get
                Return m_PeriodicidadPago
            End Get
            Set(ByVal value As String)
                m_PeriodicidadPago = value
            End Set
        End Property
        Public Property TipoNomina As String
            Get
                Return m_TipoNomina
            End Get
            Set(ByVal value As String)
                m_TipoNomina = value
            End Set
        End Property
        ''' <summary>
        ''' Starts False, so a new record reads as not valid until a caller sets it.
        ''' </summary>
        Public Property IsValid As Boolean
            Get
                Return m_IsValid
            End Get
            Set(ByVal value As Boolean)
                m_IsValid = value
            End Set
        End Property
        ''' <summary>
        ''' Cancelado is independent of CanceladoContabilizado, AcuseCancelado and FechaCancelacion.
        ''' Setting one does not update the others.
        ''' </summary>
        Public Property Cancelado As Boolean
            Get
                Return m_Cancelado
            End Get
            Set(ByVal value As Boolean)
                m_Cancelado = value
            End Set
        End Property
        Public Property AcuseCancelado As String
            Get
                Return m_AcuseCancelado
            End Get
            Set(ByVal value As String)
                m_AcuseCancelado = value
            End Set
        End Property
        ''' <summary>
        ''' Moneda is free text. No property here converts amounts when it changes.
        ''' </summary>
        Public Property Moneda As String
            Get
                Return m_Moneda
            End Get
            Set(ByVal value As String)
                m_Moneda = value
            End Set
        End Property
        Public Property Informacion As String
            Get
                Return m_informacion
            End Get
            Set(ByVal value As String)
                m_informacion = value
            End Set
        End Property
        Public Property Año As Integer
            Get
                Return m_Año
            End Get
            Set(ByVal value As Integer)
                m_Año = value
            End Set
        End Property
        Public Property Mes As String
            Get
                Return m_Mes
            End Get
            Set(ByVal value As String)
                m_Mes = value
            End Set
        End Property
        Public Property AgrupacionId As Integer
            Get
                Return m_AgrupacionId
            End Get
            Set(ByVal value As Integer)
                m_AgrupacionId = value
            End Set
        End Property
        ''' <summary>
        ''' A String, so it does not take TipoComprobanteFenreVik values directly. Any mapping
        ''' between the two is left to the caller.
        ''' </summary>
        Public Property TipoComprobante As String
            Get
                Return m_TipoComprobante
            End Get
            Set(ByVal value As String)
                m_TipoComprobante = value
            End Set
        End Property
        Public Property FechaTimbrado As Date
            Get
                Return m_FechaTimbrado
            End Get
            Set(ByVal value As Date)
                m_FechaTimbrado = value
            End Set
        End Property
        ''' <summary>
        ''' Holds the origin label. Nothing in the setter calls OrigenDatos.Exist, so any string,
        ''' including Nothing, is accepted.
        ''' </summary>
        Public Property Origen As String
            Get
                Return m_Origen
            End Get
            Set(ByVal value As String)
                m_Origen = value
            End Set
        End Property
        ''' <summary>
        ''' The UUID is kept as text with no format check in this class.
        ''' </summary>
        Public Property uuid As String
            Get
                Return m_uuid
            End Get
            Set(ByVal value As String)
                m_uuid = value
            End Set
        End Property
        Public Property Serie As String
            Get
                Return m_Serie
            End Get
            Set(ByVal value As String)
                m_Serie = value
            End Set
        End Property
        Public Property Folio As String
            Get
                Return m_Folio
            End Get
            Set(ByVal value As String)
                m_Folio = value
            End Set
        End Property
        Public Property RFCEmisor As String
            Get
                Return m_RFCEmisor
            End Get
            Set(ByVal value As String)
                m_RFCEmisor = value
            End Set
        End Property
        Public Property RFCReceptor As String
            Get
                Return m_RFCReceptor
            End Get
            Set(ByVal value As String)
                m_RFCReceptor = value
            End Set
        End Property
        Public Property RazonSocialEmisor As String
            Get
                Return m_RazonSocialEmisor
            End Get
            Set(ByVal value As String)
                m_RazonSocialEmisor = value
            End Set
        End Property
        Public Property RazonSocialReceptor As String
            Get
                Return m_RazonSocialReceptor
            End Get
            Set(ByVal value As String)
                m_RazonSocialReceptor = value
            End Set
        End Property
        Public Property Subtotal As Double
            Get
                Return m_Subtotal
            End Get
            Set(ByVal value As Double)
                m_Subtotal = value
            End Set
        End Property
        Public Property Descuento As Double
            Get
                Return m_Descuento
            End Get
            Set(ByVal value As Double)
                m_Descuento = value
            End Set
        End Property
        Public Property Iva As Double
            Get
                Return m_Iva
            End Get
            Set(ByVal value As Double)
                m_Iva = value
            End Set
        End Property
        Public Property Total As Double
            Get
                Return m_Total
            End Get
            Set(ByVal value As Double)
                m_Total = value
            End Set
        End Property
        Public Property XML As String
            Get
                Return m_XML
            End Get
            Set(ByVal value As String)
                m_XML = value
            End Set
        End Property
        ''' <summary>
        ''' The Set accessor is declared before Get. The order has no effect in Visual Basic.
        ''' </summary>
        Public Property IdPDF As Integer
            Set(ByVal value As Integer)
                m_IdPDF = value
            End Set
            Get
                Return m_IdPDF
            End Get
        End Property
        ''' <summary>
        ''' Defaults to 0, so multiplying an amount by an unset exchange rate gives 0 rather than
        ''' the original amount.
        ''' </summary>
        Public Property TipoDeCambio As Double
            Get
                Return m_TipoDeCambio
            End Get
            Set(ByVal value As Double)
                m_TipoDeCambio = value
            End Set
        End Property
        Public Property ClaveNomina As String
            Get
                Return m_ClaveNomina
            End Get
            Set(ByVal value As String)
                m_ClaveNomina = value
            End Set
        End Property
        ''' <summary>
        ''' A separate flag from Cancelado. A record can be cancelled while this stays False.
        ''' </summary>
        Public Property CanceladoContabilizado As Boolean
            Get
                Return m_CanceladoContabilizado
            End Get
            Set(ByVal value As Boolean)
                m_CanceladoContabilizado = value
            End Set
        End Property
        ''' <summary>
        ''' ISHPorcentaje and ISHImporte are stored separately, and the amount is not computed from
        ''' the percentage here.
        ''' </summary>
        Public Property ISHPorcentaje As Double
            Get
                Return m_ISHPorcentaje
            End Get
            Set(ByVal value As Double)
                m_ISHPorcentaje = value
            End Set
        End Property
        Public Property ISHImporte As Double
            Get
                Return m_ISHImporte
            End Get
            Set(ByVal value As Double)
                m_ISHImporte = value
            End Set
        End Property
        Public Property EstatusSAT As String
            Get
                Return m_EstatusSAT
            End Get
            Set(ByVal value As String)
                m_EstatusSAT = value
            End Set
        End Property
        ''' <summary>
        ''' Stored as text, like FechaUltSAT, so a comparison between the two is string ordering,
        ''' not date ordering.
        ''' </summary>
        Public Property FechaIniSAT As String
            Get
                Return m_FechaIniSAT
            End Get
            Set(ByVal value As String)
                m_FechaIniSAT = value
            End Set
        End Property
        Public Property FechaUltSAT As String
            Get
                Return m_FechaUltSAT
            End Get
            Set(ByVal value As String)
                m_FechaUltSAT = value
            End Set
        End Property
        Public Property Addenda As Boolean
            Get
                Return m_Addenda
            End Get
            Set(ByVal value As Boolean)
                m_Addenda = value
            End Set
        End Property
        Public Property MontoPago As Decimal
            Get
                Return m_MontoPago
            End Get
            Set(ByVal value As Decimal)
                m_MontoPago = value
            End Set
        End Property
        ''' <summary>
        ''' Defaults to Date.MinValue, so a record that was never cancelled still has a date value
        ''' rather than Nothing.
        ''' </summary>
        Public Property FechaCancelacion As Date
            Get
                Return m_FechaCancelacion
            End Get
            Set(ByVal value As Date)
                m_FechaCancelacion = value
            End Set
        End Property
        ''' <summary>
        ''' Like the other Date fields, this holds Date.MinValue until assigned.
        ''' </summary>
        Public Property FechaCambioEstatus As Date
            Get
                Return m_FechaCambioEstatus
            End Get
            Set(ByVal value As Date)
                m_FechaCambioEstatus = value
            End Set
        End Property
        ''' <summary>
        ''' Only stores a flag. Setting it changes neither Moneda, TipoDeCambio nor any amount in
        ''' this class.
        ''' </summary>
        Public Property SeConvirtioMXN As Boolean
            Get
                Return m_SeConvirtioMXN
            End Get
            Set(value As Boolean)
                m_SeConvirtioMXN = value
            End Set
        End Property

    End Class

End Namespace
