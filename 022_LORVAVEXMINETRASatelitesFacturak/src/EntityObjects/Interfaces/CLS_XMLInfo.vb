Namespace EntityObjects.Interfaces
''' <summary>
''' Groups the element and column names read from this interface's incoming XML. Each nested class
''' holds only constants, so the string values, not the class names, must match the data.
''' </summary>
Public Class CLS_XMLAlleTixInfo
    ''' <summary>
    ''' Names of the header, receiver, address, body and tax sections. Changing any of these strings
    ''' stops that section from being found.
    ''' </summary>
    Public Class XMLTableNames
        ''' <summary>
        ''' Nombre de la tabla donde se muestra la informacion del receptor dentro de la cabecera del xml
        ''' </summary>
        Public Const ReceptorTable As String = "Receptor"
        ''' <summary>
        ''' Nombre de la tabla donde se muestra la informacion del domicilio del receptor dentro de la cabecera del xml
        ''' </summary>
        Public Const DomicilioTable As String = "Domicilio"
        ''' <summary>
        ''' Nombre de la tabla donde se muestra la informacion del encabezado del documento dentro de la cabecera del xml
        ''' </summary>
        Public Const EncabezadoTable As String = "Encabezado"
        ''' <summary>
        ''' Nombre de la tabla donde se muestra la informacion del cuerpo del documento dentro de la cabecera del xml
        ''' </summary>
        Public Const CuerpoTable As String = "Cuerpo"
        ''' <summary>
        ''' The tax section name has no summary of its own but follows the same matching rule as the
        ''' section names above it.
        ''' </summary>
        Public Const ImpuestoTable As String = "Impuesto"
    End Class

    ''' <summary>
    ''' XML element names are case-sensitive, so these values must keep their exact casing: "nombre"
    ''' stays lowercase while "RFC" stays uppercase.
    ''' </summary>
    Public Class ReceptorFieldName
        ''' <summary>
        ''' Nombre o tabla del campo que almacena el rfc del receptor
        ''' </summary>
        Public Const RFC As String = "RFC"
        ''' <summary>
        ''' Nombre o tabla del campo que almacena el nombre del receptor
        ''' </summary>
        Public Const Nombre As String = "nombre"
        ''' <summary>
        ''' Nombre o tabla del campo que almacena el RFC del CC
        ''' </summary>
        Public Const IdExterno As String = "IdExterno"
    End Class

    ''' <summary>
    ''' Address names start lowercase and continue in camel case, as in "noExterior" and
    ''' "codigoPostal". Keep that exact casing or the fields will not match.
    ''' </summary>
    Public Class DomicilioFieldName
        ''' <summary>
        ''' Nombre o tabla del campo que almacena la calle del domicilio del receptor
        ''' </summary>
        Public Const Calle As String = "calle"
        ''' <summary>
        ''' Nombre o tabla del campo que almacena el número exterior o interior del domicilio del receptor
        ''' </summary>
        Public Const NoExterior As String = "noExterior"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena la colonia del domicilio del receptor
        ''' </summary>
        Public Const Colonia As String = "colonia"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena la localidad del domicilio del receptor
        ''' </summary>
        Public Const Localidad As String = "localidad"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el municipio del domicilio del receptor
        ''' </summary>
        Public Const Municipio As String = "municipio"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el estado del domicilio del receptor
        ''' </summary>
        Public Const Estado As String = "estado"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el pais del domicilio del receptor
        ''' </summary>
        Public Const Pais As String = "pais"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el codigo postal del domicilio del receptor
        ''' </summary>
        Public Const CodigoPostal As String = "codigoPostal"
    End Class

    ''' <summary>
    ''' Header column names. Most constants equal their value, but IVA maps to "Iva", so trace a
    ''' column by its value rather than by the constant name.
    ''' </summary>
    Public Class EncabezadoFieldName
        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna TextoLibre1 en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const TextoLibre1 As String = "TextoLibre1"
        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna TextoLibre2 en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const TextoLibre2 As String = "TextoLibre2"
        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna TextoLibre3 en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const TextoLibre3 As String = "TextoLibre3"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna NombreCompleto en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const NombreCompleto As String = "NombreCompleto"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna TipoDocumentoFiscal o TipoDocumento en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const TipoDocumento As String = "TipoDocumento"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna SubTotal en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const SubTotal As String = "SubTotal"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna Total en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const Total As String = "Total"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna SubTotalExentoIVA en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const SubTotalExentoIVA As String = "SubTotalExentoIVA"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna IVA en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const IVA As String = "Iva"

        ''' <summary>
        ''' The constant names and values differ here. The retained total is read from
        ''' "TotaldeRetencionesImpLoc" and the transferred total from "TotaldeTrasladosImpLoc".
        ''' </summary>
        Public Const TotalImpuestoLocalesRetenidos As String = "TotaldeRetencionesImpLoc"
        Public Const TotalImpuestoLocalesTraslados As String = "TotaldeTrasladosImpLoc"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna IVAPC en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const IVAPCT As String = "IVAPCT"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna FolioReferencia en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const FolioReferencia As String = "FolioReferencia"
        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna Moneda en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const Moneda As String = "Moneda"
    End Class

    ''' <summary>
    ''' Line-item names. The line amount is read from "Importe" even though its summary calls the
    ''' column Total.
    ''' </summary>
    Public Class CuerpoFieldName
        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna Concepto en Navision que mandan en el cuerpo del XML
        ''' </summary>
        Public Const Concepto As String = "Concepto"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna Cantidad en Navision que mandan en el cuerpo del XML
        ''' </summary>
        Public Const Cantidad As String = "Cantidad"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna PUnitario en Navision que manda en el cuerpo del XML
        ''' </summary>
        Public Const PUnitario As String = "PUnitario"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna Total en Navision que mandan en el cuerpo del XML
        ''' </summary>
        Public Const Importe As String = "Importe"
    End Class

    ''' <summary>
    ''' Names of interface settings copied into each new document. Sucursal is read from
    ''' "SucursalId", not "Sucursal".
    ''' </summary>
    Public Class FieldName
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "CondicionesPago" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const CondicionesPago As String = "CondicionesPago"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "MetodoPago" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const MetodoPago As String = "MetodoPago"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "FormaPago" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const FormaPago As String = "FormaPago"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "Serie" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const Serie As String = "Serie"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "ISHPorciento" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const ISHPorciento As String = "ISHPorciento"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "Paridad" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const Paridad As String = "Paridad"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "Sucursal" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const Sucursal As String = "SucursalId"

        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "EsEditable" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const EsEditable As String = "EsEditable"

        ''' <summary>
        ''' UnidadMedida has no summary. Like EsEditable, it appears only in this FieldName set; the
        ''' sets in CLS_XMLNavisionInfo and CLS_XMLQRInfo do not define it.
        ''' </summary>
        Public Const UnidadMedida As String = "UnidadMedida"
    End Class
End Class

''' <summary>
''' Unlike the other interface classes, this one also holds instance settings. Its properties mirror
''' the FieldName constants and carry the values loaded for one interface.
''' </summary>
Public Class CLS_XMLNavisionInfo
    ''' <summary>
    ''' Root sections of the incoming document: one Invoice header and its Lines.
    ''' </summary>
    Public Class XMLTables
        Public Const Invoice As String = "Invoice"
        Public Const Lines As String = "Lines"
    End Class

    ''' <summary>
    ''' Header element names are compared exactly as written, including "referencenumercancel".
    ''' Changing a value to any other spelling stops that element from matching.
    ''' </summary>
    Public Class XMLInvoiceNode
        Public Const companyID As String = "companyID"
        Public Const sellToPersonalaccountID As String = "sellToPersonalaccountID"
        Public Const billToPersonalaccountID As String = "billToPersonalaccountID"
        ''' <summary>
        ''' "Type" is also a line element name, so the two are told apart only by the table they are
        ''' read from.
        ''' </summary>
        Public Const Type As String = "Type"
        Public Const isCreditNote As String = "isCreditNote"
        ''' <summary>
        ''' amountBaseCurrency and amountForeignCurrency repeat in XMLLinesNode with the same
        ''' values.
        ''' </summary>
        Public Const amountBaseCurrency As String = "amountBaseCurrency"
        Public Const amountForeignCurrency As String = "amountForeignCurrency"
        Public Const currencyID As String = "currencyID"
        Public Const referencenumber As String = "referencenumber"
        Public Const referencenumercancel As String = "referencenumercancel"
        Public Const sequencenumber As String = "sequencenumber"
        Public Const processid As String = "processid"
        Public Const documentdate As String = "documentdate"
        Public Const transactiondate As String = "transactiondate"
        Public Const valuedate As String = "valuedate"
        Public Const description As String = "description"
        Public Const termsOfPaymentId As String = "termsOfPaymentId"
        Public Const discount1days As String = "discount1days"
        Public Const discount1percent As String = "discount1percent"
        Public Const deliverydate As String = "deliverydate"
        ''' <summary>
        ''' Metodo de Pago del SAT (no del encabezado)
        ''' </summary>
        Public Const modeOfPayment As String = "modeOfPayment"
        Public Const agentID As String = "agentID"
    End Class

    ''' <summary>
    ''' Line element names. Each Lines row carries these for one invoice line.
    ''' </summary>
    Public Class XMLLinesNode
        Public Const Type As String = "Type"
        Public Const accountID As String = "accountID"
        Public Const amountBaseCurrency As String = "amountBaseCurrency"
        Public Const amountForeignCurrency As String = "amountForeignCurrency"
        Public Const taxcodeID As String = "taxcodeID"
        Public Const isdiscountable As String = "isdiscountable"
        Public Const isgross As String = "isgross"
        Public Const quantity As String = "quantity"
        Public Const unit As String = "unit"
    End Class

    ''' <summary>
    ''' Settings names for this interface. DirectorioEntrada and DirectorioSalida are the only
    ''' entries not found in the other FieldName sets.
    ''' </summary>
    Public Class FieldName
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "CondicionesPago" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const CondicionesPago As String = "CondicionesPago"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "MetodoPago" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const MetodoPago As String = "MetodoPago"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "FormaPago" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const FormaPago As String = "FormaPago"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "Serie" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const Serie As String = "Serie"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "ISHPorciento" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const ISHPorciento As String = "ISHPorciento"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "Paridad" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const Paridad As String = "Paridad"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de Sucursal" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const Sucursal As String = "SucursalId"
        ''' <summary>
        ''' These values add "De" ("DirectorioDeEntrada", "DirectorioDeSalida"), so they differ from
        ''' the constant and property names.
        ''' </summary>
        Public Const DirectorioEntrada As String = "DirectorioDeEntrada"
        Public Const DirectorioSalida As String = "DirectorioDeSalida"
    End Class
    ''' <summary>
    ''' Strings start empty and numbers start at zero, so a setting that is never loaded reads as ""
    ''' or 0 rather than Nothing.
    ''' </summary>
    Public Sub New()
        m_CondicionesPago = String.Empty
        m_MetodoPago = String.Empty
        m_FormaPago = String.Empty
        m_Serie = String.Empty
        m_ISHPorciento = 0
        m_Paridad = 0
        m_Sucursal = 0
        m_DirectorioEntrada = String.Empty
        m_DirectorioSalida = String.Empty
    End Sub
    Private m_CondicionesPago As String
    Property CondicionesPago() As String
        Get
            Return Me.m_CondicionesPago
        End Get
        Set(ByVal value As String)
            Me.m_CondicionesPago = value
        End Set
    End Property

    Private m_MetodoPago As String
    Property MetodoPago() As String
        Get
            Return Me.m_MetodoPago
        End Get
        Set(ByVal value As String)
            Me.m_MetodoPago = value
        End Set
    End Property

    Private m_FormaPago As String
    Property FormaPago() As String
        Get
            Return Me.m_FormaPago
        End Get
        Set(ByVal value As String)
            Me.m_FormaPago = value
        End Set
    End Property

    Private m_Serie As String
    Property Serie() As String
        Get
            Return Me.m_Serie
        End Get
        Set(ByVal value As String)
            Me.m_Serie = value
        End Set
    End Property

    ''' <summary>
    ''' Zero is both the default and a valid loaded value, so it cannot show whether the setting was
    ''' missing.
    ''' </summary>
    Private m_ISHPorciento As Double
    Property ISHPorciento() As Double
        Get
            Return Me.m_ISHPorciento
        End Get
        Set(ByVal value As Double)
            Me.m_ISHPorciento = value
        End Set
    End Property

    Private m_Paridad As Double
    Property Paridad() As Double
        Get
            Return Me.m_Paridad
        End Get
        Set(ByVal value As Double)
            Me.m_Paridad = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the value stored under "SucursalId".
    ''' </summary>
    Private m_Sucursal As Integer
    Property Sucursal() As Integer
        Get
            Return Me.m_Sucursal
        End Get
        Set(ByVal value As Integer)
            Me.m_Sucursal = value
        End Set
    End Property

    Private m_DirectorioEntrada As String
    Property DirectorioEntrada() As String
        Get
            Return Me.m_DirectorioEntrada
        End Get
        Set(ByVal value As String)
            Me.m_DirectorioEntrada = value
        End Set
    End Property

    Private m_DirectorioSalida As String
    Property DirectorioSalida() As String
        Get
            Return Me.m_DirectorioSalida
        End Get
        Set(ByVal value As String)
            Me.m_DirectorioSalida = value
        End Set
    End Property

End Class

''' <summary>
''' Uses the same section and field names as CLS_XMLAlleTixInfo, but as a separate copy.
''' Editing one class does not change the other.
''' </summary>
Public Class CLS_XMLQRInfo
    Public Class XMLTableNames
        ''' <summary>
        ''' Nombre de la tabla donde se muestra la informacion del receptor dentro de la cabecera del xml
        ''' </summary>
        Public Const ReceptorTable As String = "Receptor"
        ''' <summary>
        ''' Nombre de la tabla donde se muestra la informacion del domicilio del receptor dentro de la cabecera del xml
        ''' </summary>
        Public Const DomicilioTable As String = "Domicilio"
        ''' <summary>
        ''' Nombre de la tabla donde se muestra la informacion del encabezado del documento dentro de la cabecera del xml
        ''' </summary>
        Public Const EncabezadoTable As String = "Encabezado"
        ''' <summary>
        ''' Nombre de la tabla donde se muestra la informacion del cuerpo del documento dentro de la cabecera del xml
        ''' </summary>
        Public Const CuerpoTable As String = "Cuerpo"
        ''' <summary>
        ''' The tax section name has no summary but matches the same way as the other section names.
        ''' </summary>
        Public Const ImpuestoTable As String = "Impuesto"
    End Class

    Public Class ReceptorFieldName
        ''' <summary>
        ''' Nombre o tabla del campo que almacena el rfc del receptor
        ''' </summary>
        Public Const RFC As String = "RFC"
        ''' <summary>
        ''' Nombre o tabla del campo que almacena el nombre del receptor
        ''' </summary>
        Public Const Nombre As String = "nombre"
        ''' <summary>
        ''' Nombre o tabla del campo que almacena el RFC del CC
        ''' </summary>
        Public Const IdExterno As String = "IdExterno"
    End Class

    Public Class DomicilioFieldName
        ''' <summary>
        ''' Nombre o tabla del campo que almacena la calle del domicilio del receptor
        ''' </summary>
        Public Const Calle As String = "calle"
        ''' <summary>
        ''' Nombre o tabla del campo que almacena el número exterior o interior del domicilio del receptor
        ''' </summary>
        Public Const NoExterior As String = "noExterior"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena la colonia del domicilio del receptor
        ''' </summary>
        Public Const Colonia As String = "colonia"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena la localidad del domicilio del receptor
        ''' </summary>
        Public Const Localidad As String = "localidad"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el municipio del domicilio del receptor
        ''' </summary>
        Public Const Municipio As String = "municipio"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el estado del domicilio del receptor
        ''' </summary>
        Public Const Estado As String = "estado"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el pais del domicilio del receptor
        ''' </summary>
        Public Const Pais As String = "pais"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el codigo postal del domicilio del receptor
        ''' </summary>
        Public Const CodigoPostal As String = "codigoPostal"
    End Class

    Public Class EncabezadoFieldName
        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna TextoLibre1 en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const TextoLibre1 As String = "TextoLibre1"
        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna TextoLibre2 en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const TextoLibre2 As String = "TextoLibre2"
        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna TextoLibre3 en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const TextoLibre3 As String = "TextoLibre3"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna NombreCompleto en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const NombreCompleto As String = "NombreCompleto"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna TipoDocumentoFiscal o TipoDocumento en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const TipoDocumento As String = "TipoDocumento"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna SubTotal en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const SubTotal As String = "SubTotal"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna Total en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const Total As String = "Total"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna SubTotalExentoIVA en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const SubTotalExentoIVA As String = "SubTotalExentoIVA"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna IVA en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const IVA As String = "Iva"

        Public Const TotalImpuestoLocalesRetenidos As String = "TotaldeRetencionesImpLoc"
        Public Const TotalImpuestoLocalesTraslados As String = "TotaldeTrasladosImpLoc"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna IVAPC en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const IVAPCT As String = "IVAPCT"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna FolioReferencia en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const FolioReferencia As String = "FolioReferencia"
        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna Moneda en Navision que mandan en la cabecera del XML
        ''' </summary>
        Public Const Moneda As String = "Moneda"
    End Class

    Public Class CuerpoFieldName
        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna Concepto en Navision que mandan en el cuerpo del XML
        ''' </summary>
        Public Const Concepto As String = "Concepto"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna Cantidad en Navision que mandan en el cuerpo del XML
        ''' </summary>
        Public Const Cantidad As String = "Cantidad"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna PUnitario en Navision que manda en el cuerpo del XML
        ''' </summary>
        Public Const PUnitario As String = "PUnitario"

        ''' <summary>
        ''' Nombre o tabla del campo que almacena el contenido de la columna Total en Navision que mandan en el cuerpo del XML
        ''' </summary>
        Public Const Importe As String = "Importe"
    End Class

    ''' <summary>
    ''' Differs from the other FieldName sets: it adds IVAPorciento and has no EsEditable,
    ''' UnidadMedida or directory names.
    ''' </summary>
    Public Class FieldName
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "CondicionesPago" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const CondicionesPago As String = "CondicionesPago"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "MetodoPago" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const MetodoPago As String = "MetodoPago"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "FormaPago" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const FormaPago As String = "FormaPago"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "Serie" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const Serie As String = "Serie"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "ISHPorciento" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const ISHPorciento As String = "ISHPorciento"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "Paridad" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const Paridad As String = "Paridad"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "Sucursal" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const Sucursal As String = "SucursalId"
        ''' <summary>
        ''' Nombre o tabla donde se almacena el campo de "IVAPorciento" localizado en la interface que se copia al crear el documento
        ''' </summary>
        Public Const IVAPorciento As String = "IVAPorciento"
    End Class
End Class

''' <summary>
''' Names of the connection settings for this interface.
''' </summary>
Public Class CLS_InterfazMsDynamicsGPInfo

    Public Class FieldName
        ''' <summary>
        ''' The stored names are "Servidorsql" and "UsuarioSql", not the constant names ServidorSql
        ''' and Usuario, and lookups use those values.
        ''' </summary>
        Public Const ServidorSql As String = "Servidorsql"
        Public Const BasedeDatos As String = "BasedeDatos"
        Public Const Usuario As String = "UsuarioSql"
        ''' <summary>
        ''' The value "Contrasea" must be kept exactly as written for the setting to be found.
        ''' </summary>
        Public Const Contrasea As String = "Contrasea"
    End Class

End Class

End Namespace
