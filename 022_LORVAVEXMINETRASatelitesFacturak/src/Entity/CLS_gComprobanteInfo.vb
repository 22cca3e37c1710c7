' Carries the full header of one document: identifiers, issue and stamping dates, related-document
' data, issuer and receiver details, payment terms, four Double amounts, two seal strings and a
' list of detail rows. The constructor runs no code, so strings start as Nothing, Dates as
' Date.MinValue, Doubles as 0 and the detail list as Nothing. Every public property stores and
' returns its value with no check or conversion. DataBaseFieldName gives the column name of each
' scalar property as a constant, FieldNames gives the same text as overridable properties, and
' both must change together; Detalle has no column entry in either.
Namespace Entity

    Public Class CLS_gComprobanteInfo

        ''' <summary>
        ''' Record key. Both name classes map it to "Num_Doc".
        ''' </summary>
        Private m_Id As Integer
        ''' <summary>
        ''' A second integer key kept apart from Id, with its own column "IdgMaestra". It starts at
        ''' 0, so an unset value cannot be told apart from a real 0.
        ''' </summary>
        Private m_IdgMaestra As Integer
        Private m_Serie As String
        Private m_Folio As String
        ''' <summary>
        ''' Plain text with no format or case check here, so "ABC" and "abc" are kept as different
        ''' values.
        ''' </summary>
        Private m_UUID As String
        Private m_NoCertificadoSAT As String
        ''' <summary>
        ''' Date is a value type, so a date that is never set holds Date.MinValue (midnight, 1
        ''' January of year 1) rather than Nothing. Code that needs to detect a missing date must
        ''' compare against that value.
        ''' </summary>
        Private m_InvoiceDate As Date
        Private m_FechaTimbrado As Date
        Private m_Confirmacion As String
        ''' <summary>
        ''' Each of these two fields holds a single value, a relation type and one UUID. The type's
        ''' column is named "TipoRelacion" rather than after the property.
        ''' </summary>
        Private m_CfdiRelacionadoTipoRelacion As String
        Private m_CfdiRelacionadoUUID As String

        'Datos del emisor:
        Private m_EmisorRFC As String
        ''' <summary>
        ''' The issuer's address parts are separate strings. Nothing here joins or formats them into
        ''' one address line.
        ''' </summary>
        Private m_EmisorRazonSocial As String
        Private m_EmisorCalle As String
        Private m_EmisorNoExterior As String
        Private m_EmisorColonia As String
        Private m_EmisorCodigoPostal As String
        Private m_EmisorMunicipio As String
        Private m_EmisorEstado As String
        Private m_EmisorPais As String

        'Datos del receptor:
        Private m_ReceptorRFC As String
        ''' <summary>
        ''' The receiver fields mirror the issuer fields one for one. Tax residence, NumRegIdTrib
        ''' and UsoCFDI are extra fields that the issuer block does not have.
        ''' </summary>
        Private m_ReceptorRazonSocial As String
        Private m_ReceptorCalle As String
        Private m_ReceptorNoExterior As String
        Private m_ReceptorColonia As String
        Private m_ReceptorCodigoPostal As String
        Private m_ReceptorMunicipio As String
        Private m_ReceptorEstado As String
        Private m_ReceptorPais As String
        Private m_ReceptorResidenciafiscal As String
        ''' <summary>
        ''' A private auto-implemented property rather than a field, so VB supplies a hidden backing
        ''' store for it. The public property below only forwards to it, so reads and writes behave
        ''' like those of the m_ fields.
        ''' </summary>
        Private Property m_ReceptorNumRegIdTrib As String
        ''' <summary>
        ''' The public name is spelled ReceptorNumregidtrib, while the private property and the
        ''' column use ReceptorNumRegIdTrib. VB identifiers ignore case, so the mixed spelling
        ''' compiles, but any code that matches names as strings must use the exact text.
        ''' </summary>
        Public Property ReceptorNumregidtrib As String
            Get
                Return m_ReceptorNumRegIdTrib
            End Get
            Set(ByVal Value As String)
                m_ReceptorNumRegIdTrib = Value
            End Set
        End Property
        ''' <summary>
        ''' Same pattern as above: a private auto-property backing the public ReceptorUsoCFDI, which
        ''' adds no logic of its own.
        ''' </summary>
        Private Property m_ReceptorUsoCFDI As String
        Public Property ReceptorUsoCFDI As String
            Get
                Return m_ReceptorUsoCFDI
            End Get
            Set(value As String)
                m_ReceptorUsoCFDI = value
            End Set
        End Property
        Private m_CondicionesDePago As String
        Private m_FormaDePago As String
        ''' <summary>
        ''' Amount-in-words text that is independent of Total. Setting Total does not update it, so
        ''' the two can disagree unless the caller sets both.
        ''' </summary>
        Private m_CantidadConLetra As String
        ''' <summary>
        ''' The amounts are Double, which stores binary fractions, so 0.1 + 0.2 gives
        ''' 0.30000000000000004. Nothing here rounds the values or checks that Total equals Subtotal
        ''' − Descuento + Iva.
        ''' </summary>
        Private m_Subtotal As Double
        Private m_Descuento As Double
        Private m_Iva As Double
        Private m_Total As Double

        'Sello:
        Private m_SelloCFD As String
        ''' <summary>
        ''' The seal strings are stored as given, with no length limit or content check here.
        ''' </summary>
        Private m_SelloSAT As String

        ''' <summary>
        ''' Detail rows. This field stays Nothing until a list is assigned, so callers must set
        ''' Detalle before adding rows.
        ''' </summary>
        Private m_Detalle As List(Of CLS_gComprobanteDetalleInfo)

        ''' <summary>
        ''' The empty constructor gives no field a value, which is why every reference-typed
        ''' property reads Nothing until assigned.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Property Id() As Integer
            Get
                Return m_Id
            End Get
            Set(ByVal Value As Integer)
                m_Id = Value
            End Set
        End Property

        Public Property IdgMaestra() As Integer
            Get
                Return m_IdgMaestra
            End Get
            Set(ByVal Value As Integer)
                m_IdgMaestra = Value
            End Set
        End Property

        Public Property Serie() As String
            Get
                Return m_Serie
            End Get
            Set(ByVal Value As String)
                m_Serie = Value
            End Set
        End Property

        Public Property Folio() As String
            Get
                Return m_Folio
            End Get
            Set(ByVal Value As String)
                m_Folio = Value
            End Set
        End Property

        Public Property UUID() As String
            Get
                Return m_UUID
            End Get
            Set(ByVal Value As String)
                m_UUID = Value
            End Set
        End Property

        Public Property NoCertificadoSAT() As String
            Get
                Return m_NoCertificadoSAT
            End Get
            Set(ByVal Value As String)
                m_NoCertificadoSAT = Value
            End Set
        End Property

        ''' <summary>
        ''' InvoiceDate and FechaTimbrado are independent. Setting one never changes the other, and
        ''' nothing checks their order.
        ''' </summary>
        Public Property InvoiceDate() As Date
            Get
                Return m_InvoiceDate
            End Get
            Set(ByVal Value As Date)
                m_InvoiceDate = Value
            End Set
        End Property

        Public Property FechaTimbrado() As Date
            Get
                Return m_FechaTimbrado
            End Get
            Set(ByVal Value As Date)
                m_FechaTimbrado = Value
            End Set
        End Property

        Public Property Confirmacion() As String
            Get
                Return m_Confirmacion
            End Get
            Set(ByVal Value As String)
                m_Confirmacion = Value
            End Set
        End Property

        ''' <summary>
        ''' Together with Id, the only property whose column name differs beyond letter case: both
        ''' name classes map it to "TipoRelacion".
        ''' </summary>
        Public Property CfdiRelacionadoTipoRelacion As String
            Get
                Return m_CfdiRelacionadoTipoRelacion
            End Get
            Set(value As String)
                m_CfdiRelacionadoTipoRelacion = value
            End Set
        End Property

        Public Property CfdiRelacionadoUUID As String
            Get
                Return m_CfdiRelacionadoUUID
            End Get
            Set(value As String)
                m_CfdiRelacionadoUUID = value
            End Set
        End Property

        ''' <summary>
        ''' The issuer accessors below are plain get/set pairs over the m_Emisor fields. There is no
        ''' trimming, so a value like " ABC " keeps its spaces.
        ''' </summary>
        Public Property EmisorRFC() As String
            Get
                Return m_EmisorRFC
            End Get
            Set(ByVal Value As String)
                m_EmisorRFC = Value
            End Set
        End Property

        Public Property EmisorRazonSocial() As String
            Get
                Return m_EmisorRazonSocial
            End Get
            Set(ByVal Value As String)
                m_EmisorRazonSocial = Value
            End Set
        End Property

        Public Property EmisorCalle() As String
            Get
                Return m_EmisorCalle
            End Get
            Set(ByVal Value As String)
                m_EmisorCalle = Value
            End Set
        End Property

        Public Property EmisorNoExterior() As String
            Get
                Return m_EmisorNoExterior
            End Get
            Set(ByVal Value As String)
                m_EmisorNoExterior = Value
            End Set
        End Property

        Public Property EmisorColonia() As String
            Get
                Return m_EmisorColonia
            End Get
            Set(ByVal Value As String)
                m_EmisorColonia = Value
            End Set
        End Property

        Public Property EmisorCodigoPostal() As String
            Get
                Return m_EmisorCodigoPostal
            End Get
            Set(ByVal Value As String)
                m_EmisorCodigoPostal = Value
            End Set
        End Property

        Public Property EmisorMunicipio() As String
            Get
                Return m_EmisorMunicipio
            End Get
            Set(ByVal Value As String)
                m_EmisorMunicipio = Value
            End Set
        End Property

        Public Property EmisorEstado() As String
            Get
                Return m_EmisorEstado
            End Get
            Set(ByVal Value As String)
                m_EmisorEstado = Value
            End Set
        End Property

        Public Property EmisorPais() As String
            Get
                Return m_EmisorPais
            End Get
            Set(ByVal Value As String)
                m_EmisorPais = Value
            End Set
        End Property

        ''' <summary>
        ''' The receiver accessors work like the issuer ones above, and their column names use the
        ''' Receptor prefix in place of Emisor.
        ''' </summary>
        Public Property ReceptorRFC() As String
            Get
                Return m_ReceptorRFC
            End Get
            Set(ByVal Value As String)
                m_ReceptorRFC = Value
            End Set
        End Property

        Public Property ReceptorRazonSocial() As String
            Get
                Return m_ReceptorRazonSocial
            End Get
            Set(ByVal Value As String)
                m_ReceptorRazonSocial = Value
            End Set
        End Property

        Public Property ReceptorCalle() As String
            Get
                Return m_ReceptorCalle
            End Get
            Set(ByVal Value As String)
                m_ReceptorCalle = Value
            End Set
        End Property

        Public Property ReceptorNoExterior() As String
            Get
                Return m_ReceptorNoExterior
            End Get
            Set(ByVal Value As String)
                m_ReceptorNoExterior = Value
            End Set
        End Property

        Public Property ReceptorColonia() As String
            Get
                Return m_ReceptorColonia
            End Get
            Set(ByVal Value As String)
                m_ReceptorColonia = Value
            End Set
        End Property

        Public Property ReceptorCodigoPostal() As String
            Get
                Return m_ReceptorCodigoPostal
            End Get
            Set(ByVal Value As String)
                m_ReceptorCodigoPostal = Value
            End Set
        End Property

        Public Property ReceptorMunicipio() As String
            Get
                Return m_ReceptorMunicipio
            End Get
            Set(ByVal Value As String)
                m_ReceptorMunicipio = Value
            End Set
        End Property

        Public Property ReceptorEstado() As String
            Get
                Return m_ReceptorEstado
            End Get
            Set(ByVal Value As String)
                m_ReceptorEstado = Value
            End Set
        End Property

        Public Property ReceptorPais() As String
            Get
                Return m_ReceptorPais
            End Get
            Set(ByVal Value As String)
                m_ReceptorPais = Value
            End Set
        End Property

        ''' <summary>
        ''' Holds text only, with no check against ReceptorPais or any other field.
        ''' </summary>
        Public Property ReceptorResidenciafiscal() As String
            Get
                Return m_ReceptorResidenciafiscal
            End Get
            Set(ByVal Value As String)
                m_ReceptorResidenciafiscal = Value
            End Set
        End Property

        Public Property CondicionesDePago() As String
            Get
                Return m_CondicionesDePago
            End Get
            Set(ByVal Value As String)
                m_CondicionesDePago = Value
            End Set
        End Property

        ''' <summary>
        ''' Declared without empty parentheses, unlike its neighbours; VB treats both forms the
        ''' same.
        ''' </summary>
        Public Property FormaDePago As String
            Get
                Return m_FormaDePago
            End Get
            Set(ByVal Value As String)
                m_FormaDePago = Value
            End Set
        End Property

        Public Property CantidadConLetra() As String
            Get
                Return m_CantidadConLetra
            End Get
            Set(ByVal Value As String)
                m_CantidadConLetra = Value
            End Set
        End Property

        ''' <summary>
        ''' Subtotal, Descuento, Iva and Total store exactly the Double they are given. Negative
        ''' values and NaN are accepted, and no total is recomputed when one of them changes.
        ''' </summary>
        Public Property Subtotal() As Double
            Get
                Return m_Subtotal
            End Get
            Set(ByVal Value As Double)
                m_Subtotal = Value
            End Set
        End Property

        Public Property Descuento() As Double
            Get
                Return m_Descuento
            End Get
            Set(ByVal Value As Double)
                m_Descuento = Value
            End Set
        End Property

        Public Property Iva() As Double
            Get
                Return m_Iva
            End Get
            Set(ByVal Value As Double)
                m_Iva = Value
            End Set
        End Property

        Public Property Total() As Double
            Get
                Return m_Total
            End Get
            Set(ByVal Value As Double)
                m_Total = Value
            End Set
        End Property

        ''' <summary>
        ''' The seal accessors hold long text unchanged. Nothing here verifies a seal against the
        ''' other fields.
        ''' </summary>
        Public Property SelloCFD() As String
            Get
                Return m_SelloCFD
            End Get
            Set(ByVal Value As String)
                m_SelloCFD = Value
            End Set
        End Property

        Public Property SelloSAT() As String
            Get
                Return m_SelloSAT
            End Get
            Set(ByVal Value As String)
                m_SelloSAT = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the list reference itself, so items a caller adds to the returned list change
        ''' this object. A read before any assignment returns Nothing.
        ''' </summary>
        Public Property Detalle() As List(Of CLS_gComprobanteDetalleInfo)
            Get
                Return m_Detalle

            End Get
            Set(ByVal Value As List(Of CLS_gComprobanteDetalleInfo))
                m_Detalle = Value
            End Set
        End Property

        ''' <summary>
        ''' Constants for every scalar property. Referencing code copies their values in, so a
        ''' changed string reaches other assemblies only after they are rebuilt. Id uses the casing
        ''' "Num_Doc", unlike the "NUM_DOC" in the tax and related-document classes.
        ''' </summary>
        Public Class DataBaseFieldName
            Public Const Id As String = "Num_Doc"
            Public Const IdgMaestra As String = "IdgMaestra"
            Public Const Serie As String = "Serie"
            Public Const Folio As String = "Folio"
            Public Const UUID As String = "UUID"
            Public Const NoCertificadoSAT As String = "NoCertificadoSAT"
            Public Const InvoiceDate As String = "InvoiceDate"
            Public Const FechaTimbrado As String = "FechaTimbrado"
            Public Const Confirmacion As String = "Confirmacion"
            ''' <summary>
            ''' The column text "TipoRelacion" does not repeat the property name, and FieldNames
            ''' returns the same text.
            ''' </summary>
            Public Const CfdiRelacionadoTipoRelacion As String = "TipoRelacion"
            Public Const CfdiRelacionadoUUID As String = "CfdiRelacionadoUUID"
            Public Const EmisorRFC As String = "EmisorRFC"
            Public Const EmisorRazonSocial As String = "EmisorRazonSocial"
            Public Const EmisorCalle As String = "EmisorCalle"
            Public Const EmisorNoExterior As String = "EmisorNoExterior"
            Public Const EmisorColonia As String = "EmisorColonia"
            Public Const EmisorCodigoPostal As String = "EmisorCodigoPostal"
            Public Const EmisorMunicipio As String = "EmisorMunicipio"
            Public Const EmisorEstado As String = "EmisorEstado"
            Public Const EmisorPais As String = "EmisorPais"
            Public Const ReceptorRFC As String = "ReceptorRFC"
            Public Const ReceptorRazonSocial As String = "ReceptorRazonSocial"
            Public Const ReceptorCalle As String = "ReceptorCalle"
            Public Const ReceptorNoExterior As String = "ReceptorNoExterior"
            Public Const ReceptorColonia As String = "ReceptorColonia"
            Public Const ReceptorCodigoPostal As String = "ReceptorCodigoPostal"
            Public Const ReceptorMunicipio As String = "ReceptorMunicipio"
            Public Const ReceptorEstado As String = "ReceptorEstado"
            Public Const ReceptorPais As String = "ReceptorPais"
            Public Const ReceptorResidenciafiscal As String = "ReceptorResidenciafiscal"
            ''' <summary>
            ''' Spelled with the column's casing, ReceptorNumRegIdTrib, while the public property is
            ''' ReceptorNumregidtrib.
            ''' </summary>
            Public Const ReceptorNumRegIdTrib As String = "ReceptorNumRegIdTrib"
            Public Const ReceptorUsoCFDI As String = "ReceptorUsoCFDI"
            Public Const CondicionesDePago As String = "CondicionesDePago"
            Public Const FormaDePago As String = "FormaDePago"
            Public Const CantidadConLetra As String = "CantidadConLetra"
            Public Const Subtotal As String = "Subtotal"
            Public Const Descuento As String = "Descuento"
            Public Const Iva As String = "Iva"
            Public Const Total As String = "Total"
            Public Const SelloCFD As String = "SelloCFD"
            Public Const SelloSAT As String = "SelloSAT"
        End Class

        ''' <summary>
        ''' Declared Public, and returns the same text as DataBaseFieldName through Overridable
        ''' instance properties. New FieldNames().Id returns "Num_Doc". If a subclass changes a
        ''' name, DataBaseFieldName stays fixed, so code that uses both would then disagree.
        ''' </summary>
        Public Class FieldNames
            Public Overridable ReadOnly Property Id() As String
                Get
                    Return "Num_Doc"
                End Get
            End Property

            Public Overridable ReadOnly Property IdgMaestra() As String
                Get
                    Return "IdgMaestra"
                End Get
            End Property

            Public Overridable ReadOnly Property Serie() As String
                Get
                    Return "Serie"
                End Get
            End Property

            Public Overridable ReadOnly Property Folio() As String
                Get
                    Return "Folio"
                End Get
            End Property

            Public Overridable ReadOnly Property UUID() As String
                Get
                    Return "UUID"
                End Get
            End Property

            Public Overridable ReadOnly Property NoCertificadoSAT() As String
                Get
                    Return "NoCertificadoSAT"
                End Get
            End Property

            Public Overridable ReadOnly Property InvoiceDate() As String
                Get
                    Return "InvoiceDate"
                End Get
            End Property

            Public Overridable ReadOnly Property FechaTimbrado() As String
                Get
                    Return "FechaTimbrado"
                End Get
            End Property

            Public Overridable ReadOnly Property Confirmacion() As String
                Get
                    Return "Confirmacion"
                End Get
            End Property

            ''' <summary>
            ''' Returns "TipoRelacion", matching DataBaseFieldName.CfdiRelacionadoTipoRelacion
            ''' rather than the property name.
            ''' </summary>
            Public Overridable ReadOnly Property CfdiRelacionadoTipoRelacion As String
                Get
                    Return "TipoRelacion"
                End Get
            End Property
            Public Overridable ReadOnly Property CfdiRelacionadoUUID As String
                Get
                    Return "CfdiRelacionadoUUID"
                End Get
            End Property

            Public Overridable ReadOnly Property EmisorRFC() As String
                Get
                    Return "EmisorRFC"
                End Get
            End Property

            Public Overridable ReadOnly Property EmisorRazonSocial() As String
                Get
                    Return "EmisorRazonSocial"
                End Get
            End Property

            Public Overridable ReadOnly Property EmisorCalle() As String
                Get
                    Return "EmisorCalle"
                End Get
            End Property

            Public Overridable ReadOnly Property EmisorNoExterior() As String
                Get
                    Return "EmisorNoExterior"
                End Get
            End Property

            Public Overridable ReadOnly Property EmisorColonia() As String
                Get
                    Return "EmisorColonia"
                End Get
            End Property

            Public Overridable ReadOnly Property EmisorCodigoPostal() As String
                Get
                    Return "EmisorCodigoPostal"
                End Get
            End Property

            Public Overridable ReadOnly Property EmisorMunicipio() As String
                Get
                    Return "EmisorMunicipio"
                End Get
            End Property

            Public Overridable ReadOnly Property EmisorEstado() As String
                Get
                    Return "EmisorEstado"
                End Get
            End Property

            Public Overridable ReadOnly Property EmisorPais() As String
                Get
                    Return "EmisorPais"
                End Get
            End Property

            Public Overridable ReadOnly Property ReceptorRFC() As String
                Get
                    Return "ReceptorRFC"
                End Get
            End Property

            Public Overridable ReadOnly Property ReceptorRazonSocial() As String
                Get
                    Return "ReceptorRazonSocial"
                End Get
            End Property

            Public Overridable ReadOnly Property ReceptorCalle() As String
                Get
                    Return "ReceptorCalle"
                End Get
            End Property

            Public Overridable ReadOnly Property ReceptorNoExterior() As String
                Get
                    Return "ReceptorNoExterior"
                End Get
            End Property

            Public Overridable ReadOnly Property ReceptorColonia() As String
                Get
                    Return "ReceptorColonia"
                End Get
            End Property

            Public Overridable ReadOnly Property ReceptorCodigoPostal() As String
                Get
                    Return "ReceptorCodigoPostal"
                End Get
            End Property

            Public Overridable ReadOnly Property ReceptorMunicipio() As String
                Get
                    Return "ReceptorMunicipio"
                End Get
            End Property

            Public Overridable ReadOnly Property ReceptorEstado() As String
                Get
                    Return "ReceptorEstado"
                End Get
            End Property

            Public Overridable ReadOnly Property ReceptorPais() As String
                Get
                    Return "ReceptorPais"
                End Get
            End Property

            Public Overridable ReadOnly Property ReceptorResidenciafiscal() As String
                Get
                    Return "ReceptorResidenciafiscal"
                End Get
            End Property

            ''' <summary>
            ''' Returns the casing used by the private property and the constant, not the public
            ''' property's spelling.
            ''' </summary>
            Public Overridable ReadOnly Property ReceptorNumRegIdTrib() As String
                Get
                    Return "ReceptorNumRegIdTrib"
                End Get
            End Property
            Public Overridable ReadOnly Property ReceptorUsoCFDI() As String
                Get
                    Return "ReceptorUsoCFDI"
                End Get
            End Property

            Public Overridable ReadOnly Property CondicionesDePago() As String
                Get
                    Return "CondicionesDePago"
                End Get
            End Property

            Public Overridable ReadOnly Property FormaDePago As String
                Get
                    Return "FormaDePago"
                End Get
            End Property
            Public Overridable ReadOnly Property CantidadConLetra() As String
                Get
                    Return "CantidadConLetra"
                End Get
            End Property

            ''' <summary>
            ''' The amount columns are named exactly like their Double properties. The names carry
            ''' no type, so the conversion between the stored value and Double rests on the code
            ''' that reads or writes the row.
            ''' </summary>
            Public Overridable ReadOnly Property Subtotal() As String
                Get
                    Return "Subtotal"
                End Get
            End Property

            Public Overridable ReadOnly Property Descuento() As String
                Get
                    Return "Descuento"
                End Get
            End Property

            Public Overridable ReadOnly Property Iva() As String
                Get
                    Return "Iva"
                End Get
            End Property

            Public Overridable ReadOnly Property Total() As String
                Get
                    Return "Total"
                End Get
            End Property

            Public Overridable ReadOnly Property SelloCFD() As String
                Get
                    Return "SelloCFD"
                End Get
            End Property

            ''' <summary>
            ''' The last scalar column. A new scalar property needs a matching entry both here and
            ''' in DataBaseFieldName, since neither class is built from the other.
            ''' </summary>
            Public Overridable ReadOnly Property SelloSAT() As String
                Get
                    Return "SelloSAT"
                End Get
            End Property
        End Class

    End Class

End Namespace
