' Stores, builds and reads payment complements (RecepcionPagos) for CFDI invoices, spread over six
' linked eBook books: the complement header, Pago, related document, tax group, retention and
' transfer. Data access goes through one CLS_ComplementosPagosDAL created in the constructor,
' which also owns the connection string that the CFDI workflow hands to the company, certificate,
' series and comprobante business objects. A payment moves from a payment operation, through
' conversion into CFDLib pago objects and a type "P" comprobante, to sealing, PAC certification
' and saving of the comprobante inside the transactions published through SqlHelper. Parsing a
' stamped XML back into CLS_Pago lists and describing the six book templates complete the class.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports CFDLib
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.Extensions.CFDExtensions
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Moduls
Imports LORVAVEX.PROCNASA.OleDb.Moduls
Imports LORVAVEX.PROCNASA.Moduls.CoreData
Imports LORVAVEX.PROCNASA.Moduls.CoreData.CoreBusiness
Imports LORVAVEX.PROCNASA.Data
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Extensions
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports System.Xml

Namespace Business

    ''' <summary>
    ''' Holds no data of its own besides the DAL and the book metadata; the properties below are
    ''' Overridable, so a derived class can point the same template builders at other book names,
    ''' field names or module.
    ''' </summary>
    Public Class CLS_ComplementosPagosBAL
        ''' <summary>
        ''' Created once in the constructor and reused by every delegating method; ConnectionString
        ''' reads and writes through it, so it must be set before calls that rely on the default
        ''' connection.
        ''' </summary>
        Public _ComplementoPagosDAL As CLS_ComplementosPagosDAL
        ''' <summary>
        ''' Copied into Template.Version by all six GetBookStructure methods, so the six templates
        ''' report the same version.
        ''' </summary>
        Public _Version As String = "4.4.7.9"
        ''' <summary>
        ''' Names of the six books; each is returned by the matching BookName property and used as
        ''' both name and description in the matching GetBookStructure method. The numbered DAL
        ''' wrappers (Insert3, Update3, GetComplementoByOperationId3 and so on) take the same entity
        ''' type as the template with that number.
        ''' </summary>
        Public Const _BookName As String = "ComplementosPagos"
        Public Const _BookName2 As String = "ComplementosPagosPago"
        Public Const _BookName3 As String = "ComplementosPagosDoctoRelacionado"
        Public Const _BookName4 As String = "ComplementosPagosImpuestos"
        Public Const _BookName5 As String = "ComplementosPagosRetencion"
        Public Const _BookName6 As String = "ComplementosPagosTraslado"
        ''' <summary>
        ''' Module name read from the assembly resources; each GetBookStructure method copies it
        ''' into Book.ModuleName through the Modulo property.
        ''' </summary>
        Public _Modulo As String = My.Resources.AssemblyName
        ''' <summary>
        ''' Declared without As, so these fields are Object and late bound; the FieldName properties
        ''' CType them back to the FieldNames class of their entity, and that cast fails at run time
        ''' if a field is ever assigned another type.
        ''' </summary>
        Private m_FieldName = New CLS_ComplementosPagosInfo.FieldNames
        Private m_FieldName2 = New CLS_Pago.FieldNames
        Private m_FieldName3 = New CLS_DoctoRelacionado.FieldNames
        Private m_FieldName4 = New CLS_Impuestos.FieldNames
        Private m_FieldName5 = New CLS_Retencion.FieldNames
        Private m_FieldName6 = New CLS_Traslado.FieldNames

        ''' <summary>
        ''' Constructs the DAL; the connection string is supplied afterwards through
        ''' ConnectionString.
        ''' </summary>
        Sub New()
            _ComplementoPagosDAL = New CLS_ComplementosPagosDAL
        End Sub

        ''' <summary>
        ''' Exposes the DAL as Object, so callers reaching it through this property use late
        ''' binding; the methods of this class call _ComplementoPagosDAL directly and are not
        ''' affected by an override.
        ''' </summary>
        Public Overridable ReadOnly Property ComplementoPagosDAL() As Object
            Get
                Return _ComplementoPagosDAL
            End Get
        End Property

        ''' <summary>
        ''' GetBookStructure reads the name through this property, so an override changes the book
        ''' name and the template description together; BookName2 to BookName6 play the same part
        ''' for the other five builders.
        ''' </summary>
        Public Overridable ReadOnly Property BookName() As String
            Get
                Return _BookName
            End Get
        End Property

        Public Overridable ReadOnly Property BookName2() As String
            Get
                Return _BookName2
            End Get
        End Property

        Public Overridable ReadOnly Property BookName3() As String
            Get
                Return _BookName3
            End Get
        End Property

        Public Overridable ReadOnly Property BookName4() As String
            Get
                Return _BookName4
            End Get
        End Property

        Public Overridable ReadOnly Property BookName5() As String
            Get
                Return _BookName5
            End Get
        End Property

        Public Overridable ReadOnly Property BookName6() As String
            Get
                Return _BookName6
            End Get
        End Property

        ''' <summary>
        ''' Column names of the header book, used as both Description and FieldName of each template
        ''' field in GetTemplateFieldCollection; FieldName2 to FieldName6 serve the other five
        ''' collections in the same way.
        ''' </summary>
        Public Overridable ReadOnly Property FieldName() As CLS_ComplementosPagosInfo.FieldNames
            Get
                Return CType(m_FieldName, CLS_ComplementosPagosInfo.FieldNames)
            End Get
        End Property

        Public Overridable ReadOnly Property FieldName2() As CLS_Pago.FieldNames
            Get
                Return CType(m_FieldName2, CLS_Pago.FieldNames)
            End Get
        End Property

        Public Overridable ReadOnly Property FieldName3() As CLS_DoctoRelacionado.FieldNames
            Get
                Return CType(m_FieldName3, CLS_DoctoRelacionado.FieldNames)
            End Get
        End Property

        Public Overridable ReadOnly Property FieldName4() As CLS_Impuestos.FieldNames
            Get
                Return CType(m_FieldName4, CLS_Impuestos.FieldNames)
            End Get
        End Property

        Public Overridable ReadOnly Property FieldName5() As CLS_Retencion.FieldNames
            Get
                Return CType(m_FieldName5, CLS_Retencion.FieldNames)
            End Get
        End Property

        Public Overridable ReadOnly Property FieldName6() As CLS_Traslado.FieldNames
            Get
                Return CType(m_FieldName6, CLS_Traslado.FieldNames)
            End Get
        End Property

        Public Overridable ReadOnly Property Modulo() As String
            Get
                Return _Modulo
            End Get
        End Property

        ''' <summary>
        ''' Passes both filters unchanged to the DAL; this layer adds no validation, so empty or
        ''' null values reach the DAL as given.
        ''' </summary>
        Public Function GetComplementoByRFC(ByVal RFC As String, ByVal Generated As String) As List(Of CLS_Pago)

            Return _ComplementoPagosDAL.GetComplementoByRFC(RFC, Generated)

        End Function

        ''' <summary>
        ''' Unlike most lookups here, it passes a connection string chosen by the caller instead of
        ''' ConnectionString, and returns the DAL's Boolean result for the UUID.
        ''' </summary>
        Public Function GetCompPagoByOperationID(ByVal UUID As String, ByVal GuadataConnectionString As String) As Boolean

            Return _ComplementoPagosDAL.GetComplementoPagoByOperationID(UUID, GuadataConnectionString)

        End Function

        ''' <summary>
        ''' Related documents for a UUID come back as CLS_DoctoRelacionado entities, the same type
        ''' stored in the third book.
        ''' </summary>
        Public Function GetDocumentsByUUID(ByVal UUID As String) As List(Of CLS_DoctoRelacionado)

            Return _ComplementoPagosDAL.GetDocumentsByUUID(UUID)

        End Function

        ''' <summary>
        ''' Returns raw rows as a DataTable; the optional connection argument goes to the DAL
        ''' untouched when omitted.
        ''' </summary>
        Public Function GetComprobantesByUUID(ByVal UUID As String, Optional ByVal ZalrevikConnetion As String = "") As DataTable

            Return _ComplementoPagosDAL.GetComprobantesByUUID(UUID, ZalrevikConnetion)

        End Function

        ''' <summary>
        ''' Writes a comprobante id and its book id against an existing Pago; InsPagoInmediato fills
        ''' the same two values at insert time from the operation's CfdId and CfdBookId. Returns the
        ''' DAL's integer result.
        ''' </summary>
        Public Function UpdatePagoGen(ByVal PagoId As Integer, ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer) As Integer

            Return _ComplementoPagosDAL.UpdatePagoGen(PagoId, ComprobanteId, ComprobanteBookId)

        End Function

        ''' <summary>
        ''' Reads the header record for an operation by book id and operation id; the numbered
        ''' variants below take only the operation id and return the Pago, related-document,
        ''' tax-group, retention and transfer rows as lists, matching books two to six.
        ''' </summary>
        Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As CLS_ComplementosPagosInfo

            Return _ComplementoPagosDAL.GetComplementoByOperationId(OperationBookId, OperationId)

        End Function

        Public Function GetComplementoByOperationId2(ByVal OperationId As Integer) As List(Of CLS_Pago)

            Return _ComplementoPagosDAL.GetComplementoByOperationId2(OperationId)

        End Function

        Public Function GetComplementoByOperationId3(ByVal OperationId As Integer) As List(Of CLS_DoctoRelacionado)

            Return _ComplementoPagosDAL.GetComplementoByOperationId3(OperationId)

        End Function

        Public Function GetComplementoByOperationId4(ByVal OperationId As Integer) As List(Of CLS_Impuestos)

            Return _ComplementoPagosDAL.GetComplementoByOperationId4(OperationId)

        End Function

        Public Function GetComplementoByOperationId5(ByVal OperationId As Integer) As List(Of CLS_Retencion)

            Return _ComplementoPagosDAL.GetComplementoByOperationId5(OperationId)

        End Function

        Public Function GetComplementoByOperationId6(ByVal OperationId As Integer) As List(Of CLS_Traslado)

            Return _ComplementoPagosDAL.GetComplementoByOperationId6(OperationId)

        End Function

        ''' <summary>
        ''' Looks up a single Pago by document number through the DAL.
        ''' </summary>
        Public Function GetComplementoByNumDoc(ByVal NumDoc As Integer) As CLS_Pago

            Return _ComplementoPagosDAL.GetComplementoByNumDoc(NumDoc)

        End Function

        ''' <summary>
        ''' Insert and Update come in pairs: without a connection argument the DAL works with the
        ''' ConnectionString set on this class, with one it receives the given connection string.
        ''' The integer returned is the DAL's result.
        ''' </summary>
        Public Function Insert(ByVal RecepcionPagos As CLS_ComplementosPagosInfo) As Integer

            Return _ComplementoPagosDAL.Insert(RecepcionPagos)

        End Function

        Public Function Insert(ByVal RecepcionPagos As CLS_ComplementosPagosInfo, ByVal ConexionDataBase As String) As Integer

            Return _ComplementoPagosDAL.Insert(RecepcionPagos, ConexionDataBase)

        End Function

        Public Function Update(ByVal RecepcionPagos As CLS_ComplementosPagosInfo) As Integer

            Return _ComplementoPagosDAL.Update(RecepcionPagos)

        End Function

        Public Function Update(ByVal RecepcionPagos As CLS_ComplementosPagosInfo, ByVal ConexionDataBase As String) As Integer

            Return _ComplementoPagosDAL.Update(RecepcionPagos, ConexionDataBase)

        End Function

        ''' <summary>
        ''' Writes one Pago. The flag is forwarded unchanged and defaults to False; InsPagoInmediato
        ''' treats the return value as the new Pago key for its related document.
        ''' </summary>
        Public Function Insert2(ByVal Pago As CLS_Pago, Optional Is_eFact_ReceivedCFD As Boolean = False) As Integer

            Return _ComplementoPagosDAL.Insert2(Pago, Is_eFact_ReceivedCFD)

        End Function

        Public Function Insert2(ByVal Pago As CLS_Pago, ByVal ConexionDataBase As String) As Integer

            Return _ComplementoPagosDAL.Insert2(Pago, ConexionDataBase)

        End Function

        Public Function Update2(ByVal Pago As CLS_Pago) As Integer

            Return _ComplementoPagosDAL.Update2(Pago)

        End Function

        Public Function Update2(ByVal Pago As CLS_Pago, ByVal ConexionDataBase As String) As Integer

            Return _ComplementoPagosDAL.Update2(Pago, ConexionDataBase)

        End Function

        ''' <summary>
        ''' Writes one related document; its OperacionId must already hold the key of its Pago, as
        ''' InsPagoInmediato sets it.
        ''' </summary>
        Public Function Insert3(ByVal Doc As CLS_DoctoRelacionado, Optional Is_eFact_ReceivedCFD As Boolean = False) As Integer

            Return _ComplementoPagosDAL.Insert3(Doc, Is_eFact_ReceivedCFD)

        End Function

        Public Function Insert3(ByVal Doc As CLS_DoctoRelacionado, ByVal ConexionDataBase As String) As Integer

            Return _ComplementoPagosDAL.Insert3(Doc, ConexionDataBase)

        End Function

        Public Function Update3(ByVal Doc As CLS_DoctoRelacionado) As Integer

            Return _ComplementoPagosDAL.Update3(Doc)

        End Function

        Public Function Update3(ByVal Doc As CLS_DoctoRelacionado, ByVal ConexionDataBase As String) As Integer

            Return _ComplementoPagosDAL.Update3(Doc, ConexionDataBase)

        End Function

        ''' <summary>
        ''' Writes one tax group of the fourth book; the overloads mirror Insert2 and Insert3.
        ''' </summary>
        Public Function Insert4(ByVal Impuestos As CLS_Impuestos, Optional Is_eFact_ReceivedCFD As Boolean = False) As Integer

            Return _ComplementoPagosDAL.Insert4(Impuestos, Is_eFact_ReceivedCFD)

        End Function

        Public Function Insert4(ByVal Impuestos As CLS_Impuestos, ByVal ConexionDataBase As String) As Integer

            Return _ComplementoPagosDAL.Insert4(Impuestos, ConexionDataBase)

        End Function

        Public Function Update4(ByVal Impuestos As CLS_Impuestos) As Integer

            Return _ComplementoPagosDAL.Update4(Impuestos)

        End Function

        Public Function Update4(ByVal Impuestos As CLS_Impuestos, ByVal ConexionDataBase As String) As Integer

            Return _ComplementoPagosDAL.Update4(Impuestos, ConexionDataBase)

        End Function

        ''' <summary>
        ''' Retention rows of the fifth book, with the same default-connection and
        ''' explicit-connection overloads.
        ''' </summary>
        Public Function Insert5(ByVal Retencion As CLS_Retencion, Optional Is_eFact_ReceivedCFD As Boolean = False) As Integer

            Return _ComplementoPagosDAL.Insert5(Retencion, Is_eFact_ReceivedCFD)

        End Function

        Public Function Insert5(ByVal Retencion As CLS_Retencion, ByVal ConexionDataBase As String) As Integer

            Return _ComplementoPagosDAL.Insert5(Retencion, ConexionDataBase)

        End Function

        Public Function Update5(ByVal Retencion As CLS_Retencion) As Integer

            Return _ComplementoPagosDAL.Update5(Retencion)

        End Function

        Public Function Update5(ByVal Retencion As CLS_Retencion, ByVal ConexionDataBase As String) As Integer

            Return _ComplementoPagosDAL.Update5(Retencion, ConexionDataBase)

        End Function

        ''' <summary>
        ''' Transfer rows of the sixth book, the last level of the hierarchy, again in
        ''' default-connection and explicit-connection overloads.
        ''' </summary>
        Public Function Insert6(ByVal Traslado As CLS_Traslado, Optional Is_eFact_ReceivedCFD As Boolean = False) As Integer

            Return _ComplementoPagosDAL.Insert6(Traslado, Is_eFact_ReceivedCFD)

        End Function

        Public Function Insert6(ByVal Traslado As CLS_Traslado, ByVal ConexionDataBase As String) As Integer

            Return _ComplementoPagosDAL.Insert6(Traslado, ConexionDataBase)

        End Function

        Public Function Update6(ByVal Traslado As CLS_Traslado) As Integer

            Return _ComplementoPagosDAL.Update6(Traslado)

        End Function

        Public Function Update6(ByVal Traslado As CLS_Traslado, ByVal ConexionDataBase As String) As Integer

            Return _ComplementoPagosDAL.Update6(Traslado, ConexionDataBase)

        End Function

        ''' <summary>
        ''' Records an operation paid in one full payment: a Pago row built from the operation, then
        ''' one related document pointing at the operation's own UUID and showing the whole total as
        ''' paid. Returns the Pago key from Insert2. The two inserts are separate calls with no
        ''' shared transaction here, so a failure in Insert3 leaves the Pago row in place.
        ''' </summary>
        Public Function InsPagoInmediato(ByVal Operation As CLS_OperacionInfo) As Integer

            Dim dato As CLS_Pago = New CLS_Pago
            Dim dato2 As CLS_DoctoRelacionado = New CLS_DoctoRelacionado
            Dim PagoId As Integer = 0

            'Pago
            dato.FechaPago = Operation.FechaFactura
            ' The payment date is the invoice date, and form of payment, currency and exchange
            ' rate are copied from the operation, so the payment is dated and valued like the
            ' invoice it settles.
            dato.FormaDePagoP = Operation.FormaPago
            dato.MonedaP = Operation.Moneda
            dato.TipoCambioP = Operation.Paridad
            ' Monto is the full operation total, which is what makes the payment complete.
            dato.Monto = Operation.TotalImporte
            ' Inserted as not yet generated; the comprobante link below comes from the operation's
            ' CFD ids, and UpdatePagoGen can change it later.
            dato.IsGenerated = 0
            dato.RFC = Operation.Receptor.Rfc
            dato.ComprobanteId = Operation.CfdId
            dato.ComprobanteBookId = Operation.CfdBookId
            ' Insert2's result becomes PagoId; it is both the method's return value and the parent
            ' key of the related document below, so whatever the DAL returns flows into both
            ' unchecked.
            PagoId = Insert2(dato, False)

            'DoctoRelacionado
            dato2.OperacionId = PagoId
            ' The related document's OperacionId, set just above, is the new Pago key, which ties
            ' it to the Pago row; IdDocumento, series and folio identify the invoice being paid.
            dato2.IdDocumento = Operation.UUID
            dato2.Serie = Operation.FolioSerie
            dato2.Folio = Operation.FolioNumber
            dato2.MonedaDR = Operation.Moneda
            dato2.TipoCambioDR = Operation.Paridad
            dato2.MetodoDePagoDR = Operation.MetodoPago
            ' Full settlement: with a total of 1160, previous balance and amount paid are both
            ' 1160 and the outstanding balance is 0.
            dato2.ImpSaldoAnt = Operation.TotalImporte
            dato2.ImpPagado = Operation.TotalImporte
            dato2.ImpSaldoInsoluto = 0
            ' Insert3's return value is not used; the method reports only the Pago key.
            Insert3(dato2, False)

            Return PagoId

        End Function

        ''' <summary>
        ''' Produces a stamped payment CFDI for an operation and saves it as a comprobante. Order
        ''' matters: configuration, company and an active certificate are loaded first, then the
        ''' shared connections and transactions are opened, the folio is chosen and registered, the
        ''' comprobante and its RecepcionPagos complement are built for CFDI 3.3 or 4.0, sealed by
        ''' CFDLib, certified by the configured PAC, saved, and the transaction is committed. A
        ''' failure rolls back the open transaction, is written to the bitácora and surfaces as an
        ''' exception prefixed with the method name.
        ''' </summary>
        Public Function CreateCfdWithLorvavexLibrary2(OperacionInfo As CLS_OperacionInfo, Pagos As List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)) As CLS_ComprobanteInfo
            Dim Result As CLS_ComprobanteInfo = Nothing
            ' Declared outside the Try so both catch blocks can see it and roll back whatever
            ' transactions were opened before the failure.
            Dim _CHKConnection As LORVAVEX.PROCNASA.Clases.CLS_CHKConnections = Nothing
            Dim xError As String = String.Empty 'Determina si hubo error en la creación del CFD.
            Try
                Dim _ComprobanteBal As New CLS_ComprobanteBAL
                ' This class's connection string, held by its DAL, is passed to the comprobante,
                ' general config, company, certificate, series and invoice-control business
                ' objects created below.
                _ComprobanteBal.ConnectionString = Me.ConnectionString
                Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
                ' The process working directory is given to the certificate object as its
                ' temporary path and later also holds the factura.xml passed to CFDLib.
                Dim TempPath = Environment.CurrentDirectory '(comentario) se usa para poder generar el nuevo certificado

                ' Both switches are fixed to True in this method, so the invoice-control insert,
                ' the SetAsProcessed step and the comprobante save always run.
                Dim InsertarEnControlDeFolios As Boolean = True
                Dim InsertarEnComprobante As Boolean = True
                Dim _OperacionBal As New CLS_OperacionBAL

                ' InvoiceDate is aligned with FechaFactura before anything else reads the
                ' operation.
                OperacionInfo.InvoiceDate = OperacionInfo.FechaFactura

                ' The client configuration supplies the proxy settings and is passed to the
                ' certificate-expiration and remaining-folio notifications.
                Dim CfdConfig = (New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration).GetConfig()

                ' gGeneralConfig is a shared global; it is loaded here only when nothing has
                ' loaded it yet, so a configuration loaded earlier by another caller is reused as
                ' is.
                If gGeneralConfig Is Nothing Then
                    gGeneralConfig = New CLS_GeneralConfigBAL() With {.ConnectionString = ConnectionString}.LoadGeneralConfiguracion
                End If

                Dim oCompaniaBAL As New CLS_CompaniaBAL() With {.ConnectionString = ConnectionString}
                ' Company data is mandatory: its RFC and name feed the folio-consumption record
                ' and the comprobante's issuer, so a missing record stops the process before any
                ' connection is opened.
                Dim oCompaniaInfo As CLS_CompaniaInfo = oCompaniaBAL.GetCompaniaInfo
                If oCompaniaInfo Is Nothing Then Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
                Dim oCertBAL As New CLS_CertificadoBAL() With {.ConnectionString = ConnectionString,
                                                               .TempPath = TempPath}
                ' The certificate is chosen by the invoice date, not the current date; no active
                ' certificate for that date throws before transactions start.
                Dim oCert As CLS_CertificadoInfo = oCertBAL.GetCertificadoActivo(OperacionInfo.FechaFactura)
                If oCert Is Nothing Then
                    Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
                End If
                ' The key file is restored from the database and kept on the certificate; it
                ' becomes the KeyFile handed to GeneraFacturaEx.
                oCert.ResultKeyFile = oCertBAL.RestoreCertificadoFileFromDb(oCert)
                oCertBAL.NotifyCertificateExpiration(oCert, CfdConfig)

                ' Opens the connections and transactions that the later saves share.
                _CHKConnection = New LORVAVEX.PROCNASA.Clases.CLS_CHKConnections
                _CHKConnection.StartConnectionsAndTransactions()
                ' The reflection check treats the connection object as failed only if every public
                ' property is Nothing; if at least one connection came up, the object is published
                ' through the shared SqlHelper.CHKConnections for the data calls that follow.
                If _CHKConnection.GetType.GetProperties.All(Function(p) (p.GetValue(_CHKConnection)) Is Nothing) Then
                    Throw New Exception("Fallo al intentar conectar a la base de datos.")
                Else
                    'Si se obtuvieron las conexiones ADO para comercial y para Crystal Include
                    SqlHelper.CHKConnections = _CHKConnection
                End If
                'Obtenemos la serie folio que se encuentra pre-seteada en la operación.
                Dim oSerieBal As New CLS_SerieBAL() With {
                    .ConnectionString = ConnectionString}
                ' The series is fetched for the serie and folio preset on the operation; a missing
                ' series throws with the series name in the message.
                Dim SerieInfo As CLS_SerieInfo = oSerieBal.GetSerieFolio(OperacionInfo.FolioSerie, OperacionInfo.FolioNumber, False)
                If SerieInfo Is Nothing Then Throw New Exception(String.Format("La serie especificada en Operacion.FolioSerie no se encontró {0}.", OperacionInfo.FolioSerie))
                'Creamos una instancia del FolioConsumidosBAL para controlar los folios que registran
                Dim oFoliosConsumidos As New CLS_FoliosConsumidos_BAL
                Dim oFoliosConsumidos_Info As CLS_FoliosConsumidos_Info = Nothing
                'Obtenemos los folios disponibles
                Dim oFoliosControlBAL As New CLS_FoliosControlBAL
                Dim oFoliosControlInfo As New CLS_FoliosControlInfo

                'Si es una CFD v3 entonces controlamos los folios comprados, por consiguiente, el control de folios en consecuencia.
                'En caso de seguir con v2.0... no hay control de folios
                If gGeneralConfig.CFDVersion = gGeneralConfig.eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = gGeneralConfig.eCFDVersion.CFDI40 Then
                    oFoliosControlInfo = oFoliosControlBAL.GetFoliosControl()
                    ' The check passes while consumed folios do not exceed purchased ones: 100
                    ' purchased and 100 consumed passes, 101 consumed throws. When it passes, a
                    ' consumption record marked TIMBRADO is created for the company's RFC and
                    ' name, and its Id is used after certification.
                    If oFoliosControlInfo.FolioConsumidos > oFoliosControlInfo.FoliosComprados Then
                        Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar", OperacionInfo.FolioSerie))
                    End If
                    'Creamos el nuevo objeto de FOLIOS_CONSUMIDOS
                    oFoliosConsumidos_Info = oFoliosConsumidos.CreateNewObject(oCompaniaInfo.Rfc,
                                                                               oCompaniaInfo.RazonSocial,
                                                                          "TIMBRADO", String.Empty)

                End If
                '-- Validación si OperacionInfo.FolioNumber es diferente de cero, entonces el folio lo sacamos del número de folio que venga en la opracion sino se utiliza el next folio (según lo que se haya configurado en el control de folios)
                Dim lFolio As Integer
                ' A preset folio wins over the series counter: FolioNumber 57 uses folio 57, while
                ' 0 or a negative value takes SerieInfo.NextFolio.
                If OperacionInfo.FolioNumber > 0 Then
                    lFolio = OperacionInfo.FolioNumber
                Else
                    lFolio = SerieInfo.NextFolio
                End If

                '------------------------------------------------------------------------------------------------------------------------------
                'Actualizamos a última al folio de la factura
                '--Se debe de llamar, independientemente del estado de INSERT_IN_CONTROL_DE_FOLIOS
                'La razón es que en el control de folios a nivel Introflex, se lleva el control de los folios de una serie independientemente de la configuración de INSERT_IN_CONTROL_DE_FOLIOS
                Dim InvoiceControlBAL As New CLS_InvoiceControlBAL With {.ConnectionString = ConnectionString}
                ' The folio is registered in invoice control before the CFDI is built and marked
                ' processed only after the comprobante is saved, so the two calls bracket the
                ' whole stamping step.
                If InsertarEnControlDeFolios Then
                    InvoiceControlBAL.Insert(SerieInfo.Serie, lFolio, SerieInfo.Rfc)
                End If

                ' Decimal places and exchange-rate hiding come from the general configuration;
                ' sealing is switched on, so CFDLib builds the original string and the seal.
                Dim ConfiguracionCFD As New CFDLib.Entities.ConfiguracionEntity
                ConfiguracionCFD.CantidadDecimalesEnCFD = gGeneralConfig.NoDecimalesCFD
                ConfiguracionCFD.HideExchangeRate = gGeneralConfig.HideExchangeRateXML
                'Generamos la cadena original y sellamos el comprobante
                ConfiguracionCFD.SellarComprobante = True
                'Asignamos la llave que viene del BD
                ConfiguracionCFD.IdIntegrator = IIf(gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(gGeneralConfig.IdIntegrador), Funciones.Decodifica_(gGeneralConfig.IdIntegrador))
                ' In production the four credential fields are decoded from the general
                ' configuration; outside production they come from decrypting fixed literals with
                ' CLS_Encryption.AES256_Decrypt.
                ConfiguracionCFD.Konesh_token = If(gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(gGeneralConfig.Konesh_token), LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("KONESH_TEST_TOKEN_PLACEHOLDER"))
                ConfiguracionCFD.Konesh_cuenta = If(gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(gGeneralConfig.Konesh_cuenta), LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt(""))
                ConfiguracionCFD.Konesh_usuario = If(gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(gGeneralConfig.Konesh_usuario), LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt(""))
                ConfiguracionCFD.Konesh_password = If(gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(gGeneralConfig.Konesh_password), LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt(""))
                'Asignamos valores de configuración del proxy
                ConfiguracionCFD.IsProxy = CfdConfig.IsProxy
                ' Proxy server, port, login and password are copied from the client configuration
                ' into the CFDLib settings.
                ConfiguracionCFD.ProxyServer = CfdConfig.ProxyServer
                ConfiguracionCFD.ProxyPort = CfdConfig.ProxyPort
                ConfiguracionCFD.ProxyUser = CfdConfig.ProxyLogin
                ConfiguracionCFD.ProxyPassword = CfdConfig.ProxyPass

                ' For one PAC in production, its credentials are loaded into UsuarioPAC and
                ' PasswordPAC now and their absence throws before the comprobante is built; the
                ' other PACs get their credentials at certification time.
                If gGeneralConfig.CFDIEnProduccion = True AndAlso gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.SOLUCIONFACTIBLE Then
                    Dim oPacCrendentials = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.SOLUCIONFACTIBLE)

                    If oPacCrendentials IsNot Nothing Then
                        ConfiguracionCFD.UsuarioPAC = oPacCrendentials.Username
                        ConfiguracionCFD.PasswordPAC = oPacCrendentials.Password
                    Else
                        Throw New Exception("No se han configurado credenciales de conexión [PAC].")
                    End If
                End If

                ' CFDLib's certificate entity is filled from the stored certificate: active flag,
                ' data, serial number, validity dates and key length.
                Dim Certificado As New CFDLib.Entities.CertificadoEntity
                Certificado.Active = oCert.Active
                Certificado.Data = oCert.Data 'Asignamos los datos del certificado.
                Certificado.SerialNumber = oCert.SerialNumber 'Asignamos el número de serie del certificado.
                Certificado.ValidFrom = oCert.ValidFrom
                Certificado.ValidTo = oCert.ValidTo
                Certificado.PrivateKeyLength = oCert.PrivateKeyLength 'Asignamos el tamaño de llave...
                'Creamos la información de los folios
                Dim Folios As New CFDLib.Entities.FoliosEntity
                ' Series data plus the chosen folio; NextFolio here is lFolio, not the series
                ' counter, so a preset folio is what CFDLib receives.
                With Folios
                    .ApprovalNumber = SerieInfo.ApprovalNumber
                    .ApprovalYear = SerieInfo.ApprovalYear
                    .FirstFolio = SerieInfo.FirstFolio
                    .LastFolio = SerieInfo.LastFolio
                    .NextFolio = lFolio
                    .Rfc = SerieInfo.Rfc
                    .SerialKey = SerieInfo.SerialKey
                    .Serie = SerieInfo.Serie
                End With

                ' Range check on the chosen folio: with LastFolio 500, folio 500 passes and 501
                ' throws.
                If Folios.NextFolio > Folios.LastFolio Then
                    Throw New Exception(String.Format("No hay folios disponibles para la serie [{0}]. Favor de verificar su serie.", SerieInfo.Serie))
                End If
                Dim comprobante As Object = Nothing
                Dim Cfd As CFDLib.Entities.CfdEntity = Nothing
                ' Any version other than 4.0 takes the 3.3 path with RecepcionPagos version 1.0
                ' and the caller's pagos as given; the complement container is created only when
                ' the comprobante lacks one.
                If gGeneralConfig.CFDVersion <> gGeneralConfig.eCFDVersion.CFDI40 Then
                    comprobante = Convert2Comprobante33(OperacionInfo, oCompaniaInfo)
                    If comprobante.Complemento Is Nothing Then comprobante.Complemento = New CFDLib.Entities.Cfd33.Complemento
                    comprobante.Complemento.RecepcionPagos = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_RecepcionPagos() With {.Version = "1.0", .Pagos = Pagos}
                Else
                    ' For 4.0 the comprobante is built by CLS_RecepcionPagosBAL, and the
                    ' complement is version 2.0 with Totales computed from the same pagos list by
                    ' CalcularTotalesImpuestos.
                    Dim pagosBAL As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL With {.ConnectionString = ConnectionString}
                    comprobante = pagosBAL.Convert2Comprobante40(OperacionInfo, oCompaniaInfo)
                    If comprobante.Complemento Is Nothing Then comprobante.Complemento = New CFDLib.Entities.Cfd40.Complemento
                    comprobante.Complemento.RecepcionPagos = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_RecepcionPagos() With {.Version = "2.0", .Totales = pagosBAL.CalcularTotalesImpuestos(Pagos), .Pagos = Pagos}
                End If

                Try
                    ' The certificate's restored key file and the factura.xml path under the
                    ' working directory are handed to CFDLib for sealing.
                    Dim KeyFile = oCert.ResultKeyFile
                    Dim certFile = String.Format("{0}\factura.xml", TempPath)
                    ' Sealing is dispatched on the configured version, 3.3 or 4.0; the environment
                    ' flag tells CFDLib whether it works in production.
                    Select Case gGeneralConfig.CFDVersion
                        Case CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                            Cfd = New CFDLib.CFD33().GeneraFacturaEx(Certificado, Folios, comprobante, KeyFile, certFile, ConfiguracionCFD, gGeneralConfig.CFDIEnProduccion)
                        Case CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                            Cfd = New CFDLib.CFD40().GeneraFacturaEx(Certificado, Folios, comprobante, KeyFile, certFile, ConfiguracionCFD, gGeneralConfig.CFDIEnProduccion)
                    End Select
                    ' The generated Cfd takes its date from the comprobante, which on the 3.3 path
                    ' Convert2Comprobante33 sets from the server clock.
                    Cfd.Fecha = comprobante.Fecha
                    If (gGeneralConfig.CFDVersion = gGeneralConfig.eCFDVersion.CFDI33 OrElse
                        gGeneralConfig.CFDVersion = gGeneralConfig.eCFDVersion.CFDI40) Then

                        ' A fresh CFD33 or CFD40 object, held as Object, does the certification;
                        ' the calls below are late bound, so their names must match CFDLib at run
                        ' time.
                        Dim _ObjCFD As Object = Nothing
                        Select Case gGeneralConfig.CFDVersion
                            Case CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                                _ObjCFD = New CFDLib.CFD33
                            Case CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                                _ObjCFD = New CFDLib.CFD40
                        End Select

                        ' Certification is dispatched on the configured PAC: each case loads that
                        ' PAC's credentials, passes the sealed Cfd with the comprobante and
                        ' settings, and replaces Cfd with the certified result. The send argument
                        ' combines the production flag with the general configuration's send
                        ' setting through non-short-circuit And, so both must be True.
                        Select Case gGeneralConfig.PSECFDI
                            Case CLS_GeneralConfigInfo.ePSECFDI.EDICOM
                                Dim PacCredentials = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.EDICOM)
                                Cfd = _ObjCFD.CertifyInvoiceWithEdicom(comprobante, Cfd, ConfiguracionCFD,
                                                           PacCredentials.UserName,
                                                           PacCredentials.Password,
                                                           gGeneralConfig.CFDIEnProduccion And gGeneralConfig.SendCFDIToMinetra,
                                                           CONFIG.LicenseCode, CONFIG.ProjectCode)

                            Case CLS_GeneralConfigInfo.ePSECFDI.ECODEX
                                Dim PacCredentials = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.ECODEX)
                                Cfd = _ObjCFD.CertifyInvoiceWithEcodexEx(comprobante, Cfd, ConfiguracionCFD,
                                                                       PacCredentials.UserName,
                                                                       PacCredentials.Password,
                                                                       gGeneralConfig.CFDIEnProduccion And gGeneralConfig.SendCFDIToMinetra, CONFIG.LicenseCode, CONFIG.ProjectCode)

                            Case CLS_GeneralConfigInfo.ePSECFDI.KONESH
                                Dim PacCredentials = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.KONESH)
                                Cfd = _ObjCFD.CertifyInvoiceWithKonesh(comprobante, Cfd, ConfiguracionCFD,
                                                           PacCredentials.UserName,
                                                           PacCredentials.Password,
                                                           gGeneralConfig.CFDIEnProduccion And gGeneralConfig.SendCFDIToMinetra, CONFIG.LicenseCode, CONFIG.ProjectCode)

                            Case CLS_GeneralConfigInfo.ePSECFDI.SOLUCIONFACTIBLE
                                Dim PacCredentials = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.SOLUCIONFACTIBLE)
                                Cfd = _ObjCFD.CertifyInvoiceWithSolucionFactible(comprobante, Cfd, ConfiguracionCFD,
                                                           PacCredentials.UserName,
                                                           PacCredentials.Password,
                                                           gGeneralConfig.CFDIEnProduccion And gGeneralConfig.SendCFDIToMinetra, CONFIG.LicenseCode, CONFIG.ProjectCode)
                            Case CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                                Dim PacCredentials = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital)
                                Cfd = _ObjCFD.CertifyInvoiceWithComercioDigitalHTML(comprobante, Cfd, ConfiguracionCFD,
                                                           PacCredentials.UserName, PacCredentials.Password,
                                                           gGeneralConfig.CFDIEnProduccion And gGeneralConfig.SendCFDIToMinetra, CONFIG.LicenseCode, CONFIG.ProjectCode)
                            Case CLS_GeneralConfigInfo.ePSECFDI.INVOICEONE
                                Dim PacCredentials = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.INVOICEONE)
                                Cfd = _ObjCFD.CertifyInvoiceWithInvoiceOne(comprobante, Cfd, ConfiguracionCFD,
                                                           PacCredentials.UserName, PacCredentials.Password,
                                                           gGeneralConfig.CFDIEnProduccion And gGeneralConfig.SendCFDIToMinetra, CONFIG.LicenseCode, CONFIG.ProjectCode)
                            ' An unconfigured PAC value throws, with the value appended to the
                            ' message, before anything is saved.
                            Case Else
                                Throw New Exception("No se han configurado el PAC para " & gGeneralConfig.PSECFDI)
                        End Select
                    End If
                    'Actualizamos el folio consumido
                    If oFoliosConsumidos_Info IsNot Nothing AndAlso oFoliosConsumidos_Info.Id > 0 Then
                        ' The consumption record created earlier is updated with the PAC and the
                        ' stamp UUID, or an empty UUID when Cfd is Nothing; records with Id 0 or
                        ' less are left alone.
                        oFoliosConsumidos.UpdateObject(oFoliosConsumidos_Info.Id, gGeneralConfig.PSECFDI, If(Cfd Is Nothing, String.Empty, Cfd.TimbreFiscalDigital.UUID))
                    End If
                    ' Without a certified Cfd the method throws instead of saving; with one, a
                    ' CLS_ComprobanteInfo is built from the CFDI, the comprobante, the operation
                    ' and the series.
                    If Cfd IsNot Nothing Then
                        ComprobanteInfo = New CLS_ComprobanteInfo
                        With ComprobanteInfo
                            .CertificateSerialNumber = Cfd.NoCertificado
                            .CFDXML = Cfd.CFDXML.Trim() 'Se decodificará y escribirá el XML más adelante.
                            .DigitalSeal = Cfd.Sello
                            .FolioApprovalNumber = Cfd.ApprovalNumber
                            .FolioApprovalYear = Cfd.ApprovalYear
                            .FolioSeries = Cfd.Serie
                            .FolioNumber = Cfd.Folio
                            .OriginalString = Cfd.CadenaOriginal
                            .Version = Cfd.Version
                            .InvoiceDate = comprobante.Fecha
                            .ReceptorRfc = comprobante.Receptor.Rfc
                            .ReceptorName = comprobante.Receptor.Nombre
                            .EmisorRFC = comprobante.Emisor.Rfc
                            .EmisorName = comprobante.Emisor.Nombre
                            .Email = OperacionInfo.Receptor.Email
                            .SubTotal = OperacionInfo.Subtotal
                            .Iva = OperacionInfo.TotalIva
                            .Total = OperacionInfo.TotalImporte
                            .IsCancelled = False
                            .IsSent = False
                            .OperationType = OperacionInfo.TipoComprobante.Id
                            ' Book id and series id come from the series, while OperationId is the
                            ' operation's own id.
                            .OperationBookId = SerieInfo.BookId
                            .OperationId = OperacionInfo.Id
                            .SerieId = SerieInfo.Id
                            .Impresiones = OperacionInfo.Impresiones
                            .IsEspecial = OperacionInfo.IsEspecial
                            ' Paid is a case-insensitive match on the payment terms: "Contado" or
                            ' "CONTADO" gives True, anything else False.
                            .IsPaid = String.Compare(OperacionInfo.CondicionesPago, "CONTADO", True) = 0
                            .NumeroControl = OperacionInfo.NumeroControl
                            .NumeroOrden = OperacionInfo.NumeroOrden
                            .NumeroRemision = OperacionInfo.NumeroRemision
                            .Moneda = OperacionInfo.Moneda
                            .Paridad = OperacionInfo.Paridad
                            .UUID = Cfd.TimbreFiscalDigital.UUID
                            .FechaTimbrado = Cfd.TimbreFiscalDigital.FechaTimbrado
                            ' For the four listed versions the PAC value is copied to the
                            ' comprobante through one case per known PAC; a PAC with no case
                            ' leaves .PSECFDI at its default.
                            If gGeneralConfig.CFDVersion = gGeneralConfig.eCFDVersion.CFDI22 _
                            Or gGeneralConfig.CFDVersion = gGeneralConfig.eCFDVersion.CFDI32 _
                            Or gGeneralConfig.CFDVersion = gGeneralConfig.eCFDVersion.CFDI33 _
                            Or gGeneralConfig.CFDVersion = gGeneralConfig.eCFDVersion.CFDI40 Then
                                Select Case gGeneralConfig.PSECFDI
                                    Case CLS_GeneralConfigInfo.ePSECFDI.EDICOM
                                        .PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.EDICOM
                                    Case CLS_GeneralConfigInfo.ePSECFDI.ECODEX
                                        .PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.ECODEX
                                    Case CLS_GeneralConfigInfo.ePSECFDI.KONESH
                                        .PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.KONESH
                                    Case CLS_GeneralConfigInfo.ePSECFDI.SOLUCIONFACTIBLE
                                        .PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.SOLUCIONFACTIBLE
                                    Case CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                                        .PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                                    Case CLS_GeneralConfigInfo.ePSECFDI.FINKOK
                                        .PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.FINKOK
                                    Case CLS_GeneralConfigInfo.ePSECFDI.PRODIGIA
                                        .PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.PRODIGIA
                                    Case CLS_GeneralConfigInfo.ePSECFDI.INVOICEONE
                                        .PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.INVOICEONE
                                    Case Else
                                End Select
                            End If
                        End With

                        ' The save result must be positive; zero or less throws with the folio
                        ' number and a line break in the message, which sends control to the
                        ' rollback below.
                        If InsertarEnComprobante = True Then
                            Dim oComprobanteBAL As New CLS_ComprobanteBAL
                            oComprobanteBAL.ConnectionString = ConnectionString
                            If oComprobanteBAL.Save(ComprobanteInfo) <= 0 Then
                                Throw New Exception(String.Format("No se ha podido guardar en la tabla de comprobantes el folio: {0}{1}Favor de hacer la importación del recibo.", lFolio, vbCrLf))
                            End If
                            'Actualizamos a ''PROCESADO' la serie que se usará.
                            If InsertarEnControlDeFolios Then
                                ' After a successful save the folio is marked processed, then the
                                ' shared transaction is committed, and only after the commit are
                                ' the remaining folios of the series reported through
                                ' NotifyCantidadFolios.
                                InvoiceControlBAL.SetAsProcessed(SerieInfo.Serie, lFolio, SerieInfo.Rfc)
                            End If
                            _CHKConnection.CloseWithCommit()
                            'Actualizamos el número de folios restantes para la serie actual en la BD.
                            '*OPCIONAL*
                            oSerieBal.NotifyCantidadFolios(lFolio, SerieInfo, CfdConfig)
                        End If
                        ' Result is assigned only here, after the save and commit, so a normal
                        ' return carries the built ComprobanteInfo.
                        Result = ComprobanteInfo
                    Else
                        Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")
                    End If
                Catch ex As Exception
                    ' The inner handler rolls back only while the ebook transaction and its
                    ' connection still exist, and ignores errors from the rollback itself so the
                    ' original exception is what propagates.
                    If _CHKConnection IsNot Nothing AndAlso _CHKConnection.TransactionEbook IsNot Nothing AndAlso _CHKConnection.TransactionEbook.Connection IsNot Nothing Then
                        Try
                            _CHKConnection.CloseWithRollBack()
                        Catch ex2 As Exception
                            'Ya no tiene caso hacer algo más
                        End Try
                    End If
                    Throw ex
                End Try
            Catch ex As Exception
                ' The outer handler also receives failures raised before the inner Try, such as a
                ' missing certificate or series, and rolls back under the same guard.
                If _CHKConnection IsNot Nothing AndAlso _CHKConnection.TransactionEbook IsNot Nothing AndAlso _CHKConnection.TransactionEbook.Connection IsNot Nothing Then
                    _CHKConnection.CloseWithRollBack()
                End If
                ' The message is pushed to the bitácora under the COMPROBANTE module as an error;
                ' a logging failure is swallowed so it cannot hide the original error.
                Dim Bitacora As New CLS_Bitacora
                Try
                    Bitacora.PushBitacora(CLS_BitacoraInfo.eModules.COMPROBANTE, CLS_BitacoraInfo.eType.Errorr, ex.Message)
                Catch ex1 As Exception
                    'No hay nada más que hacer que haya huido el error al guardar en bitácora
                End Try
                ' The caller receives a new exception whose message holds this method's name, the
                ' original message and its stack trace.
                Throw New Exception(String.Format("CreateCfdWithLORVAVEXLibrary2: {0} {1}", ex.Message, ex.StackTrace))
            End Try

            Return Result
        End Function

        ''' <summary>
        ''' Builds a CFDI 3.3 comprobante of type P from a payment operation and the issuing
        ''' company. It reads the operation's postal code, receptor and first detail line, so the
        ''' operation needs ExpedidoEn, Receptor and at least one Detalle entry, as
        ''' CreateOperacionPago provides. Taxes are left empty, and the payment itself is attached
        ''' afterwards by CreateCfdWithLorvavexLibrary2 as the RecepcionPagos complement. Errors are
        ''' written to the console and rethrown with a prefix.
        ''' </summary>
        Public Function Convert2Comprobante33(OperacionInfo As CLS_OperacionInfo, EmisorInfo As CLS_CompaniaInfo) As CFDLib.Entities.Cfd33.Comprobante
            Dim comprobante As CFDLib.Entities.Cfd33.Comprobante = Nothing
            Try
                'Al llamar a este método ya se le asignó un ID a cada concepto de la operacion
                If OperacionInfo Is Nothing Then
                    Throw New Exception("No recibí un objeto OperacionInfo")
                End If

                Dim _comprobante As New CFDLib.Entities.Cfd33.Comprobante

                With _comprobante
                    ' Version is set only when the configuration is CFDI 3.3; for other versions
                    ' the entity keeps its default.
                    Select Case gGeneralConfig.CFDVersion
                        Case gGeneralConfig.eCFDVersion.CFDI33
                            .Version = "3.3"
                        'Se corrige el error cuando se quiere emitir un comprobante de pago desde la pantalla de importar pago. Estaba con fecha y hora del día 01/01/1700 00:00:00
                        'Dentro de estelibro pueden existir registros con la versión anterior a Abril 2022 y las nuevas versiones ya que los complementos de pago funcionan para ambos casos. Si se toma la fecha de la operación en lugar del reloj del servidor, Primero con la versión 3.3 se generarían complementos de pagos retroactivos a la versión 4.0 que no dejarían facturar el complemento de pago normal con CFDI. Y el receptor podría decir que no tiene toda la información conforme a las leyes aduaneras lo cual sería irreparable.
                    End Select

                    Dim FechaReloj As DateTime = DateAndTime.Now
                    ' The server clock is truncated to whole seconds: 10:15:30.742 becomes
                    ' 10:15:30.
                    .Fecha = New DateTime(FechaReloj.Year, FechaReloj.Month, FechaReloj.Day, FechaReloj.Hour, FechaReloj.Minute, FechaReloj.Second)
                    .SubTotal = OperacionInfo.Subtotal
                    .Moneda = OperacionInfo.Moneda
                    ' SubTotal, currency and total come straight from the operation;
                    ' CreateOperacionPago sets them to 0, XXX and 0.
                    .Total = OperacionInfo.TotalImporte
                    .TipoDeComprobante = "P"
                    ' LugarExpedicion is the trimmed postal code of ExpedidoEn, which must not be
                    ' Nothing.
                    .LugarExpedicion = OperacionInfo.ExpedidoEn.CodigoPostal.Trim

                    ' Incluyendo los cfdis relacionados si es que existen
                    .CfdiRelacionados = New CFDLib.Entities.Cfd33.CfdiRelacionados

                    ' Relations are written only when both the relation type and the UUID list are
                    ' present; otherwise the CfdiRelacionados created above stays empty.
                    If OperacionInfo.TipoRelacionCFDIRelacionado IsNot Nothing AndAlso
                        OperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then
                        .CfdiRelacionados.TipoRelacion = OperacionInfo.TipoRelacionCFDIRelacionado.Trim

                        If OperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then
                            Dim cfdiRelations As New List(Of CFDLib.Entities.Cfd33.CfdiRelacionado)
                            Dim uuids As New List(Of String)

                            ' The UUID list is comma separated and each entry trimmed: "A1, B2"
                            ' gives two relations, A1 and B2.
                            uuids = OperacionInfo.UUIDCFDIRelacionado.Split(",").ToList
                            For Each uuid In uuids
                                cfdiRelations.Add(New CFDLib.Entities.Cfd33.CfdiRelacionado With {
                                                  .UUID = uuid.Trim})
                            Next

                            .CfdiRelacionados.CfdiRelacionado = cfdiRelations
                        End If
                    End If

                    ' Datos del emisor
                    .Emisor = New CFDLib.Entities.Cfd33.Emisor
                    ' Issuer RFC comes from the company record and the regime from the general
                    ' configuration, trimmed; the name is set only when the company has one.
                    .Emisor.Rfc = EmisorInfo.Rfc
                    .Emisor.RegimenFiscal = gGeneralConfig.RegimenFiscal.Trim
                    If EmisorInfo.RazonSocial IsNot Nothing Then
                        .Emisor.Nombre = EmisorInfo.RazonSocial
                    End If

                    ' Datos del receptor
                    .Receptor = New CFDLib.Entities.Cfd33.Receptor
                    ' Receptor RFC and name are trimmed; the RFC must be set, while name, fiscal
                    ' residence and tax id are copied only when present.
                    .Receptor.Rfc = OperacionInfo.Receptor.Rfc.Trim

                    If OperacionInfo.Receptor.RazonSocial IsNot Nothing Then
                        .Receptor.Nombre = OperacionInfo.Receptor.RazonSocial.Trim
                    End If

                    If OperacionInfo.ResidenciaFiscal IsNot Nothing Then
                        .Receptor.ResidenciaFiscal = OperacionInfo.ResidenciaFiscal.Trim
                    End If

                    If OperacionInfo.NumRegIdTrib IsNot Nothing Then
                        .Receptor.NumRegIdTrib = OperacionInfo.NumRegIdTrib
                    End If

                    ' UsoCFDI is taken from the operation; CreateOperacionPago uses P01.
                    .Receptor.UsoCFDI = OperacionInfo.UsoCFDI  '"P01"
                    .Conceptos = New CFDLib.Entities.Cfd33.Conceptos
                    .Conceptos.Concepto = New List(Of CFDLib.Entities.Cfd33.Concepto)
                    ' No tax block is emitted at the comprobante level.
                    .Impuestos = Nothing
                    'Ahora recorremos el detalle
                    Dim ConceptoCfd As New CFDLib.Entities.Cfd33.Concepto
                    ' Only the first detail line becomes a concept; further lines are ignored and
                    ' an empty Detalle fails here.
                    ConceptoCfd.ClaveProdServ = OperacionInfo.Detalle(0).ClaveProdServ ' Determinamos el valor adecuado para esta clave
                    ConceptoCfd.Cantidad = OperacionInfo.Detalle(0).Cantidad
                    ConceptoCfd.ClaveUnidad = OperacionInfo.Detalle(0).ClaveUnidad
                    ConceptoCfd.Descripcion = OperacionInfo.Detalle(0).Descripcion
                    ConceptoCfd.ValorUnitario = OperacionInfo.Detalle(0).ValorUnitario
                    ConceptoCfd.Importe = OperacionInfo.Detalle(0).Importe
                    .Conceptos.Concepto.Add(ConceptoCfd)
                End With

                comprobante = _comprobante
            Catch ex As Exception
                ' The message carries the CLS_OperacionBAL prefix and is printed to the console
                ' before being rethrown as a new exception with that message.
                Dim msg = String.Format("CLS_OperacionBAL.Convert2Comprobante33: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

            Return comprobante
        End Function

        ''' <summary>
        ''' Copies stored pagos into CFDLib RecepcionPagos objects level by level: each Pago with
        ''' its related documents and tax groups, and each tax group with its retentions and
        ''' transfers, keeping the input order. For Each over Nothing throws in Visual Basic, so
        ''' every Pago needs Documentos and Impuestos lists and every tax group needs Retenciones
        ''' and Traslados lists, even empty ones; GetListPagosFromXML assigns these lists only when
        ''' it found matching rows.
        ''' </summary>
        Public Function ConvertPagotoCFDPago(PagoList As List(Of EntityObjects.Complementos.CLS_Pago)) As List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)
            Dim ListCFDPago As New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)
            For Each pago In PagoList
                Dim CFDPAGO As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago
                ' Payment-level fields are copied one to one, including the bank, account and
                ' payment-chain fields.
                CFDPAGO.FechaPago = pago.FechaPago
                CFDPAGO.FormaDePagoP = pago.FormaDePagoP
                CFDPAGO.MonedaP = pago.MonedaP
                CFDPAGO.TipoCambioP = pago.TipoCambioP
                CFDPAGO.Monto = pago.Monto
                CFDPAGO.NumOperacion = pago.NumOperacion
                CFDPAGO.RfcEmisorCtaOrd = pago.RfcEmisorCtaOrd
                CFDPAGO.NomBancoOrdExt = pago.NomBancoOrdExt
                CFDPAGO.CtaOrdenante = pago.CtaOrdenante
                CFDPAGO.RfcEmisorCtaBen = pago.RfcEmisorCtaBen
                CFDPAGO.CtaBeneficiario = pago.CtaBeneficiario
                CFDPAGO.TipoCadPago = pago.TipoCadPago
                CFDPAGO.CertPago = pago.CertPago
                CFDPAGO.CadPago = pago.CadPago
                CFDPAGO.SelloPago = pago.SelloPago

                'Lista Docs Relacionados
                CFDPAGO.Documentos = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado)
                ' Related documents keep their order and carry series, folio, currency, exchange
                ' rate, method, installment number and the three balance amounts.
                For Each doc In pago.Documentos
                    Dim docCFD As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado
                    docCFD.IdDocumento = doc.IdDocumento
                    docCFD.Serie = doc.Serie
                    docCFD.Folio = doc.Folio
                    docCFD.MonedaDR = doc.MonedaDR
                    docCFD.TipoCambioDR = doc.TipoCambioDR
                    docCFD.MetodoDePagoDR = doc.MetodoDePagoDR
                    docCFD.NumParcialidad = doc.NumParcialidad
                    docCFD.ImpSaldoAnt = doc.ImpSaldoAnt
                    docCFD.ImpPagado = doc.ImpPagado
                    docCFD.ImpSaldoInsoluto = doc.ImpSaldoInsoluto
                    CFDPAGO.Documentos.Add(docCFD)
                Next

                'Lista Impuestos
                CFDPAGO.Impuestos = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos)
                ' Each tax group becomes one CFDLib tax entry with its two totals, followed by its
                ' own retention and transfer lists built in the loops below.
                For Each imp In pago.Impuestos
                    Dim impcfd As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos
                    impcfd.TotalImpuestosRetenidos = imp.TotalImpuestosRetenidos
                    impcfd.TotalImpuestosTrasladados = imp.TotalImpuestosTrasladados

                    Dim rLst As New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion)
                    ' Retentions carry tax and amount only.
                    For Each ret In imp.Retenciones
                        Dim rcfd As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion
                        rcfd.Impuesto = ret.Impuesto
                        rcfd.Importe = ret.Importe
                        rLst.Add(rcfd)
                    Next
                    '------------------------

                    Dim tLst As New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado)
                    ' Transfers also carry factor type and rate or quota.
                    For Each trn In imp.Traslados
                        Dim rcfd As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado
                        rcfd.Impuesto = trn.Impuesto
                        rcfd.TipoFactor = trn.TipoFactor
                        rcfd.TasaOCuota = trn.TasaOCuota
                        rcfd.Importe = trn.Importe
                        tLst.Add(rcfd)
                    Next
                    '------------------------

                    impcfd.Retenciones = rLst
                    impcfd.Traslados = tLst
                    CFDPAGO.Impuestos.Add(impcfd)
                Next
                ' The finished Pago joins the result only after all its nested lists are built.
                ListCFDPago.Add(CFDPAGO)

            Next
            Return ListCFDPago
        End Function

        ''' <summary>
        ''' Builds an in-memory payment operation ready for Convert2Comprobante33, making sure a
        ''' series named PAG exists for it. It keeps a PAG series whose comprobante type is a
        ''' payment; if there is none, it creates and saves one when a payment comprobante type is
        ''' found. The operation gets the series and its next folio, zero amounts, the receptor data
        ''' passed in and one fixed detail line. The operation itself is not saved here.
        ''' </summary>
        Public Function CreateOperacionPago(CodigoPostal As String, RFC As String, RazonSocial As String, ResidenciaFiscal As String, NumRegIdTrib As String, UUIDCFDIRelacionado As String) As CLS_OperacionInfo
            Dim Pago As New CLS_OperacionInfo
            Dim pagoSerie As New CLS_SerieInfo

            Dim SerieBal As New CLS_SerieBAL

            ' Every series is checked and the last PAG series whose comprobante type has TipoCfd
            ' Pago is kept; each PAG candidate costs one GetTipoComprobante call.
            For Each Serie In SerieBal.GetSeries()
                If Serie.Serie = "PAG" Then
                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(Serie.OperationType).TipoCfd = TypeCFD.Pago Then
                        pagoSerie = Serie
                    End If
                End If
            Next

            ' In Visual Basic a Nothing string equals an empty string, so a CLS_SerieInfo whose
            ' Serie was never set also counts as not found.
            If pagoSerie.Serie = "" Then
                Dim tipoOpBal As New CLS_TipoOperacionBAL
                ' The operation type for payments is required here; if GetTipoOperacionByTypeCFD
                ' returns Nothing, reading its Id throws.
                Dim tipoOpInfo As CLS_TipoOperacionInfo = tipoOpBal.GetTipoOperacionByTypeCFD(TypeCFD.Pago)
                Dim tcBal As New CLS_TipoComprobanteBAL
                Dim tcInfo As New CLS_TipoComprobanteInfo
                tcInfo.TipoOperacion = tipoOpInfo.Id
                tcInfo.TipoCfd = TypeCFD.Pago

                ' FindBy looks for comprobante types matching that operation type and TipoCfd
                ' Pago; with no match the series is not created and the operation below gets the
                ' blank serie.
                Dim filterResult = tcBal.FindBy(tcInfo)

                If filterResult.Count > 0 Then
                    ' The new series starts at folio 1 and uses the first matching comprobante
                    ' type.
                    pagoSerie.Serie = "PAG"
                    pagoSerie.NextFolio = 1
                    pagoSerie.OperationType = filterResult(0).Id
                    pagoSerie.Active = True
                    pagoSerie.IsRetencion = False
                    pagoSerie.TimbraFactura = "1"
                    pagoSerie.OmitirFactura = False

                    pagoSerie.Folios = New List(Of CLS_FoliosInfo)

                    ' One folio range from 1 to 9999999 is attached, with the approval and key
                    ' values fixed here.
                    pagoSerie.Folios.Add(New CLS_FoliosInfo With {
                                                 .ApprovalNumber = 1234,
                                                 .ApprovalYear = 2017,
                                                 .FirstFolio = 1,
                                                 .LastFolio = 9999999,
                                                 .SerialKey = "ABCD"})

                    ' Saving happens before the operation is built, so the series exists even if
                    ' the caller never stamps the payment.
                    SerieBal.Save(pagoSerie)
                End If
            End If

            ' The operation date is the current time; FolioNumber is the series' next folio, so
            ' CreateCfdWithLorvavexLibrary2 uses it as a preset folio whenever it is above 0.
            Pago.FechaFactura = DateAndTime.Now
            Pago.FolioNumber = pagoSerie.NextFolio
            Pago.FolioSerie = pagoSerie.Serie
            Pago.Subtotal = 0
            ' Amounts are zero and currency is XXX, the ISO 4217 code for no currency; the payment
            ' values themselves go into the RecepcionPagos complement.
            Pago.Moneda = "XXX"
            Pago.TotalImporte = 0
            Pago.TipoComprobante = New CLS_TipoComprobanteInfo
            ' TipoComprobante is a new object whose only set value is TipoOperacion.Nomina;
            ' CreateCfdWithLorvavexLibrary2 reads its Id for OperationType.
            Pago.TipoComprobante.TipoOperacion = TipoOperacion.Nomina
            Pago.ExpedidoEn = New CLS_SurcursalInfo
            Pago.ExpedidoEn.CodigoPostal = CodigoPostal

            ' A relation is added only for a non-empty UUID list; a Nothing argument compares
            ' equal to empty in Visual Basic and is skipped. The list keeps its comma-separated
            ' form for Convert2Comprobante33 to split.
            If UUIDCFDIRelacionado <> "" Then
                Pago.TipoRelacionCFDIRelacionado = "04"
                Pago.UUIDCFDIRelacionado = UUIDCFDIRelacionado
            End If

            Pago.Receptor = New CLS_ClienteInfo
            ' Receptor RFC and name are stored as given; Convert2Comprobante33 trims them later
            ' and needs the RFC to be set.
            Pago.Receptor.Rfc = RFC
            Pago.Receptor.RazonSocial = RazonSocial
            Pago.ResidenciaFiscal = ResidenciaFiscal
            Pago.NumRegIdTrib = NumRegIdTrib


            Pago.UsoCFDI = "P01"
            Pago.Detalle = New List(Of CLS_OperacionDetalleInfo)
            ' The single detail line is the one Convert2Comprobante33 turns into the sole concept:
            ' quantity 1, unit ACT, description Pago, and zero value and amount.
            Pago.Detalle.Add(New CLS_OperacionDetalleInfo With {
                            .ClaveProdServ = "84111506",
                            .Cantidad = 1,
                            .ClaveUnidad = "ACT",
                            .Descripcion = "Pago",
                            .ValorUnitario = 0,
                            .Importe = 0})

            Return Pago
        End Function

        ''' <summary>
        ''' Hands the UUIDs string and the three field-name sets for master, Pago and
        ''' related-document columns to the DAL and returns its DataTable.
        ''' </summary>
        Public Function GetPagosDtByUUIDs(ByVal UUIDs As String,
                                           ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames,
                                           ByVal FieldsPago As CLS_Pago.FieldNames,
                                           ByVal FieldsDocto As CLS_DoctoRelacionado.FieldNames) As DataTable
            Return _ComplementoPagosDAL.GetPagosDtByUUIDs(UUIDs, FieldsMaestra, FieldsPago, FieldsDocto)
        End Function

        ''' <summary>
        ''' This variant names a table that holds the UUIDs and works on the caller's SqlConnection,
        ''' passed ByRef so the DAL can hand back a different connection object.
        ''' </summary>
        Public Function GetPagosDtByUUIDs2(ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames,
                                           ByVal FieldsPago As CLS_Pago.FieldNames,
                                           ByVal FieldsDocto As CLS_DoctoRelacionado.FieldNames,
                                           ByVal TableNameUUIDs As String,
                                           ByRef Connection As SqlClient.SqlConnection) As DataTable
            Return _ComplementoPagosDAL.GetPagosDtByUUIDs2(FieldsMaestra, FieldsPago, FieldsDocto, TableNameUUIDs, Connection)
        End Function

        ''' <summary>
        ''' Same field-name inputs without a UUID table, returning the DAL's calculated result on
        ''' the caller's connection.
        ''' </summary>
        Public Function GetPagosDtByUUIDsCalculado(ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames,
                                        ByVal FieldsPago As CLS_Pago.FieldNames,
                                        ByVal FieldsDocto As CLS_DoctoRelacionado.FieldNames,
                                           ByRef Connection As SqlClient.SqlConnection) As DataTable
            Return _ComplementoPagosDAL.GetPagosDtByUUIDsCalculado(FieldsMaestra, FieldsPago, FieldsDocto, Connection)
        End Function

        ''' <summary>
        ''' Reads every Pago of a CFDI payment XML into CLS_Pago entities with their related
        ''' documents, tax groups, retentions and transfers. The XML is loaded into a DataSet, and
        ''' rows are joined back to their parents through the _Id columns that DataSet.ReadXml adds
        ''' for nested elements. Returns an empty list when the XML has no Pago rows.
        ''' </summary>
        Public Function GetListPagosFromXML(ByVal FileName As String, ByVal esArchivo As Boolean) As List(Of CLS_Pago)
            Dim CompPagoInfo As New CLS_ComplementosPagosInfo
            Dim PagosInfo As New CLS_Pago
            Dim CompPagos_BAL As New CLS_ComplementosPagosBAL
            Dim Comprobante As New CLS_ComprobanteInfo
            Dim ListaPagosInfo As New List(Of CLS_Pago)
            Dim PagoInfo As New CLS_Pago
            Dim DocRelInfo As New CLS_DoctoRelacionado
            Dim ListDocRelInfo As New List(Of CLS_DoctoRelacionado)
            Dim ImpuestosInfo As New List(Of CLS_Impuestos)
            Dim RetencionesInfo As New List(Of CLS_Retencion)
            Dim TrasladosInfo As New List(Of CLS_Traslado)

            ' With esArchivo True the argument is a file path read through
            ' CLS_ImportCFDBAL.ReadTextFile; otherwise it already holds the XML text.
            If (esArchivo) Then
                Comprobante.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FileName, Nothing)
            Else
                Comprobante.CFDXML = FileName 'el properti es XML y se le asigna el contenido del archivo
            End If

            Dim AddendaBAL As New CLS_AddendaBAL
            ' The comprobante's XML goes through RemoveAddendaNode and then ConservarPagos before
            ' parsing; both work on the same CLS_ComprobanteInfo, whose CFDXML is read afterwards.
            AddendaBAL.RemoveAddendaNode(Comprobante)

            '--Llamanado una clase para parsear el XML leído
            Dim XMLIO As New CLS_IoXMLBAL
            XMLIO.ConservarPagos(Comprobante)

            Dim lReader As New StringReader(Comprobante.CFDXML)
            Dim DSet As New DataSet
            ' ReadXml infers one table per element name, such as Pago, DoctoRelacionado,
            ' Impuestos, Retenciones, Retencion, Traslados and Traslado, and links nested rows to
            ' their parent through generated columns like Pago_Id and Impuestos_Id; the loops
            ' below rely on those columns.
            DSet.ReadXml(lReader)
            ' Without a Pago table or rows the loop is skipped and the empty list is returned.
            If DSet IsNot Nothing AndAlso DSet.Tables.Contains("Pago") AndAlso DSet.Tables("Pago").Rows.Count > 0 Then
                'En el DataSet DSET se encuentra todo el XML parseado
                'Se recorre el datatable de Pago
                For Each dRow As DataRow In DSet.Tables("Pago").Rows
                    ' A new CLS_Pago per row; every Pago also receives the RFC from the first
                    ' Emisor row, so the XML must contain an Emisor element.
                    PagoInfo = New CLS_Pago
                    ' Each attribute is read only when its column exists, since the inferred
                    ' schema has columns only for attributes present somewhere in the document;
                    ' the CBool of the ToString just turns the Contains result back into a
                    ' Boolean.
                    If (CBool(DSet.Tables("Pago").Columns.Contains("FechaPago").ToString)) Then PagoInfo.FechaPago = dRow.Item("FechaPago").ToString
                    If (CBool(DSet.Tables("Pago").Columns.Contains("FormaDePagoP").ToString)) Then PagoInfo.FormaDePagoP = dRow.Item("FormaDePagoP").ToString
                    If (CBool(DSet.Tables("Pago").Columns.Contains("MonedaP").ToString)) Then PagoInfo.MonedaP = dRow.Item("MonedaP").ToString
                    If (CBool(DSet.Tables("Pago").Columns.Contains("FormaDePagoP").ToString)) Then PagoInfo.FormaDePagoP = IIf(dRow.Item("FormaDePagoP").ToString = "", 0, dRow.Item("FormaDePagoP").ToString)
                    ' Empty numeric attributes become 0: an empty Monto gives 0, while Monto
                    ' 150.00 is assigned as read.
                    If (CBool(DSet.Tables("Pago").Columns.Contains("Monto").ToString)) Then PagoInfo.Monto = IIf(dRow.Item("Monto").ToString = "", 0, dRow.Item("Monto").ToString)
                    If (CBool(DSet.Tables("Pago").Columns.Contains("NumOperacion").ToString)) Then PagoInfo.NumOperacion = dRow.Item("NumOperacion").ToString
                    If (CBool(DSet.Tables("Pago").Columns.Contains("RfcEmisorCtaOrd").ToString)) Then PagoInfo.RfcEmisorCtaOrd = dRow.Item("RfcEmisorCtaOrd").ToString
                    If (CBool(DSet.Tables("Pago").Columns.Contains("NomBancoOrdExt").ToString)) Then PagoInfo.NomBancoOrdExt = dRow.Item("NomBancoOrdExt").ToString
                    If (CBool(DSet.Tables("Pago").Columns.Contains("CtaOrdenante").ToString)) Then PagoInfo.CtaOrdenante = dRow.Item("CtaOrdenante").ToString
                    If (CBool(DSet.Tables("Pago").Columns.Contains("RfcEmisorCtaBen").ToString)) Then PagoInfo.RfcEmisorCtaBen = dRow.Item("RfcEmisorCtaBen").ToString
                    If (CBool(DSet.Tables("Pago").Columns.Contains("CtaBeneficiario").ToString)) Then PagoInfo.CtaBeneficiario = dRow.Item("CtaBeneficiario").ToString
                    If (CBool(DSet.Tables("Pago").Columns.Contains("TipoCadPago").ToString)) Then PagoInfo.TipoCadPago = dRow.Item("TipoCadPago").ToString
                    If (CBool(DSet.Tables("Pago").Columns.Contains("CertPago").ToString)) Then PagoInfo.CertPago = dRow.Item("CertPago").ToString
                    If (CBool(DSet.Tables("Pago").Columns.Contains("CadPago").ToString)) Then PagoInfo.CadPago = dRow.Item("CadPago").ToString
                    If (CBool(DSet.Tables("Pago").Columns.Contains("SelloPago").ToString)) Then PagoInfo.SelloPago = dRow.Item("SelloPago").ToString

                    'Recorremos el datatable de DoctoRelacionado
                    PagoInfo.RFC = CStr(DSet.Tables("Emisor").Rows(0).Item("Rfc"))
                    If DSet IsNot Nothing AndAlso DSet.Tables.Contains("DoctoRelacionado") AndAlso DSet.Tables("DoctoRelacionado").Rows.Count > 0 Then
                        ' Related documents are matched to this Pago by comparing the generated
                        ' Pago_Id as text: the second Pago, with Pago_Id 1, collects the
                        ' DoctoRelacionado rows whose Pago_Id is 1.
                        ListDocRelInfo = New List(Of CLS_DoctoRelacionado)
                        For Each drRow As DataRow In DSet.Tables("DoctoRelacionado").Rows
                            If drRow.Item("Pago_Id").ToString = dRow.Item("Pago_Id").ToString Then
                                DocRelInfo = New CLS_DoctoRelacionado
                                If (CBool(DSet.Tables("DoctoRelacionado").Columns.Contains("IdDocumento").ToString)) Then DocRelInfo.IdDocumento = drRow.Item("IdDocumento").ToString
                                If (CBool(DSet.Tables("DoctoRelacionado").Columns.Contains("Serie").ToString)) Then DocRelInfo.Serie = drRow.Item("Serie").ToString
                                If (CBool(DSet.Tables("DoctoRelacionado").Columns.Contains("Folio").ToString)) Then DocRelInfo.Folio = drRow.Item("Folio").ToString
                                If (CBool(DSet.Tables("DoctoRelacionado").Columns.Contains("MonedaDR").ToString)) Then DocRelInfo.MonedaDR = drRow.Item("MonedaDR").ToString
                                If (CBool(DSet.Tables("DoctoRelacionado").Columns.Contains("TipoCambioDR").ToString)) Then DocRelInfo.TipoCambioDR = IIf(drRow.Item("TipoCambioDR").ToString = "", 0, drRow.Item("TipoCambioDR"))
                                If (CBool(DSet.Tables("DoctoRelacionado").Columns.Contains("MetodoDePagoDR").ToString)) Then DocRelInfo.MetodoDePagoDR = drRow.Item("MetodoDePagoDR").ToString
                                If (CBool(DSet.Tables("DoctoRelacionado").Columns.Contains("NumParcialidad").ToString)) Then DocRelInfo.NumParcialidad = drRow.Item("NumParcialidad").ToString
                                If (CBool(DSet.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoAnt").ToString)) Then DocRelInfo.ImpSaldoAnt = IIf(drRow.Item("ImpSaldoAnt").ToString = "", 0, drRow.Item("ImpSaldoAnt").ToString)
                                If (CBool(DSet.Tables("DoctoRelacionado").Columns.Contains("ImpPagado").ToString)) Then DocRelInfo.ImpPagado = IIf(drRow.Item("ImpPagado").ToString = "", 0, drRow.Item("ImpPagado").ToString)
                                If (CBool(DSet.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoInsoluto").ToString)) Then DocRelInfo.ImpSaldoInsoluto = IIf(drRow.Item("ImpSaldoInsoluto").ToString = "", 0, drRow.Item("ImpSaldoInsoluto").ToString)
                                ListDocRelInfo.Add(DocRelInfo)
                            End If
                        Next
                        ' The list replaces PagoInfo.Documentos only when at least one document
                        ' matched; otherwise the property keeps whatever CLS_Pago gives it.
                        If ListDocRelInfo.Count > 0 Then
                            PagoInfo.Documentos = ListDocRelInfo
                        End If
                    End If

                    'recorremos el datatable de Impuestos
                    If (DSet IsNot Nothing AndAlso DSet.Tables.Contains("Impuestos") AndAlso DSet.Tables("Impuestos").Rows.Count > 0) AndAlso
                        DSet.Tables("Impuestos").Columns.Contains("Pago_Id") Then
                        ' Tax groups are read only when the Impuestos table has a Pago_Id column,
                        ' which links a group to its Pago; a fresh list is built for each Pago.
                        ImpuestosInfo = New List(Of CLS_Impuestos)
                        For Each imRow As DataRow In DSet.Tables("Impuestos").Rows
                            If (imRow.Item("Pago_Id").ToString = dRow.Item("Pago_Id").ToString) Then
                                Dim ImpInfo As New CLS_Impuestos
                                ' Totals follow the same empty-to-zero rule as the Pago amounts.
                                If (CBool(DSet.Tables("Impuestos").Columns.Contains("TotalImpuestosRetenidos").ToString)) Then ImpInfo.TotalImpuestosRetenidos = IIf(imRow.Item("TotalImpuestosRetenidos").ToString = "", 0, imRow.Item("TotalImpuestosRetenidos").ToString)
                                If (CBool(DSet.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados").ToString)) Then ImpInfo.TotalImpuestosTrasladados = IIf(imRow.Item("TotalImpuestosTrasladados").ToString = "", 0, imRow.Item("TotalImpuestosTrasladados").ToString)

                                'Recorremos el datatable de Retenciones
                                If (DSet IsNot Nothing AndAlso DSet.Tables.Contains("Retenciones") AndAlso DSet.Tables("Retenciones").Rows.Count > 0) Then
                                    ' Retentions sit two levels down: Retenciones rows are matched
                                    ' to the tax group by Impuestos_Id, then Retencion rows to
                                    ' each wrapper by Retenciones_Id.
                                    RetencionesInfo = New List(Of CLS_Retencion)
                                    For Each rtRow As DataRow In DSet.Tables("Retenciones").Rows
                                        If (rtRow.Item("Impuestos_Id").ToString = imRow.Item("Impuestos_Id").ToString) Then
                                            'recorremos el datatable de Retencion
                                            If (DSet IsNot Nothing AndAlso DSet.Tables.Contains("Retencion") AndAlso DSet.Tables("Retencion").Rows.Count > 0) Then
                                                For Each rRow As DataRow In DSet.Tables("Retencion").Rows
                                                    If (rRow.Item("Retenciones_Id").ToString = rtRow.Item("Retenciones_Id").ToString) Then
                                                        Dim RetenInfo As New CLS_Retencion
                                                        If (CBool(DSet.Tables("Retencion").Columns.Contains("Impuesto").ToString)) Then RetenInfo.Impuesto = rRow.Item("Impuesto").ToString
                                                        ' An empty Importe becomes 0; the tax code is copied
                                                        ' as text.
                                                        If (CBool(DSet.Tables("Retencion").Columns.Contains("Importe").ToString)) Then RetenInfo.Importe = IIf(rRow.Item("Importe").ToString = "", 0, rRow.Item("Importe").ToString)
                                                        RetencionesInfo.Add(RetenInfo)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                    ' Only a non-empty retention list is attached to the tax
                                    ' group.
                                    If RetencionesInfo.Count > 0 Then
                                        ImpInfo.Retenciones = RetencionesInfo
                                    End If
                                End If

                                'Recorremos el datatable de Traslados
                                If (DSet IsNot Nothing AndAlso DSet.Tables.Contains("Traslados") AndAlso DSet.Tables("Traslados").Rows.Count > 0) Then
                                    ' Transfers use the same two-level join: Traslados by
                                    ' Impuestos_Id, then Traslado by Traslados_Id.
                                    TrasladosInfo = New List(Of CLS_Traslado)
                                    For Each tRow As DataRow In DSet.Tables("Traslados").Rows
                                        If (tRow.Item("Impuestos_Id").ToString = imRow.Item("Impuestos_Id").ToString) Then
                                            'recorrmos el DATATABLE de TRASLADO
                                            If (DSet IsNot Nothing AndAlso DSet.Tables.Contains("Traslado") AndAlso DSet.Tables("Traslado").Rows.Count > 0) Then
                                                For Each tdRow As DataRow In DSet.Tables("Traslado").Rows
                                                    If (tdRow.Item("Traslados_Id").ToString = tRow.Item("Traslados_Id").ToString) Then
                                                        Dim TrasladoInfo As New CLS_Traslado
                                                        If (CBool(DSet.Tables("Traslado").Columns.Contains("Impuesto").ToString)) Then TrasladoInfo.Impuesto = tdRow.Item("Impuesto").ToString
                                                        If (CBool(DSet.Tables("Traslado").Columns.Contains("TipoFactor").ToString)) Then TrasladoInfo.TipoFactor = tdRow.Item("TipoFactor").ToString
                                                        ' Rate or quota and amount default to 0 when empty;
                                                        ' tax and factor type are kept as text.
                                                        If (CBool(DSet.Tables("Traslado").Columns.Contains("TasaOCuota").ToString)) Then TrasladoInfo.TasaOCuota = IIf(tdRow.Item("TasaOCuota").ToString = "", 0, tdRow.Item("TasaOCuota").ToString)
                                                        If (CBool(DSet.Tables("Traslado").Columns.Contains("Importe").ToString)) Then TrasladoInfo.Importe = IIf(tdRow.Item("Importe").ToString = "", 0, tdRow.Item("Importe").ToString)
                                                        TrasladosInfo.Add(TrasladoInfo)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                    If TrasladosInfo.Count > 0 Then
                                        ImpInfo.Traslados = TrasladosInfo
                                    End If
                                End If

                                ' The tax group is added whether or not it received retentions or
                                ' transfers.
                                ImpuestosInfo.Add(ImpInfo)
                            End If
                        Next
                        If ImpuestosInfo.Count > 0 Then
                            PagoInfo.Impuestos = ImpuestosInfo
                        End If
                    End If

                    ' The Pago is added even when it matched no documents or taxes.
                    ListaPagosInfo.Add(PagoInfo)
                Next

            End If

            Return ListaPagosInfo
        End Function

#Region "Properties"

        ''' <summary>
        ''' No storage of its own: reading and writing go straight to the DAL, which is where the
        ''' delegating methods and CreateCfdWithLorvavexLibrary2 take the connection from.
        ''' </summary>
        Public Property ConnectionString() As String
            Get

                Return _ComplementoPagosDAL.ConnectionString
            End Get
            Set(ByVal Value As String)

                _ComplementoPagosDAL.ConnectionString = Value
            End Set
        End Property

#End Region


#Region "Book Source Code"
        ''' <summary>
        ''' Describes the header book: a CLS_BookInfo marked as a module book with the module name,
        ''' plus a template of the fields from GetTemplateFieldCollection stamped with _Version.
        ''' Errors are rethrown with the method name and the original as inner exception.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim oBookStructure As CLS_BookStructure = Nothing
            Try
                'Create Book
                Dim Book As New CLS_BookInfo
                Book.Description = BookName
                Book.IsForModule = True
                Book.Name = BookName
                Book.ModuleName = Modulo

                Dim Template As New CLS_Template
                Template.Description = Me.BookName
                Template.Fields = GetTemplateFieldCollection()
                Template.Version = _Version
                ' The structure carries the caller's assembly name and the display title
                ' Complemento Pagos.
                oBookStructure = New CLS_BookStructure(AssemblyName, Book, "Complemento Pagos", Template)
            Catch ex As Exception
                Throw New Exception(String.Format("GetBookStructure: {0}", ex.Message), ex)
            End Try
            Return oBookStructure
        End Function

        ''' <summary>
        ''' Four header fields: a read-only, mandatory Version defaulting to 1.0, and three hidden
        ''' numeric fields linking the complement to an operation, its book and a generic operation
        ''' id. Errors are rethrown with only their message.
        ''' </summary>
        Private Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Try
                ' Create FieldCollection
                Dim col As New CLS_Template_Field_Collection
                Dim Field As New CLS_Template_Fields
                ' 0 Version
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 20
                    ' Description and FieldName are set from the same FieldNames entry, as in
                    ' every field of the six collections.
                    .Description = Me.FieldName.Version
                    .FieldName = Me.FieldName.Version
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = True
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .DefaultValue = "1.0"
                    .Documentation = "Version del complemento."
                End With
                col.Add(Field)
                'End 1

                ' 1 Operacion_Id 
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = Me.FieldName.OperacionId
                    .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
                    .FieldName = Me.FieldName.OperacionId
                    .FieldType = "NUMERO"
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 29
                    .Width = 112
                End With
                col.Add(Field)
                'End 2

                ' 2 Operacion_BookId Numero Esta en hide porque se repite cuando ya existe el TipoComplemento_Id. 
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 50
                    .Coord_Y = 60
                    .Description = Me.FieldName.OperacionBookId
                    .Documentation = "Id del book de la prefactura a la que se relaciona este complemento."
                    .FieldName = Me.FieldName.OperacionBookId
                    .FieldType = "NUMERO"
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 30
                    .Width = 112
                    ' OperacionBookId and the OperacionGenericId field below both default to 0.
                    .DefaultValue = 0
                End With
                col.Add(Field)
                'End 3

                ' 3 OPeracionGenericId 
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 50
                    .Coord_Y = 80
                    .Description = Me.FieldName.OperacionGenericId
                    .Documentation = "Numero de documento de la prefactura que se relaciona a este complemento."
                    .FieldName = Me.FieldName.OperacionGenericId
                    .FieldType = "NUMERO"
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    .Letter = "AC"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 31
                    .Width = 112
                    .DefaultValue = 0
                End With
                col.Add(Field)

                Return col
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
#End Region

#Region "Book Source Code 2"
        ''' <summary>
        ''' Same construction for the Pago book, titled Complemento RecepcionPagos Pago and filled
        ''' from GetTemplateFieldCollection2.
        ''' </summary>
        Public Function GetBookStructure2(ByVal AssemblyName As String) As CLS_BookStructure
            Dim oBookStructure As CLS_BookStructure = Nothing
            Try
                'Create Book
                Dim Book As New CLS_BookInfo
                Book.Description = BookName2
                Book.IsForModule = True
                Book.Name = BookName2
                Book.ModuleName = Modulo

                Dim Template As New CLS_Template
                Template.Description = Me.BookName2
                Template.Fields = GetTemplateFieldCollection2()
                Template.Version = _Version
                oBookStructure = New CLS_BookStructure(AssemblyName, Book, "Complemento RecepcionPagos Pago", Template)
            Catch ex As Exception
                Throw New Exception(String.Format("GetBookStructure2: {0}", ex.Message), ex)
            End Try
            Return oBookStructure
        End Function

        ''' <summary>
        ''' Twenty Pago fields: fifteen visible, editable fields for the payment data, then five
        ''' hidden read-only fields for the operation link, RFC, generated flag and the comprobante
        ''' id and book id. Visible fields share TabIndex 1; hidden ones run from 29 to 33.
        ''' </summary>
        Private Function GetTemplateFieldCollection2() As CLS_Template_Field_Collection
            Try
                ' Create FieldCollection
                Dim col As New CLS_Template_Field_Collection
                Dim Field As New CLS_Template_Fields
                ' 0 FechaPago
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 20
                    .Description = Me.FieldName2.FechaPago
                    .FieldName = Me.FieldName2.FechaPago
                    ' Only FechaPago is typed FECHA; amounts and codes in this book are TEXTO.
                    .FieldType = "FECHA"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Fecha de Pago"
                End With
                col.Add(Field)
                'End 0

                ' 1 FormaDePagoP
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = Me.FieldName2.FormaDePagoP
                    .FieldName = Me.FieldName2.FormaDePagoP
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Forma de PagoP"
                End With
                col.Add(Field)
                'End 1

                ' 2 MonedaP
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 60
                    .Description = Me.FieldName2.MonedaP
                    .FieldName = Me.FieldName2.MonedaP
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "MonedaP"
                End With
                col.Add(Field)
                'End 2

                ' 3 TipoCambioP
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 80
                    .Description = Me.FieldName2.TipoCambioP
                    .FieldName = Me.FieldName2.TipoCambioP
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "TipoCambioP"
                End With
                col.Add(Field)
                'End 3

                ' 4 Monto
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 100
                    .Description = Me.FieldName2.Monto
                    .FieldName = Me.FieldName2.Monto
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Monto"
                End With
                col.Add(Field)
                'End 4

                ' 5 NumOperacion
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 120
                    .Description = Me.FieldName2.NumOperacion
                    .FieldName = Me.FieldName2.NumOperacion
                    .FieldType = "TEXTO"
                    .Hide = False
                    ' NumOperacion allows 100 characters.
                    .Length = 100
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "NumOperacion"
                End With
                col.Add(Field)
                'End 5

                ' 6 RfcEmisorCtaOrd
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 160
                    .Description = Me.FieldName2.RfcEmisorCtaOrd
                    .FieldName = Me.FieldName2.RfcEmisorCtaOrd
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "RfcEmisorCtaOrd"
                End With
                col.Add(Field)
                'End 6

                ' 7 NomBancoOrdExt
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 180
                    .Description = Me.FieldName2.NomBancoOrdExt
                    .FieldName = Me.FieldName2.NomBancoOrdExt
                    .FieldType = "TEXTO"
                    .Hide = False
                    ' NomBancoOrdExt allows 300 characters.
                    .Length = 300
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "NomBancoOrdExt"
                End With
                col.Add(Field)
                'End 7

                ' 8 CtaOrdenante
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 200
                    .Description = Me.FieldName2.CtaOrdenante
                    .FieldName = Me.FieldName2.CtaOrdenante
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "CtaOrdenante"
                End With
                col.Add(Field)
                'End 8

                ' 9 RfcEmisorCtaBen
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 220
                    .Description = Me.FieldName2.RfcEmisorCtaBen
                    .FieldName = Me.FieldName2.RfcEmisorCtaBen
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "RfcEmisorCtaBen"
                End With
                col.Add(Field)
                'End 9

                ' 10 CtaBeneficiario
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 240
                    .Description = Me.FieldName2.CtaBeneficiario
                    .FieldName = Me.FieldName2.CtaBeneficiario
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "CtaBeneficiario"
                End With
                col.Add(Field)
                'End 10

                ' 11 TipoCadPago
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 260
                    .Description = Me.FieldName2.TipoCadPago
                    .FieldName = Me.FieldName2.TipoCadPago
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "TipoCadPago"
                End With
                col.Add(Field)
                'End 11

                ' 12 CertPago
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 280
                    .Description = Me.FieldName2.CertPago
                    .FieldName = Me.FieldName2.CertPago
                    .FieldType = "TEXTO"
                    .Hide = False
                    ' CertPago allows 500 characters; CadPago below allows 8200 and SelloPago 500.
                    .Length = 500
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "CertPago"
                End With
                col.Add(Field)
                'End 12

                ' 13 CadPago
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 300
                    .Description = Me.FieldName2.CadPago
                    .FieldName = Me.FieldName2.CadPago
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 8200
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "CadPago"
                End With
                col.Add(Field)
                'End 13

                ' 14 SelloPago
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 320
                    .Description = Me.FieldName2.SelloPago
                    .FieldName = Me.FieldName2.SelloPago
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 500
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "SelloPago"
                End With
                col.Add(Field)
                'End 14

                ' 15 Operacion_Id 
                Field = New CLS_Template_Fields()
                ' Hidden, read-only numeric link from the Pago to its parent record.
                With Field
                    .Coord_X = 5
                    .Coord_Y = 340
                    .Description = Me.FieldName2.OperacionId
                    .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
                    .FieldName = Me.FieldName2.OperacionId
                    .FieldType = "NUMERO"
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 29
                    .Width = 112
                End With
                col.Add(Field)
                'End 15

                ' 16 rfc
                Field = New CLS_Template_Fields()
                ' RFC is stored hidden; InsPagoInmediato fills it from the operation's receptor
                ' and GetListPagosFromXML from the issuer in the XML.
                With Field
                    .Coord_X = 5
                    .Coord_Y = 360
                    .Description = Me.FieldName2.RFC
                    .Documentation = "RFC relacion de factura"
                    .FieldName = Me.FieldName2.RFC
                    .FieldType = "TEXTO"
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 30
                    .Width = 112
                End With
                col.Add(Field)
                'End 16

                ' 17 IsGenerated 
                Field = New CLS_Template_Fields()
                ' Generated flag, stored as text; InsPagoInmediato writes 0 on insert.
                With Field
                    .Coord_X = 5
                    .Coord_Y = 380
                    .Description = Me.FieldName2.IsGenerated
                    .Documentation = "IsGenerated"
                    .FieldName = Me.FieldName2.IsGenerated
                    .FieldType = "TEXTO"
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 31
                    .Width = 112
                End With
                col.Add(Field)
                'End 17

                '18 ComprobanteId
                Field = New CLS_Template_Fields()
                ' ComprobanteId and ComprobanteBookId below hold the values InsPagoInmediato sets
                ' and UpdatePagoGen rewrites.
                With Field
                    .Coord_X = 5
                    .Coord_Y = 400
                    .Description = Me.FieldName2.ComprobanteId
                    .Documentation = "ComprobanteId"
                    .FieldName = Me.FieldName2.ComprobanteId
                    .FieldType = "TEXTO"
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 32
                    .Width = 112
                End With
                col.Add(Field)
                'End 18

                '19 ComprobanteBookId
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 420
                    .Description = Me.FieldName2.ComprobanteBookId
                    .Documentation = "ComprobanteBookId"
                    .FieldName = Me.FieldName2.ComprobanteBookId
                    .FieldType = "TEXTO"
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 33
                    .Width = 112
                End With
                col.Add(Field)
                'End 19

                Return col
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
#End Region

#Region "Book Source Code 3"
        ''' <summary>
        ''' Related-document book, built from GetTemplateFieldCollection3 under the title
        ''' Complemento RecepcionPagos DoctoRelacionado.
        ''' </summary>
        Public Function GetBookStructure3(ByVal AssemblyName As String) As CLS_BookStructure
            Dim oBookStructure As CLS_BookStructure = Nothing
            Try
                'Create Book
                Dim Book As New CLS_BookInfo
                Book.Description = BookName3
                Book.IsForModule = True
                Book.Name = BookName3
                Book.ModuleName = Modulo

                Dim Template As New CLS_Template
                Template.Description = Me.BookName3
                Template.Fields = GetTemplateFieldCollection3()
                Template.Version = _Version
                oBookStructure = New CLS_BookStructure(AssemblyName, Book, "Complemento RecepcionPagos DoctoRelacionado", Template)
            Catch ex As Exception
                Throw New Exception(String.Format("GetBookStructure3: {0}", ex.Message), ex)
            End Try
            Return oBookStructure
        End Function

        ''' <summary>
        ''' Twelve related-document fields: ten visible text fields for identity, currency, method,
        ''' installment and balances, then the hidden read-only OperacionId and ObjetoImpDR.
        ''' </summary>
        Private Function GetTemplateFieldCollection3() As CLS_Template_Field_Collection
            Try
                ' Create FieldCollection
                Dim col As New CLS_Template_Field_Collection
                Dim Field As New CLS_Template_Fields
                ' 0 IdDocumento
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 20
                    .Description = Me.FieldName3.IdDocumento
                    .FieldName = Me.FieldName3.IdDocumento
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "IdDocumento"
                End With
                col.Add(Field)
                'End 0

                ' 1 Serie
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = Me.FieldName3.Serie
                    .FieldName = Me.FieldName3.Serie
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Serie"
                End With
                col.Add(Field)
                'End 1

                ' 2 Folio
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 60
                    .Description = Me.FieldName3.Folio
                    .FieldName = Me.FieldName3.Folio
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Folio"
                End With
                col.Add(Field)
                'End 2

                ' 3 MonedaDR
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 80
                    .Description = Me.FieldName3.MonedaDR
                    .FieldName = Me.FieldName3.MonedaDR
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "MonedaDR"
                End With
                col.Add(Field)
                'End 3

                ' 4 TipoCambioDR
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 100
                    .Description = Me.FieldName3.TipoCambioDR
                    .FieldName = Me.FieldName3.TipoCambioDR
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "TipoCambioDR"
                End With
                col.Add(Field)
                'End 4

                ' 5 MetodoDePagoDR
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 120
                    .Description = Me.FieldName3.MetodoDePagoDR
                    .FieldName = Me.FieldName3.MetodoDePagoDR
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "MetodoDePagoDR"
                End With
                col.Add(Field)
                'End 5

                ' 6 NumParcialidad
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 140
                    .Description = Me.FieldName3.NumParcialidad
                    .FieldName = Me.FieldName3.NumParcialidad
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "NumParcialidad"
                End With
                col.Add(Field)
                'End 6

                ' 7 ImpSaldoAnt
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 160
                    .Description = Me.FieldName3.ImpSaldoAnt
                    .FieldName = Me.FieldName3.ImpSaldoAnt
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "ImpSaldoAnt"
                End With
                col.Add(Field)
                'End 7

                ' 8 ImpPagado
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 180
                    .Description = Me.FieldName3.ImpPagado
                    .FieldName = Me.FieldName3.ImpPagado
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "ImpPagado"
                End With
                col.Add(Field)
                'End 8

                ' 9 ImpSaldoInsoluto
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 200
                    .Description = Me.FieldName3.ImpSaldoInsoluto
                    .FieldName = Me.FieldName3.ImpSaldoInsoluto
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "ImpSaldoInsoluto"
                End With
                col.Add(Field)
                'End 9

                ' 10 Operacion_Id 
                Field = New CLS_Template_Fields()
                ' This OperacionId is where InsPagoInmediato stores the key of the Pago, linking
                ' the document to its payment.
                With Field
                    .Coord_X = 5
                    .Coord_Y = 220
                    .Description = Me.FieldName3.OperacionId
                    .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
                    .FieldName = Me.FieldName3.OperacionId
                    .FieldType = "NUMERO"
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 29
                    .Width = 112
                End With
                col.Add(Field)
                'End 10

                ' 11 ObjetoImpDR
                Field = New CLS_Template_Fields()
                ' ObjetoImpDR is hidden and read-only, with no Length set.
                With Field
                    .Coord_X = 5
                    .Coord_Y = 240
                    .Description = Me.FieldName3.ObjetoImpDR
                    .Documentation = "Indica si el pago es objeto de impuesto"
                    .FieldName = Me.FieldName3.ObjetoImpDR
                    .FieldType = "TEXTO"
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 30
                    .Width = 112
                End With
                col.Add(Field)
                'End 11


                Return col
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
#End Region

#Region "Book Source Code 4"
        ''' <summary>
        ''' Tax-group book, titled Complemento Pagos Impuestos.
        ''' </summary>
        Public Function GetBookStructure4(ByVal AssemblyName As String) As CLS_BookStructure
            Dim oBookStructure As CLS_BookStructure = Nothing
            Try
                'Create Book
                Dim Book As New CLS_BookInfo
                Book.Description = BookName4
                Book.IsForModule = True
                Book.Name = BookName4
                Book.ModuleName = Modulo

                Dim Template As New CLS_Template
                Template.Description = Me.BookName4
                Template.Fields = GetTemplateFieldCollection4()
                Template.Version = _Version
                oBookStructure = New CLS_BookStructure(AssemblyName, Book, "Complemento Pagos Impuestos", Template)
            Catch ex As Exception
                Throw New Exception(String.Format("GetBookStructure4: {0}", ex.Message), ex)
            End Try
            Return oBookStructure
        End Function

        ''' <summary>
        ''' Three fields: the retained and transferred totals, visible and editable, plus the hidden
        ''' OperacionId link.
        ''' </summary>
        Private Function GetTemplateFieldCollection4() As CLS_Template_Field_Collection
            Try
                ' Create FieldCollection
                Dim col As New CLS_Template_Field_Collection
                Dim Field As New CLS_Template_Fields
                ' 0 TotalImpuestosRetenidos
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 20
                    .Description = Me.FieldName4.TotalImpuestosRetenidos
                    .FieldName = Me.FieldName4.TotalImpuestosRetenidos
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "TotalImpuestosRetenidos"
                End With
                col.Add(Field)
                'End 0

                ' 1 TotalImpuestosTrasladados
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = Me.FieldName4.TotalImpuestosTrasladados
                    .FieldName = Me.FieldName4.TotalImpuestosTrasladados
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "TotalImpuestosTrasladados"
                End With
                col.Add(Field)
                'End 1

                ' 2 Operacion_Id 
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 60
                    .Description = Me.FieldName4.OperacionId
                    .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
                    .FieldName = Me.FieldName4.OperacionId
                    .FieldType = "NUMERO"
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 29
                    .Width = 112
                End With
                col.Add(Field)
                'End 2

                Return col
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
#End Region

#Region "Book Source Code 5"
        ''' <summary>
        ''' Retention book, titled Complemento RecepcionPagos Retencion.
        ''' </summary>
        Public Function GetBookStructure5(ByVal AssemblyName As String) As CLS_BookStructure
            Dim oBookStructure As CLS_BookStructure = Nothing
            Try
                'Create Book
                Dim Book As New CLS_BookInfo
                Book.Description = BookName5
                Book.IsForModule = True
                Book.Name = BookName5
                Book.ModuleName = Modulo

                Dim Template As New CLS_Template
                Template.Description = Me.BookName5
                Template.Fields = GetTemplateFieldCollection5()
                Template.Version = _Version
                oBookStructure = New CLS_BookStructure(AssemblyName, Book, "Complemento RecepcionPagos Retencion", Template)
            Catch ex As Exception
                Throw New Exception(String.Format("GetBookStructure5: {0}", ex.Message), ex)
            End Try
            Return oBookStructure
        End Function

        ''' <summary>
        ''' Retention rows hold a tax code and an amount, both text, plus the hidden OperacionId.
        ''' </summary>
        Private Function GetTemplateFieldCollection5() As CLS_Template_Field_Collection
            Try
                ' Create FieldCollection
                Dim col As New CLS_Template_Field_Collection
                Dim Field As New CLS_Template_Fields
                ' 0 Impuesto
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 20
                    .Description = Me.FieldName5.Impuesto
                    .FieldName = Me.FieldName5.Impuesto
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Impuesto"
                End With
                col.Add(Field)
                'End 0

                ' 1 Importe
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = Me.FieldName5.Importe
                    .FieldName = Me.FieldName5.Importe
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Importe"
                End With
                col.Add(Field)
                'End 1

                ' 2 Operacion_Id 
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 60
                    .Description = Me.FieldName5.OperacionId
                    .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
                    .FieldName = Me.FieldName5.OperacionId
                    .FieldType = "NUMERO"
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 29
                    .Width = 112
                End With
                col.Add(Field)
                'End 2

                Return col
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
#End Region

#Region "Book Source Code 6"

        ''' <summary>
        ''' Transfer book, the last of the six, titled Complemento RecepcionPagos Traslado.
        ''' </summary>
        Public Function GetBookStructure6(ByVal AssemblyName As String) As CLS_BookStructure
            Dim oBookStructure As CLS_BookStructure = Nothing
            Try
                'Create Book
                Dim Book As New CLS_BookInfo
                Book.Description = BookName6
                Book.IsForModule = True
                Book.Name = BookName6
                Book.ModuleName = Modulo

                Dim Template As New CLS_Template
                Template.Description = Me.BookName6
                Template.Fields = GetTemplateFieldCollection6()
                Template.Version = _Version
                oBookStructure = New CLS_BookStructure(AssemblyName, Book, "Complemento RecepcionPagos Traslado", Template)
            Catch ex As Exception
                Throw New Exception(String.Format("GetBookStructure6: {0}", ex.Message), ex)
            End Try
            Return oBookStructure
        End Function

        ''' <summary>
        ''' Transfer rows hold tax, factor type, rate or quota and amount, plus the hidden
        ''' OperacionId; these are the four values ConvertPagotoCFDPago copies for each transfer.
        ''' </summary>
        Private Function GetTemplateFieldCollection6() As CLS_Template_Field_Collection
            Try
                ' Create FieldCollection
                Dim col As New CLS_Template_Field_Collection
                Dim Field As New CLS_Template_Fields
                ' 0 Impuesto
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 20
                    .Description = Me.FieldName6.Impuesto
                    .FieldName = Me.FieldName6.Impuesto
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Impuesto"
                End With
                col.Add(Field)
                'End 0

                ' 1 TipoFactor
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = Me.FieldName6.TipoFactor
                    .FieldName = Me.FieldName6.TipoFactor
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "TipoFactor"
                End With
                col.Add(Field)
                'End 1

                ' 2 TasaOCuota
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 60
                    .Description = Me.FieldName6.TasaOCuota
                    .FieldName = Me.FieldName6.TasaOCuota
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "TasaOCuota"
                End With
                col.Add(Field)
                'End 2

                ' 3 Importe
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 80
                    .Description = Me.FieldName6.Importe
                    .FieldName = Me.FieldName6.Importe
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Importe"
                End With
                col.Add(Field)
                'End 3

                ' 4 Operacion_Id 
                Field = New CLS_Template_Fields()
                ' As in the other child books, OperacionId is hidden, read-only, numeric and at
                ' TabIndex 29.
                With Field
                    .Coord_X = 5
                    .Coord_Y = 100
                    .Description = Me.FieldName6.OperacionId
                    .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
                    .FieldName = Me.FieldName6.OperacionId
                    .FieldType = "NUMERO"
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 29
                    .Width = 112
                End With
                col.Add(Field)
                'End 4

                Return col
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

#End Region

    End Class
End Namespace
