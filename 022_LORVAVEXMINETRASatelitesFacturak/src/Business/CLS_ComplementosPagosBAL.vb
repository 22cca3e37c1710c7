' Business layer for payment complements. Most public methods hand their arguments straight to one
' CLS_ComplementosPagosDAL instance, whose ConnectionString this class reads and writes. The
' remaining methods build, stamp and parse payment CFDIs. A typical generation path runs
' CreateOperacionPago to assemble a zero-amount operation, then ConvertPagotoCFDPago to map stored
' pagos into CFDLib pagos, then CreateCfdWithLorvavexLibrary2 to generate, certify and save the
' comprobante inside one set of connections that is committed only at the end. GetListPagosFromXML
' works in the other direction, turning complement XML into entity pagos, while the six
' GetBookStructure methods pair each book name constant with its FieldNames object to describe one
' table of the hierarchy.
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System
Imports System.Reflection
Imports System.Data.SqlClient
Imports System.Math

Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.Clases
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Imports CFDLib
Imports CFDLib.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Namespace Business
''' <summary>
''' State that outlives a single call sits in three places: the DAL's connection string, and the
''' module-level gGeneralConfig and SqlHelper.CHKConnections members that the generation path
''' writes.
''' </summary>
Public Class CLS_ComplementosPagosBAL

    ''' <summary>
    ''' Public and writable, so a caller can swap the data layer. Every pass-through method and the
    ''' ConnectionString property act on whatever instance is stored here, and Nothing would make
    ''' each of them throw a NullReferenceException.
    ''' </summary>
    Public _ComplementoPagosDAL As CLS_ComplementosPagosDAL
    ''' <summary>
    ''' Used as the Version of every template built by the GetBookStructure methods, so changing it
    ''' changes the version all six book templates report.
    ''' </summary>
    Public _Version As String = "4.4.7.9"
    ''' <summary>
    ''' Read from the project resources when the instance is created and handed to each book as
    ''' ModuleName through the Modulo property.
    ''' </summary>
    Public _Modulo As String = My.Resources.AssemblyName

    ''' <summary>
    ''' The DAL is created eagerly, so ConnectionString can be set immediately after construction
    ''' without a null check.
    ''' </summary>
    Public Sub New()
        _ComplementoPagosDAL = New CLS_ComplementosPagosDAL()
    End Sub
    ''' <summary>
    ''' Exposes the same DAL instance typed as Object, so callers need late binding or a cast to use
    ''' its members.
    ''' </summary>
    Public Overridable ReadOnly Property ComplementoPagosDAL As Object
        Get
            Return _ComplementoPagosDAL
        End Get
    End Property

    '----
    Public Overridable ReadOnly Property BookName() As String
        Get
            Return _BookName
        End Get
    End Property
    ''' <summary>
    ''' The six book name constants follow the complement hierarchy: header, pago, related document,
    ''' taxes, retention and transfer. Each is used as both name and description of the book
    ''' produced by the GetBookStructure method with the matching suffix.
    ''' </summary>
    Public Const _BookName As String = "ComplementosPagos"

    Public Overridable ReadOnly Property BookName2() As String
        Get
            Return _BookName2
        End Get
    End Property
    Public Const _BookName2 As String = "ComplementosPagosPago"

    Public Overridable ReadOnly Property BookName3() As String
        Get
            Return _BookName3
        End Get
    End Property
    Public Const _BookName3 As String = "ComplementosPagosDoctoRelacionado"

    Public Overridable ReadOnly Property BookName4() As String
        Get
            Return _BookName4
        End Get
    End Property
    Public Const _BookName4 As String = "ComplementosPagosImpuestos"

    Public Overridable ReadOnly Property BookName5() As String
        Get
            Return _BookName5
        End Get
    End Property
    Public Const _BookName5 As String = "ComplementosPagosRetencion"

    Public Overridable ReadOnly Property BookName6() As String
        Get
            Return _BookName6
        End Get
    End Property
    Public Const _BookName6 As String = "ComplementosPagosTraslado"
    '----

    Private m_FieldName = New CLS_ComplementosPagosInfo.FieldNames()

    ''' <summary>
    ''' Declared without an As clause, so these fields hold Object. The typed FieldName properties
    ''' below convert them back to their FieldNames classes on every read.
    ''' </summary>
    Private m_FieldName2 = New CLS_Pago.FieldNames()
    Private m_FieldName3 = New CLS_DoctoRelacionado.FieldNames()
    Private m_FieldName4 = New CLS_Impuestos.FieldNames()
    Private m_FieldName5 = New CLS_Retencion.FieldNames()
    Private m_FieldName6 = New CLS_Traslado.FieldNames()
    ''' <summary>
    ''' Source of the header column names that GetTemplateFieldCollection writes into both
    ''' Description and FieldName of each template field.
    ''' </summary>
    Public Overridable ReadOnly Property FieldName() As CLS_ComplementosPagosInfo.FieldNames
        Get
            Return m_FieldName
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName2() As CLS_Pago.FieldNames
        Get
            Return m_FieldName2
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName3() As CLS_DoctoRelacionado.FieldNames
        Get
            Return m_FieldName3
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName4() As CLS_Impuestos.FieldNames
        Get
            Return m_FieldName4
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName5() As CLS_Retencion.FieldNames
        Get
            Return m_FieldName5
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName6() As CLS_Traslado.FieldNames
        Get
            Return m_FieldName6
        End Get
    End Property

    ''' <summary>
    ''' Overridable, so a subclass can register all six books under another module name.
    ''' </summary>
    Public Overridable ReadOnly Property Modulo() As String
        Get
            Return _Modulo
        End Get
    End Property

#Region "Class Methods"
    ''' <summary>
    ''' Pass-through to the DAL. The Generated string is handed on unchanged, so the values it
    ''' accepts are whatever the DAL query expects.
    ''' </summary>
    Public Function GetComplementoByRFC(ByVal RFC As String, ByVal Generated As String) As List(Of CLS_Pago)

        Return _ComplementoPagosDAL.GetComplementoByRFC(RFC, Generated)

    End Function
    ''' <summary>
    ''' Unlike the other lookups, this one takes its own connection string, so it can query a
    ''' database other than the one set through ConnectionString. The Boolean comes straight from
    ''' the DAL.
    ''' </summary>
    Public Function GetCompPagoByOperationID(ByVal UUID As String, ByVal GuadataConnectionString As String) As Boolean
        Return _ComplementoPagosDAL.GetComplementoPagoByOperationID(UUID, GuadataConnectionString)
    End Function
    ''' <summary>
    ''' Returns the related documents the DAL finds for a UUID; no filtering or ordering happens at
    ''' this layer.
    ''' </summary>
    Public Function GetDocumentsByUUID(ByVal UUID As String) As List(Of CLS_DoctoRelacionado)
        Return _ComplementoPagosDAL.GetDocumentsByUUID(UUID)
    End Function
    ''' <summary>
    ''' The optional connection string is passed through untouched, so how a defaulted value is
    ''' treated is decided entirely in the DAL.
    ''' </summary>
    Public Function GetComprobantesByUUID(ByVal UUID As String, Optional ByVal ZalrevikConnetion As String = "") As DataTable
        Return _ComplementoPagosDAL.GetComprobantesByUUID(UUID, ZalrevikConnetion)
    End Function
    ''' <summary>
    ''' Writes a comprobante id and book id onto a stored pago. InsPagoInmediato seeds these same
    ''' two fields at insert time. The integer result is whatever the DAL returns and is not checked
    ''' here.
    ''' </summary>
    Public Function UpdatePagoGen(ByVal PagoId As Integer, ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer) As Integer
        Return _ComplementoPagosDAL.UpdatePagoGen(PagoId, ComprobanteId, ComprobanteBookId)
    End Function
    ''' <summary>
    ''' The numbered GetComplementoByOperationId variants each read one level of the hierarchy for
    ''' an operation: header, pagos, documents, taxes, retentions and transfers. Only this header
    ''' version also needs the operation book id.
    ''' </summary>
    Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As CLS_ComplementosPagosInfo
        Return _ComplementoPagosDAL.GetComplementoByOperationId(OperationBookId, OperationId)
    End Function
    ''' <summary>
    ''' Pagos for one operation id, matching the pago book described by GetBookStructure2.
    ''' </summary>
    Public Function GetComplementoByOperationId2(ByVal OperationId As Integer) As List(Of CLS_Pago)
        Return _ComplementoPagosDAL.GetComplementoByOperationId2(OperationId)
    End Function
    ''' <summary>
    ''' Related documents for one operation id, matching the book described by GetBookStructure3.
    ''' </summary>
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
        ' Transfers for one operation id. Together with the retention and tax variants above, this
        ' lets a caller rebuild the nesting that ConvertPagotoCFDPago expects.
        Return _ComplementoPagosDAL.GetComplementoByOperationId6(OperationId)
    End Function
    'Validar si ya se genero la factura para el complemento, no se pude generar el complemento nuevamente.

    Public Function GetComplementoByNumDoc(ByVal NumDoc As Integer) As CLS_Pago
        ' Returns one CLS_Pago for a document number straight from the DAL. What comes back when
        ' no row matches is decided by the DAL.
        Return _ComplementoPagosDAL.GetComplementoByNumDoc(NumDoc)
    End Function
    ''' <summary>
    ''' Each Insert/Update pair comes in two overloads. One uses the DAL's configured connection;
    ''' the other takes an explicit connection string per call, letting a caller write elsewhere
    ''' without changing ConnectionString.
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
    ''' Insert2 through Insert6 mirror the six books, and the optional flag is forwarded untouched.
    ''' The integer returned by Insert2 is what InsPagoInmediato uses as the operation id for the
    ''' pago's document.
    ''' </summary>
    Public Function Insert2(ByVal Pago As CLS_Pago, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
        Return _ComplementoPagosDAL.Insert2(Pago, Is_eFact_ReceivedCFD)
    End Function
    ''' <summary>
    ''' The flag overload has an Optional Boolean and this one a required String. A call passing
    ''' only the pago therefore resolves to the flag overload with False.
    ''' </summary>
    Public Function Insert2(ByVal Pago As CLS_Pago, ByVal ConexionDataBase As String) As Integer
        Return _ComplementoPagosDAL.Insert2(Pago, ConexionDataBase)
    End Function
    ''' <summary>
    ''' The Update overloads return the DAL's integer without inspecting it, so callers must check
    ''' it themselves.
    ''' </summary>
    Public Function Update2(ByVal Pago As CLS_Pago) As Integer
        Return _ComplementoPagosDAL.Update2(Pago)
    End Function
    Public Function Update2(ByVal Pago As CLS_Pago, ByVal ConexionDataBase As String) As Integer
        Return _ComplementoPagosDAL.Update2(Pago, ConexionDataBase)
    End Function
    ''' <summary>
    ''' A related document needs its OperacionId set before this call, as InsPagoInmediato does with
    ''' the id returned for the pago.
    ''' </summary>
    Public Function Insert3(ByVal Doc As CLS_DoctoRelacionado, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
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
    ''' Taxes, retentions and transfers are inserted one object at a time. ConvertPagotoCFDPago and
    ''' GetListPagosFromXML show how these rows nest under a pago.
    ''' </summary>
    Public Function Insert4(ByVal Impuestos As CLS_Impuestos, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
        Return _ComplementoPagosDAL.Insert4(Impuestos, Is_eFact_ReceivedCFD)
    End Function
    ''' <summary>
    ''' The connection-string overload lets an import store tax rows in the same database as the
    ''' pago it just inserted with Insert2's matching overload.
    ''' </summary>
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
    ''' Retention rows are stored individually, mirroring the Retenciones list under each tax block.
    ''' </summary>
    Public Function Insert5(ByVal Retencion As CLS_Retencion, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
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
    ''' Transfer rows are stored individually, mirroring the Traslados list under each tax block.
    ''' </summary>
    Public Function Insert6(ByVal Traslado As CLS_Traslado, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
        Return _ComplementoPagosDAL.Insert6(Traslado, Is_eFact_ReceivedCFD)
    End Function
    Public Function Insert6(ByVal Traslado As CLS_Traslado, ByVal ConexionDataBase As String) As Integer
        Return _ComplementoPagosDAL.Insert6(Traslado, ConexionDataBase)
    End Function
    ''' <summary>
    ''' Update6 returns the DAL's integer as is, like the other update calls.
    ''' </summary>
    Public Function Update6(ByVal Traslado As CLS_Traslado) As Integer
        Return _ComplementoPagosDAL.Update6(Traslado)
    End Function
    Public Function Update6(ByVal Traslado As CLS_Traslado, ByVal ConexionDataBase As String) As Integer
        Return _ComplementoPagosDAL.Update6(Traslado, ConexionDataBase)
    End Function

    'Creación de un objeto Recepciones de Pagos y sus detalles 
    Public Function InsPagoInmediato(ByVal Operation As CLS_OperacionInfo) As Integer
        ' Builds and stores a single fully paid pago for an operation: one CLS_Pago carrying the
        ' whole total, and one related document that settles it. They are inserted in that order
        ' because the document needs the id returned for the pago.
        Dim Pago = New CLS_Pago()
        Dim Doc As CLS_DoctoRelacionado = New CLS_DoctoRelacionado()
        ' Starts at zero and is replaced by Insert2's result. If that insert returns zero, the
        ' document is still stored, with OperacionId zero.
        Dim OperacionId As Integer = 0

        ' Header values are copied from the operation as they are, so the pago's date, payment
        ' form, currency and exchange rate equal the invoice's own.
        Pago.FechaPago = Operation.FechaFactura
        Pago.FormaDePagoP = Operation.FormaPago
        Pago.MonedaP = Operation.Moneda
        Pago.TipoCambioP = Operation.Paridad
        ' The whole invoice total is paid at once. For example, with TotalImporte 1160 the pago
        ' amount is 1160.
        Pago.Monto = Operation.TotalImporte
        ' Every pago created here starts with IsGenerated 0.
        Pago.IsGenerated = 0
        Pago.RFC = Operation.Receptor.Rfc
        ' Links the pago to the comprobante it came from by both id and book id. UpdatePagoGen
        ' later writes the same pair.
        Pago.ComprobanteId = Operation.CfdId
        Pago.ComprobanteBookId = Operation.CfdBookId
        ' Insert2 is called with its default flag False. Its return value becomes the key that
        ' ties the document below to this pago.
        OperacionId = Me.Insert2(Pago)


        ' Ties the document to the pago just stored; this is why Insert2 must run first.
        Doc.OperacionId = OperacionId
        ' The related document points back to the invoice through its UUID, serie and folio.
        Doc.IdDocumento = Operation.UUID
        Doc.Serie = Operation.FolioSerie
        Doc.Folio = Operation.FolioNumber
        Doc.MonedaDR = Operation.Moneda
        Doc.TipoCambioDR = Operation.Paridad
        Doc.MetodoDePagoDR = Operation.MetodoPago
        ' Previous balance and paid amount both equal the total, and the outstanding balance is
        ' fixed at zero, so the invoice is settled in one payment. For example, 1160 before minus
        ' 1160 paid leaves 0.
        Doc.ImpSaldoAnt = Operation.TotalImporte
        Doc.ImpPagado = Operation.TotalImporte
        Doc.ImpSaldoInsoluto = 0
        ' The value returned for the document is not used; only the pago id is returned to the
        ' caller.
        Me.Insert3(Doc)

        ' Callers get the pago id from Insert2, or zero if the DAL returned zero.
        Return OperacionId

    End Function

    'Genera el CFD (XML) de un pago a partir de una prefactura 
    Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As CLS_OperacionInfo, ByVal Pagos As List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)) As CLS_ComprobanteInfo

        ' Declared outside the Try, so both exception handlers can roll back whatever transactions
        ' were started.
        Dim chkConnections As LORVAVEX.PROCNASA.Clases.CLS_CHKConnections = Nothing
        ' Stays Nothing until a comprobante has been built, saved and committed. Any return that
        ' reaches the end of the method therefore carries a saved record.
        Dim Comprobante As CLS_ComprobanteInfo = Nothing
        Dim linkedSerie As String = String.Empty

        Try
            Dim comprobanteBAL As BusinessLayer.CLS_ComprobanteBAL = New BusinessLayer.CLS_ComprobanteBAL() With {.ConnectionString = Me.ConnectionString}
            ' Built from the stamped CFD near the end. Despite its name, it is the record that
            ' gets saved and returned.
            Dim deactivated_cfd As CLS_ComprobanteInfo = Nothing

            ' The process working directory serves both as the certificate temp path and as the
            ' folder for the factura.xml work file. Concurrent runs in the same directory
            ' therefore share that file path.
            Dim sBasePath As String = System.Environment.CurrentDirectory
            ' Both flags are locals set to True and never changed, so invoice control and saving
            ' to the comprobantes table always run.
            Dim usesControlFolios As Boolean = True
            Dim insertIntoCfdTable As Boolean = True

            Dim bal_Operacion As New CLS_OperacionBAL

            ' InvoiceDate is aligned with FechaFactura before anything else reads the operation.
            OperacionInfo.InvoiceDate = OperacionInfo.FechaFactura

            Dim estuder_ConfigBAL As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
            ' The client configuration supplies the proxy settings and is passed to the
            ' certificate and folio notification calls.
            Dim estuder_ConfigInfo = estuder_ConfigBAL.GetConfig()

            'obtiene datos de configuración 
            If gGeneralConfig Is Nothing Then
                ' Loads the general configuration only while the module-level gGeneralConfig is
                ' still Nothing. Once loaded, it is reused by every later call, including
                ' Convert2Comprobante33.
                Dim generalConfigBAL As New BusinessLayer.CLS_GeneralConfigBAL() With {.ConnectionString = Me.ConnectionString}
                gGeneralConfig = generalConfigBAL.LoadGeneralConfiguracion()
            End If

            'generacion del CFD 33
            Dim companiaBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL() With {.ConnectionString = Me.ConnectionString}
            ' Company data is required as the emitter. Without it, generation stops before any
            ' connection, folio or certificate is touched.
            Dim company = companiaBAL.GetCompaniaInfo()
            If company Is Nothing Then Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")

            Dim bal_certificado = New CLS_CertificadoBAL With {.ConnectionString = Me.ConnectionString, .TempPath = sBasePath}
            ' The certificate is chosen for the invoice date rather than for today. Its key file
            ' is then restored from the database into the temp path before use.
            Dim Certificado = bal_certificado.GetCertificadoActivo(OperacionInfo.FechaFactura)
            If Certificado Is Nothing Then Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
            Certificado.ResultKeyFile = bal_certificado.RestoreCertificadoFileFromDb(Certificado)
            'notify for certificate's expiration 
            bal_certificado.NotifyCertificateExpiration(Certificado, estuder_ConfigInfo)

            ' Connections and transactions open here, after all read-only checks, so a failure
            ' above leaves nothing to roll back.
            chkConnections = New LORVAVEX.PROCNASA.Clases.CLS_CHKConnections()
            chkConnections.StartConnectionsAndTransactions()
            ' The connection counts as failed only when every public property of the connection
            ' object is Nothing. If even one property, such as a single transaction, is set, the
            ' run continues.
            Dim NotConnected As Boolean = chkConnections.GetType().GetProperties().All(Function(p) p.GetValue(chkConnections) Is Nothing)
            If NotConnected Then Throw New Exception("Fallo al intentar conectar a la base de datos.")

            ' Published on the shared SqlHelper member. The same object is committed at the end,
            ' or rolled back by either handler.
            LORVAVEX.PROCNASA.DataAccess.SqlHelper.CHKConnections = chkConnections

            'obtener el numero de folio a utilizar en este cfd
            Dim bal_serie = New CLS_SerieBAL() With {.ConnectionString = Me.ConnectionString}

            ' Looks up the series by the operation's serie name and folio number. A missing series
            ' ends the run with that serie name in the message.
            Dim serie As CLS_SerieInfo = bal_serie.GetSerieFolio(OperacionInfo.FolioSerie, OperacionInfo.FolioNumber, False)

            If serie Is Nothing Then Throw New Exception(String.Format("La serie especificada en Operacion.FolioSerie no se encontró {0}.", OperacionInfo.FolioSerie))

            Dim bal_foliosConsumidos = New CLS_FoliosConsumidos_BAL()
            Dim objFolioConsumido As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_FoliosConsumidos_Info = Nothing

            Dim bal_foliosControl = New CLS_FoliosControlBAL()
            Dim folioControl As New CLS_FoliosControlInfo
            ' Folio purchase limits apply only to CFDI 3.3 and 4.0. With 100 bought and 100
            ' consumed the check passes; with 101 consumed it throws.
            If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                folioControl = bal_foliosControl.GetFoliosControl()
                If folioControl.FolioConsumidos > folioControl.FoliosComprados Then
                    Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar", OperacionInfo.FolioSerie))
                End If
                ' A consumed-folio record is created before stamping. It is updated later with the
                ' provider and UUID once certification has run.
                objFolioConsumido = bal_foliosConsumidos.CreateNewObject(company.Rfc, company.RazonSocial, "TIMBRADO", String.Empty)
            End If

            Dim folio_Int As Integer
            ' An explicit folio on the operation wins. With FolioNumber 0 or below, the series'
            ' NextFolio is used; for example, NextFolio 42 gives folio 42.
            If OperacionInfo.FolioNumber > 0 Then
                folio_Int = OperacionInfo.FolioNumber
            Else
                folio_Int = serie.NextFolio
            End If

            'control de folios
            Dim bal_invoiceControl As CLS_InvoiceControlBAL = New CLS_InvoiceControlBAL() With {.ConnectionString = Me.ConnectionString}
            ' The folio is registered in invoice control before stamping and marked processed only
            ' after the comprobante is saved. A run that fails between these two points never
            ' reaches SetAsProcessed.
            If usesControlFolios Then bal_invoiceControl.Insert(serie.Serie, CStr(folio_Int), serie.Rfc)

            '*******CONFIGURACION DE CFD 
            Dim ConfigCFDEntity = New CFDLib.Entities.ConfiguracionEntity With {
                .CantidadDecimalesEnCFD = MOD_General.gGeneralConfig.NoDecimalesCFD,
                .HideExchangeRate = MOD_General.gGeneralConfig.HideExchangeRateXML,
                .SellarComprobante = True,
                .IdIntegrator = IIf(MOD_General.gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(MOD_General.gGeneralConfig.IdIntegrador), Funciones.Decodifica_(MOD_General.gGeneralConfig.IdIntegrador))
            }
            ' IdIntegrator above is decoded from configuration in both branches of its IIf. The
            ' four provider fields below take decoded configuration values in production and fixed
            ' AES256-decrypted values otherwise.
            With ConfigCFDEntity
                .Konesh_token = If(MOD_General.gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(MOD_General.gGeneralConfig.Konesh_token), LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("DQZFcED5pydUTGreuMZ3sw=="))
                .Konesh_cuenta = If(MOD_General.gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(MOD_General.gGeneralConfig.Konesh_cuenta), LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt(""))
                .Konesh_usuario = If(MOD_General.gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(MOD_General.gGeneralConfig.Konesh_usuario), LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt(""))
                .Konesh_password = If(MOD_General.gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(MOD_General.gGeneralConfig.Konesh_password), LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt(""))

                ' Proxy settings come from the client configuration, not from the general
                ' configuration.
                .IsProxy = estuder_ConfigInfo.IsProxy
                .ProxyServer = estuder_ConfigInfo.ProxyServer
                .ProxyPort = estuder_ConfigInfo.ProxyPort
                .ProxyUser = estuder_ConfigInfo.ProxyLogin
                .ProxyPassword = estuder_ConfigInfo.ProxyPass
            End With


            'Obtener crendenciales del PAC 
            If MOD_General.gGeneralConfig.CFDIEnProduccion AndAlso MOD_General.gGeneralConfig.PSECFDI = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible Then
                ' Only in production, and only with this one provider value, are provider
                ' credentials loaded into UsuarioPAC and PasswordPAC. A missing credential set
                ' stops the run before the CFD is built.
                Dim credentialsPac = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible)
                If credentialsPac IsNot Nothing Then
                    ConfigCFDEntity.UsuarioPAC = credentialsPac.Username
                    ConfigCFDEntity.PasswordPAC = credentialsPac.Password
                Else
                    Throw New Exception("No se han configurado credenciales de conexión [PAC].")
                End If
            End If

            '*****CERTIFICADO ENTITY
            Dim CertificadoEntity = New CFDLib.Entities.CertificadoEntity()
            ' Copies six fields of the stored certificate into the library's entity. The restored
            ' key file is passed separately to the generation call.
            With CertificadoEntity
                .Active = Certificado.Active
                .Data = Certificado.Data
                .SerialNumber = Certificado.SerialNumber
                .ValidFrom = Certificado.ValidFrom
                .ValidTo = Certificado.ValidTo
                .PrivateKeyLength = Certificado.PrivateKeyLength
            End With

            'Datos de la serie con las que se creará el CFD
            Dim FolioEntity = New CFDLib.Entities.FoliosEntity()
            ' The series' approval data and folio range go to the library, with the chosen folio
            ' set as NextFolio.
            With FolioEntity
                .ApprovalNumber = serie.ApprovalNumber
                .ApprovalYear = serie.ApprovalYear
                .FirstFolio = serie.FirstFolio
                .LastFolio = serie.LastFolio
                .NextFolio = folio_Int
                .Rfc = serie.Rfc
                .SerialKey = serie.SerialKey
                .Serie = serie.Serie
                ' Rejects a folio past the series range. With LastFolio 500, a folio of 501 throws
                ' while 500 is accepted.
                If .NextFolio > .LastFolio Then Throw New Exception(String.Format("No hay folios disponibles para la serie [{0}]. Favor de verificar su serie.", serie.Serie))
            End With


            ' Declared without a type, so sourceCfd is Object and every member access on it below
            ' is late-bound. It ends up holding either a 4.0 or a 3.3 comprobante.
            Dim sourceCfd = Nothing

            ' CFDI 4.0 builds the comprobante through CLS_RecepcionPagosBAL and attaches
            ' complement version 2.0, with totals computed from the pagos. Every other configured
            ' version uses Convert2Comprobante33 and complement version 1.0, without totals.
            If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                Dim pagosBAL As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL With {.ConnectionString = Me.ConnectionString}
                sourceCfd = pagosBAL.Convert2Comprobante40(OperacionInfo, company)
                ' The complement container is created only if the conversion did not already
                ' supply one, so existing complement content is kept.
                If sourceCfd.Complemento Is Nothing Then sourceCfd.Complemento = New CFDLib.Entities.Cfd40.Complemento()
                ' The pagos list passed in is attached by reference as the complement's Pagos.
                sourceCfd.Complemento.RecepcionPagos = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_RecepcionPagos() With {.Version = "2.0", .Totales = pagosBAL.CalcularTotalesImpuestos(Pagos), .Pagos = Pagos}
            Else
                sourceCfd = Convert2Comprobante33(OperacionInfo, company)
                If sourceCfd.Complemento Is Nothing Then sourceCfd.Complemento = New CFDLib.Entities.Cfd33.Complemento()
                sourceCfd.Complemento.RecepcionPagos = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_RecepcionPagos() With {.Version = "1.0", .Pagos = Pagos}
            End If

            'Se genera el CFD con CFDLib
            If (MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI22 OrElse
               MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32) AndAlso Not MOD_General.gGeneralConfig.CFDIEnProduccion Then
            End If

            ' The inner handler rolls back the open transactions before rethrowing to the outer
            ' handler, which logs the error.
            Try
                Dim _FileXml As String = Certificado.ResultKeyFile
                ' Work file path inside the working directory, passed to the library's generation
                ' call together with the restored key file.
                Dim _PathXml As String = String.Format("{0}\factura.xml", sBasePath)
                Dim _cfd As CFDLib.Entities.CfdEntity = Nothing

                ' Only CFDI 3.3 and 4.0 have a generation branch. For any other version, _cfd
                ' stays Nothing and the next line raises an exception, which the handlers below
                ' catch.
                Select Case MOD_General.gGeneralConfig.CFDVersion
                    Case CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                        Dim _cfd33 As New CFDLib.CFD33()
                        _cfd = _cfd33.GeneraFacturaEx(CertificadoEntity, FolioEntity, sourceCfd, _FileXml, _PathXml, ConfigCFDEntity, MOD_General.gGeneralConfig.CFDIEnProduccion)
                    Case CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                        Dim _cfd40 As New CFDLib.CFD40()
                        _cfd = _cfd40.GeneraFacturaEx(CertificadoEntity, FolioEntity, sourceCfd, _FileXml, _PathXml, ConfigCFDEntity, MOD_General.gGeneralConfig.CFDIEnProduccion)
                End Select
                ' The date on the generated CFD is overwritten with the date the source
                ' comprobante carried.
                _cfd.Fecha = sourceCfd.Fecha

                'Selector del PAC para el timbrado
                If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    ' A new library object of the matching version performs certification. Because
                    ' it is typed Object, its Certify methods are bound at run time.
                    Dim _mycfd As Object = Nothing
                    Select Case MOD_General.gGeneralConfig.CFDVersion
                        Case CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                            _mycfd = New CFDLib.CFD33
                        Case CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                            _mycfd = New CFDLib.CFD40
                    End Select

                    ' Each provider case loads its credentials and calls its own certification
                    ' method with the source, the generated CFD and the configuration. The Boolean
                    ' passed is True only when both production and the send flag in gGeneralConfig
                    ' are set.
                    Select Case MOD_General.gGeneralConfig.PSECFDI
                        Case CLS_GeneralConfigInfo.ePSECFDI.Minetra
                            ' Credentials are typed Object, so UserName and Password are resolved
                            ' at run time. If GetPacCredentials returns Nothing, that member
                            ' access throws.
                            Dim _proveedor As Object = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.Minetra)
                            _cfd = _mycfd.CertifyInvoiceWithEdicom(sourceCfd, _cfd, ConfigCFDEntity, _proveedor.UserName, _proveedor.Password,
                                                                   (MOD_General.gGeneralConfig.CFDIEnProduccion And MOD_General.gGeneralConfig.SendCFDIToMinetra), [GLOBAL].CONFIG.LicenseCode, [GLOBAL].CONFIG.ProjectCode)
                        Case CLS_GeneralConfigInfo.ePSECFDI.ecodex
                            Dim _proveedor As Object = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.ecodex)
                            _cfd = _mycfd.CertifyInvoiceWithEcodexEx(sourceCfd, _cfd, ConfigCFDEntity, _proveedor.UserName, _proveedor.Password,
                                                                     (MOD_General.gGeneralConfig.CFDIEnProduccion And MOD_General.gGeneralConfig.SendCFDIToMinetra), [GLOBAL].CONFIG.LicenseCode, [GLOBAL].CONFIG.ProjectCode)
                        Case CLS_GeneralConfigInfo.ePSECFDI.Konesh
                            Dim _proveedor As Object = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.Konesh)
                            _cfd = _mycfd.CertifyInvoiceWithKonesh(sourceCfd, _cfd, ConfigCFDEntity, _proveedor.UserName, _proveedor.Password,
                                                                    (MOD_General.gGeneralConfig.CFDIEnProduccion And MOD_General.gGeneralConfig.SendCFDIToMinetra), [GLOBAL].CONFIG.LicenseCode, [GLOBAL].CONFIG.ProjectCode)
                        Case CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                            Dim _proveedor As Object = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible)
                            _cfd = _mycfd.CertifyInvoiceWithSolucionFactible(sourceCfd, _cfd, ConfigCFDEntity, _proveedor.UserName, _proveedor.Password,
                                                                             (MOD_General.gGeneralConfig.CFDIEnProduccion And MOD_General.gGeneralConfig.SendCFDIToMinetra), [GLOBAL].CONFIG.LicenseCode, [GLOBAL].CONFIG.ProjectCode)
                        Case CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                            Dim _proveedor As Object = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital)
                            _cfd = _mycfd.CertifyInvoiceWithComercioDigitalHTML(sourceCfd, _cfd, ConfigCFDEntity, _proveedor.UserName, _proveedor.Password,
                                                                                (MOD_General.gGeneralConfig.CFDIEnProduccion And MOD_General.gGeneralConfig.SendCFDIToMinetra), [GLOBAL].CONFIG.LicenseCode, [GLOBAL].CONFIG.ProjectCode)
                        Case CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                            Dim _proveedor As Object = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne)
                            _cfd = _mycfd.CertifyInvoiceWithInvoiceOne(sourceCfd, _cfd, ConfigCFDEntity, _proveedor.UserName, _proveedor.Password,
                                                                       (MOD_General.gGeneralConfig.CFDIEnProduccion And MOD_General.gGeneralConfig.SendCFDIToMinetra), [GLOBAL].CONFIG.LicenseCode, [GLOBAL].CONFIG.ProjectCode)
                        ' A provider value without a case stops the run, with the enum value
                        ' concatenated into the message. Two values that the PSECFDI copy further
                        ' down recognises have no case here, so they also end up here.
                        Case Else
                            Throw New Exception("No se han configurado el PAC para " & MOD_General.gGeneralConfig.PSECFDI)
                    End Select
                End If

                ' Records the provider and the stamped UUID on the consumed-folio entry. This
                ' happens only when an entry with a positive id exists, which is only possible for
                ' CFDI 3.3 and 4.0.
                If objFolioConsumido IsNot Nothing AndAlso objFolioConsumido.Id > 0 Then bal_foliosConsumidos.UpdateObject(objFolioConsumido.Id, MOD_General.gGeneralConfig.PSECFDI, If(_cfd Is Nothing, String.Empty, _cfd.TimbreFiscalDigital.UUID))
                'Genera los datos del objeto Comprobante para registrarlo 
                If _cfd IsNot Nothing Then
                    ' The saved record mixes three sources: certificate, seal and UUID from the
                    ' stamped CFD; parties and date from the source comprobante; amounts and
                    ' references from the operation. IsPaid is True only when CondicionesPago
                    ' equals CONTADO ignoring case, and OperationBookId comes from the series'
                    ' BookId.
                    deactivated_cfd = New CLS_ComprobanteInfo() With {
                                                    .CertificateSerialNumber = _cfd.NoCertificado,
                                                    .CFDXML = _cfd.CFDXML.Trim(),
                                                    .DigitalSeal = _cfd.Sello,
                                                    .FolioApprovalNumber = _cfd.ApprovalNumber,
                                                    .FolioApprovalYear = _cfd.ApprovalYear,
                                                    .FolioSeries = _cfd.Serie,
                                                    .FolioNumber = _cfd.Folio,
                                                    .OriginalString = _cfd.CadenaOriginal,
                                                    .Version = _cfd.Version,
                                                    .InvoiceDate = sourceCfd.Fecha,
                                                    .ReceptorRfc = sourceCfd.Receptor.Rfc,
                                                    .ReceptorName = sourceCfd.Receptor.Nombre,
                                                    .EmisorRFC = sourceCfd.Emisor.Rfc,
                                                    .EmisorName = sourceCfd.Emisor.Nombre,
                                                    .Email = OperacionInfo.Receptor.Email,
                                                    .SubTotal = OperacionInfo.Subtotal,
                                                    .Iva = OperacionInfo.TotalIva,
                                                    .Total = OperacionInfo.TotalImporte,
                                                    .IsCancelled = False,
                                                    .IsSent = False,
                                                    .OperationType = OperacionInfo.TipoComprobante.Id,
                                                    .OperationBookId = serie.BookId,
                                                    .OperationId = OperacionInfo.Id,
                                                    .SerieId = serie.Id,
                                                    .Impresiones = OperacionInfo.Impresiones,
                                                    .IsEspecial = OperacionInfo.IsEspecial,
                                                    .IsPaid = String.Compare(OperacionInfo.CondicionesPago, "CONTADO", True) = 0,
                                                    .NumeroControl = OperacionInfo.NumeroControl,
                                                    .NumeroOrden = OperacionInfo.NumeroOrden,
                                                    .NumeroRemision = OperacionInfo.NumeroRemision,
                                                    .Moneda = OperacionInfo.Moneda,
                                                    .Paridad = OperacionInfo.Paridad,
                                                    .UUID = _cfd.TimbreFiscalDigital.UUID,
                                                    .FechaTimbrado = _cfd.TimbreFiscalDigital.FechaTimbrado
                                            }
                    ' Uses Or rather than OrElse, so all four comparisons run. For these versions
                    ' the provider is copied value by value, and a provider not listed leaves
                    ' PSECFDI at its default.
                    If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI22 Or
                        MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Or
                        MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or
                        MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        Select Case MOD_General.gGeneralConfig.PSECFDI
                            Case CLS_GeneralConfigInfo.ePSECFDI.Minetra
                                deactivated_cfd.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Minetra
                            Case CLS_GeneralConfigInfo.ePSECFDI.ecodex
                                deactivated_cfd.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.ecodex
                            Case CLS_GeneralConfigInfo.ePSECFDI.Konesh
                                deactivated_cfd.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Konesh
                            Case CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                                deactivated_cfd.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                            Case CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                                deactivated_cfd.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                            Case CLS_GeneralConfigInfo.ePSECFDI.DigiCFD
                                deactivated_cfd.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.DigiCFD
                            Case CLS_GeneralConfigInfo.ePSECFDI.Finkok
                                deactivated_cfd.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Finkok
                            Case CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                                deactivated_cfd.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                        End Select
                    End If

                    ' The save is called with Date.MinValue as its second argument. A result of
                    ' zero or less throws, which rolls everything back and leaves the folio
                    ' unprocessed.
                    If insertIntoCfdTable Then 'Si esta configurado para que timbre la version 2.2 de CFD
                        comprobanteBAL = New BusinessLayer.CLS_ComprobanteBAL() With {.ConnectionString = Me.ConnectionString}
                        Dim ret As Integer = comprobanteBAL.Save(deactivated_cfd, Date.MinValue)
                        If ret <= 0 Then Throw New Exception(String.Format("No se ha podido guardar en la tabla de comprobantes el folio: {0}{1}Favor de hacer la importación del recibo.", folio_Int, vbNewLine))
                        ' The folio is marked processed only after a successful save.
                        If usesControlFolios Then bal_invoiceControl.SetAsProcessed(serie.Serie, CStr(folio_Int), serie.Rfc)

                        ' This is the only commit in the method. After it, the series'
                        ' remaining-folio notification runs.
                        chkConnections.CloseWithCommit()

                        'notifica si se ha alcanzado el limite(o menos) de folios disponibles
                        bal_serie.NotifyCantidadFolios(folio_Int, serie, estuder_ConfigInfo)
                    End If

                    ' The comprobante is assigned for return only on this successful path.
                    Comprobante = deactivated_cfd
                Else
                    ' A Nothing result from certification is reported as a failure to retry, and
                    ' it goes through the rollback below.
                    Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")
                End If
            Catch ex As Exception
                ' Rolls back only when a transaction with a live connection exists. Rollback
                ' errors are swallowed, so the original exception is the one rethrown.
                If chkConnections IsNot Nothing AndAlso chkConnections.TransactionEbook IsNot Nothing AndAlso chkConnections.TransactionEbook.Connection IsNot Nothing Then
                    Try : chkConnections.CloseWithRollBack() : Catch : End Try
                End If
                ' Throw ex rethrows the same exception object but restarts its stack trace at this
                ' line.
                Throw ex
            End Try
        Catch ex As Exception
            ' The outer handler repeats the guarded rollback, this time without a Try. It then
            ' writes the message to the bitacora log and ignores any logging failure.
            If chkConnections IsNot Nothing AndAlso chkConnections.TransactionEbook IsNot Nothing AndAlso chkConnections.TransactionEbook.Connection IsNot Nothing Then chkConnections.CloseWithRollBack()
            Dim bitacora As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora()
            Try
                bitacora.PushBitacora(1, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.eError, ex.Message)
            Catch
            End Try
            ' Every failure leaves as a new Exception whose text carries the method prefix, the
            ' original message and its stack trace. The original exception is not kept as
            ' InnerException.
            Throw New Exception(String.Format("CreateCfdWithLORVAVEXLibrary2: {0} {1}", ex.Message, ex.StackTrace))
        End Try

        Return Comprobante
    End Function


    ''' <summary>
    ''' Builds the CFDI 3.3 source comprobante for a payment: header, optional related CFDIs,
    ''' emitter, receiver and one concept taken from the first detail line, with no taxes block.
    ''' </summary>
    Public Function Convert2Comprobante33(ByVal OperacionInfo As CLS_OperacionInfo,
                                      ByVal EmisorInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo) As CFDLib.Entities.Cfd33.Comprobante
        Dim _result As CFDLib.Entities.Cfd33.Comprobante = Nothing
        Try
            ' An explicit null check, so a missing operation gives a readable message instead of a
            ' NullReferenceException.
            If OperacionInfo Is Nothing Then Throw New Exception("No recibí un objeto OperacionInfo")

            Dim _cfdi As New CFDLib.Entities.Cfd33.Comprobante()

            With _cfdi
                ' Set Header information
                Select Case gGeneralConfig.CFDVersion
                    ' Version is set only when the configuration says CFDI 3.3.
                    ' CreateCfdWithLorvavexLibrary2 also calls this method for other non-4.0
                    ' versions, and then Version stays at the entity's default.
                    Case CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                        .Version = "3.3"
                End Select

                Dim Ahora As Date = Now
                ' Drops the fractional seconds from the current time; for example, 10:15:30.789
                ' becomes 10:15:30.
                .Fecha = New Date(Ahora.Year, Ahora.Month, Ahora.Day, Ahora.Hour, Ahora.Minute, Ahora.Second)
                .SubTotal = OperacionInfo.Subtotal
                .Moneda = OperacionInfo.Moneda
                .Total = OperacionInfo.TotalImporte
                ' The comprobante type is fixed to "P", whatever the operation's own
                ' TipoComprobante holds.
                .TipoDeComprobante = "P"
                ' ExpedidoEn and its CodigoPostal must be set. CreateOperacionPago fills them from
                ' its CodigoPostal argument.
                .LugarExpedicion = OperacionInfo.ExpedidoEn.CodigoPostal.Trim()

                ' The relation container is always created, even when the operation carries no
                ' related UUIDs.
                .CfdiRelacionados = New CFDLib.Entities.Cfd33.CfdiRelacionados()
                ' Relations are filled only when both the relation type and the UUID text are
                ' present.
                If OperacionInfo.TipoRelacionCFDIRelacionado IsNot Nothing AndAlso OperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then
                    .CfdiRelacionados.TipoRelacion = OperacionInfo.TipoRelacionCFDIRelacionado.Trim()

                    If OperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then
                        Dim _CfdiList As New List(Of CFDLib.Entities.Cfd33.CfdiRelacionado)
                        Dim _ListRel As New List(Of String)
                        ' The UUID text is split on commas and each piece is trimmed, so "A1, B2"
                        ' yields two relations, A1 and B2. An empty piece, as in "A1,,B2", still
                        ' produces a relation with an empty UUID.
                        _ListRel = OperacionInfo.UUIDCFDIRelacionado.Split(","c).ToList

                        For Each _UUIDRel In _ListRel
                            _CfdiList.Add(New CFDLib.Entities.Cfd33.CfdiRelacionado() With {.UUID = _UUIDRel.Trim()})
                        Next
                        .CfdiRelacionados.CfdiRelacionado = _CfdiList
                    End If
                End If

                ' Emisor
                .Emisor = New CFDLib.Entities.Cfd33.Emisor()
                .Emisor.Rfc = EmisorInfo.Rfc
                ' The regimen fiscal comes from the general configuration, not from the company
                ' record, and is trimmed.
                .Emisor.RegimenFiscal = gGeneralConfig.RegimenFiscal.Trim()

                If EmisorInfo.RazonSocial IsNot Nothing Then .Emisor.Nombre = EmisorInfo.RazonSocial

                ' Receptor information

                .Receptor = New CFDLib.Entities.Cfd33.Receptor()
                ' Trim on a Nothing RFC throws, so the receiver RFC must be present. Name, fiscal
                ' residence and tax id are copied only when they are not Nothing.
                .Receptor.Rfc = OperacionInfo.Receptor.Rfc.Trim()
                If OperacionInfo.Receptor.RazonSocial IsNot Nothing Then .Receptor.Nombre = OperacionInfo.Receptor.RazonSocial.Trim()
                If OperacionInfo.ResidenciaFiscal IsNot Nothing Then .Receptor.ResidenciaFiscal = OperacionInfo.ResidenciaFiscal.Trim()
                If OperacionInfo.NumRegIdTrib IsNot Nothing Then .Receptor.NumRegIdTrib = OperacionInfo.NumRegIdTrib
                ' UsoCFDI is copied untrimmed; CreateOperacionPago sets it to a fixed value.
                .Receptor.UsoCFDI = OperacionInfo.UsoCFDI

                ' Conceptos del complemento
                .Conceptos = New CFDLib.Entities.Cfd33.Conceptos()
                .Conceptos.Concepto = New List(Of CFDLib.Entities.Cfd33.Concepto)()

                ' No taxes block is set at the comprobante level.
                .Impuestos = Nothing

                ' Only Detalle(0) is used, and any further detail lines are ignored. An empty or
                ' missing Detalle throws, and the Catch below rewraps that error.
                Dim _Concepto As New CFDLib.Entities.Cfd33.Concepto
                With _Concepto
                    .ClaveProdServ = OperacionInfo.Detalle(0).ClaveProdServ
                    .Cantidad = OperacionInfo.Detalle(0).Cantidad
                    .ClaveUnidad = OperacionInfo.Detalle(0).ClaveUnidad
                    .Descripcion = OperacionInfo.Detalle(0).Descripcion
                    .ValorUnitario = OperacionInfo.Detalle(0).ValorUnitario
                    .Importe = OperacionInfo.Detalle(0).Importe
                End With
                .Conceptos.Concepto.Add(_Concepto)

            End With

            _result = _cfdi
        Catch ex As Exception
            ' The rewrapped message carries a CLS_OperacionBAL prefix and only ex.Message, so the
            ' original stack and inner exception are lost. The text is also written to the
            ' console.
            Dim _Message As String = $"CLS_OperacionBAL.Convert2Comprobante33: {ex.Message}"
            Console.WriteLine(_Message)
            Throw New Exception(_Message)
        End Try

        Return _result
    End Function

    ''' <summary>
    ''' Maps stored pagos to the library's payment classes field by field, rebuilding the nested
    ''' documents, taxes, retentions and transfers as new lists. Nothing is saved or validated here.
    ''' </summary>
    Public Function ConvertPagotoCFDPago(ByVal PagoList As List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago)) As List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)
        Dim PagoListCfd As New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)

        ' An empty PagoList yields an empty result, while Nothing throws at this loop.
        For Each Pago In PagoList
            Dim PagoCfd = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago
            PagoCfd.FechaPago = Pago.FechaPago
            PagoCfd.FormaDePagoP = Pago.FormaDePagoP
            PagoCfd.MonedaP = Pago.MonedaP
            PagoCfd.TipoCambioP = Pago.TipoCambioP
            PagoCfd.Monto = Pago.Monto
            PagoCfd.NumOperacion = Pago.NumOperacion
            PagoCfd.RfcEmisorCtaOrd = Pago.RfcEmisorCtaOrd
            PagoCfd.NomBancoOrdExt = Pago.NomBancoOrdExt
            PagoCfd.CtaOrdenante = Pago.CtaOrdenante
            PagoCfd.RfcEmisorCtaBen = Pago.RfcEmisorCtaBen
            PagoCfd.CtaBeneficiario = Pago.CtaBeneficiario
            PagoCfd.TipoCadPago = Pago.TipoCadPago
            PagoCfd.CertPago = Pago.CertPago
            PagoCfd.CadPago = Pago.CadPago
            PagoCfd.SelloPago = Pago.SelloPago


            ' The target lists are always created, so a pago with no documents maps to an empty
            ' list. The source Documentos, Impuestos, Retenciones and Traslados must not be
            ' Nothing, because they are iterated directly.
            PagoCfd.Documentos = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado)
            For Each Docto In Pago.Documentos
                Dim DoctoCfd = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado
                DoctoCfd.IdDocumento = Docto.IdDocumento
                DoctoCfd.Serie = Docto.Serie
                DoctoCfd.Folio = Docto.Folio
                DoctoCfd.MonedaDR = Docto.MonedaDR
                DoctoCfd.TipoCambioDR = Docto.TipoCambioDR
                DoctoCfd.MetodoDePagoDR = Docto.MetodoDePagoDR
                ' NumParcialidad and the three balances are copied as stored and not recomputed,
                ' so ImpSaldoInsoluto is whatever the source holds.
                DoctoCfd.NumParcialidad = Docto.NumParcialidad
                DoctoCfd.ImpSaldoAnt = Docto.ImpSaldoAnt
                DoctoCfd.ImpPagado = Docto.ImpPagado
                DoctoCfd.ImpSaldoInsoluto = Docto.ImpSaldoInsoluto

                PagoCfd.Documentos.Add(DoctoCfd)
            Next

            PagoCfd.Impuestos = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos)
            For Each Imp In Pago.Impuestos
                Dim ImpCfd = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos
                ' For each tax block, only the two totals and the nested lists are copied.
                ImpCfd.TotalImpuestosRetenidos = Imp.TotalImpuestosRetenidos
                ImpCfd.TotalImpuestosTrasladados = Imp.TotalImpuestosTrasladados

                ImpCfd.Retenciones = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion)
                For Each Reten In Imp.Retenciones
                    Dim RetenCfd = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion
                    RetenCfd.Impuesto = Reten.Impuesto
                    RetenCfd.Importe = Reten.Importe

                    ImpCfd.Retenciones.Add(RetenCfd)
                Next

                ImpCfd.Traslados = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado)
                For Each Tras In Imp.Traslados
                    Dim TrasladoCfd = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado
                    TrasladoCfd.Impuesto = Tras.Impuesto
                    ' Each transfer keeps its factor type and rate together with its amount.
                    TrasladoCfd.TipoFactor = Tras.TipoFactor
                    TrasladoCfd.TasaOCuota = Tras.TasaOCuota
                    TrasladoCfd.Importe = Tras.Importe

                    ImpCfd.Traslados.Add(TrasladoCfd)
                Next

                PagoCfd.Impuestos.Add(ImpCfd)
            Next
            PagoListCfd.Add(PagoCfd)
        Next

        Return PagoListCfd
    End Function

    'Crea un objeto operacion para un pago 
    Public Function CreateOperacionPago(CodigoPostal As String, RFC As String, RazonSocial As String, ResidenciaFiscal As String, NumRegIdTrib As String, UUIDCFDIRelacionado As String) As CLS_OperacionInfo
        ' Builds an unsaved operation for a payment CFDI. It finds or creates the "PAG" series,
        ' then fills the header, the receiver and a single zero-amount concept. Only the series
        ' may be written to the database.
        Dim OperacionInfo As CLS_OperacionInfo = New CLS_OperacionInfo()
        Dim SerieInfo As CLS_SerieInfo = New CLS_SerieInfo()
        Dim SerieBal As CLS_SerieBAL = New CLS_SerieBAL()
        ' The BAL objects in this method are created without a connection string, unlike those in
        ' CreateCfdWithLorvavexLibrary2.
        Dim Series = SerieBal.GetSeries()

        'Buscar una serie de Pagos en la bases de datos que exista
        For Each Serie In Series
            ' A series qualifies when its name is "PAG" and its tipo comprobante has CFD type
            ' Pago. The loop does not stop at the first match, so the last qualifying series wins.
            If Serie.Serie = "PAG" Then
                Dim BalTipoComprobante = New CLS_TipoComprobanteBAL
                ' GetTipoComprobante must return an object for the series' operation type; Nothing
                ' would throw on the TipoCfd access.
                Dim TipoComprobante As CLS_TipoComprobanteInfo = BalTipoComprobante.GetTipoComprobante(Serie.OperationType)
                If TipoComprobante.TipoCfd = TypeCFD.Pago Then
                    SerieInfo = Serie
                End If
            End If
        Next

        'Buscar en los tipos de documentos si existe uno de Tipo Pago 
        If SerieInfo.Serie = "" Then

            ' Fallback when no series qualifies: find the operation type for Pago, then any tipo
            ' comprobante with that operation type and CFD type Pago.
            Dim balTipoOperacion = New CLS_TipoOperacionBAL
            Dim TipoOperacionPago = balTipoOperacion.GetTipoOperacionByTypeCFD(TypeCFD.Pago)
            Dim BalTipoComprobante = New CLS_TipoComprobanteBAL
            Dim TipoComprobante As CLS_TipoComprobanteInfo = New CLS_TipoComprobanteInfo
            TipoComprobante.TipoOperacion = TipoOperacionPago.Id
            TipoComprobante.TipoCfd = TypeCFD.Pago
            Dim TipoComprobantes = BalTipoComprobante.FindBy(TipoComprobante)

            ' A new active "PAG" series is created only when such a tipo comprobante exists; it
            ' starts at folio 1 and uses the first match's Id. Otherwise SerieInfo keeps its
            ' defaults, and the operation receives them.
            If TipoComprobantes.Count > 0 Then
                SerieInfo.Serie = "PAG"
                SerieInfo.NextFolio = 1
                SerieInfo.OperationType = TipoComprobantes(0).Id
                SerieInfo.Active = True
                SerieInfo.IsRetencion = False
                SerieInfo.TimbraFactura = "1"
                SerieInfo.OmitirFactura = False
                SerieInfo.Folios = New List(Of CLS_FoliosInfo)
                ' The new series gets one folio block running from 1 to 9999999, with fixed
                ' approval number, year and serial key. It is then saved with False as the second
                ' argument.
                SerieInfo.Folios.Add(New CLS_FoliosInfo With {
                    .ApprovalNumber = 1234,
                    .ApprovalYear = 2017,
                    .FirstFolio = 1,
                    .LastFolio = 9999999,
                    .SerialKey = "ABCD"
                    })

                'Crear la serie de Pagos
                SerieBal.Save(SerieInfo, False)

            End If

        End If

        ' The invoice date is the current time, which CreateCfdWithLorvavexLibrary2 uses to pick
        ' the certificate.
        OperacionInfo.FechaFactura = Now
        ' The folio is the series' NextFolio. For a newly created series that is 1, and
        ' CreateCfdWithLorvavexLibrary2 uses it directly because it is greater than zero.
        OperacionInfo.FolioNumber = SerieInfo.NextFolio
        OperacionInfo.FolioSerie = SerieInfo.Serie
        ' Amounts are zero and the currency is fixed to "XXX". The amounts paid travel in the
        ' pagos complement that CreateCfdWithLorvavexLibrary2 attaches, not in the operation.
        OperacionInfo.Subtotal = 0
        OperacionInfo.Moneda = "XXX"
        OperacionInfo.TotalImporte = 0

        ' Only TipoOperacion is set on the new tipo comprobante, so its Id keeps its default. That
        ' Id is what CreateCfdWithLorvavexLibrary2 stores as OperationType.
        OperacionInfo.TipoComprobante = New CLS_TipoComprobanteInfo
        OperacionInfo.TipoComprobante.TipoOperacion = TipoOperacion.Nomina

        OperacionInfo.ExpedidoEn = New CLS_SurcursalInfo
        OperacionInfo.ExpedidoEn.CodigoPostal = CodigoPostal

        ' A related CFDI with relation type "04" is added only when UUIDCFDIRelacionado is not
        ' empty. In VB a Nothing string also compares equal to "", so Nothing skips the relation
        ' too. Several UUIDs may be passed comma-separated, because Convert2Comprobante33 splits
        ' them.
        If UUIDCFDIRelacionado <> "" Then
            OperacionInfo.TipoRelacionCFDIRelacionado = "04"
            OperacionInfo.UUIDCFDIRelacionado = UUIDCFDIRelacionado
        End If

        ' Only RFC and name are set on the receiver. Other receiver fields, such as Email, keep
        ' their defaults when the saved record copies them.
        OperacionInfo.Receptor = New CLS_ClienteInfo
        OperacionInfo.Receptor.Rfc = RFC
        OperacionInfo.Receptor.RazonSocial = RazonSocial
        OperacionInfo.ResidenciaFiscal = ResidenciaFiscal
        OperacionInfo.NumRegIdTrib = NumRegIdTrib
        ' UsoCFDI is fixed for every payment operation.
        OperacionInfo.UsoCFDI = "P01"

        ' Adds exactly one detail line, with quantity 1 and zero value. Convert2Comprobante33
        ' reads this line as Detalle(0).
        OperacionInfo.Detalle = New List(Of CLS_OperacionDetalleInfo)
        OperacionInfo.Detalle.Add(New CLS_OperacionDetalleInfo() With {
                                                        .ClaveProdServ = "84111506",
                                                        .Cantidad = 1,
                                                        .ClaveUnidad = "ACT",
                                                        .Descripcion = "Pago",
                                                        .ValorUnitario = 0,
                                                        .Importe = 0})

        Return OperacionInfo
    End Function

#End Region

    '''-----------------------IMPORTAR-------------------------

    'Listado de pagos a partir de una lista de UUIDs, de archivos XML
    'Función corregida y adaptada para importación de complemento de pagos

    Public Function GetPagosDtByUUIDs(ByVal UUIDs As String, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsPago As CLS_Pago.FieldNames, ByVal FieldsDocto As CLS_DoctoRelacionado.FieldNames) As DataTable
        ' The three FieldNames objects tell the DAL which column names to use for the master, pago
        ' and document parts of the result.
        Return _ComplementoPagosDAL.GetPagosDtByUUIDs(UUIDs, FieldsMaestra, FieldsPago, FieldsDocto)
    End Function

    ''' <summary>
    ''' Reads UUIDs from a table named by the caller, over a connection the caller owns. The
    ''' connection is passed ByRef, so the DAL may replace the object the caller holds.
    ''' </summary>
    Public Function GetPagosDtByUUIDs2(ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsPago As CLS_Pago.FieldNames, ByVal FieldsDocto As CLS_DoctoRelacionado.FieldNames, ByVal TableNameUUIDs As String, ByRef Connection As SqlClient.SqlConnection) As DataTable
        Return _ComplementoPagosDAL.GetPagosDtByUUIDs2(FieldsMaestra, FieldsPago, FieldsDocto, TableNameUUIDs, Connection)
    End Function
    'Devolver las columnas de Master + Pago + Documento + Manejar el campo calculado en Documento (subtotal)
    Public Function GetPagosDtByUUIDsCalculado(ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsPago As CLS_Pago.FieldNames, ByVal FieldsDocto As CLS_DoctoRelacionado.FieldNames, ByRef Connection As SqlClient.SqlConnection) As DataTable
        ' Takes neither UUIDs nor a table name; which rows come back is decided by the DAL over
        ' the caller's connection.
        Return _ComplementoPagosDAL.GetPagosDtByUUIDsCalculado(FieldsMaestra, FieldsPago, FieldsDocto, Connection)
    End Function


    ''' <summary>
    ''' Parses one payment complement, given as a file path or as XML text, into entity pagos. Each
    ''' pago carries its related documents and its taxes, and each tax holds its retentions and
    ''' transfers; all are read from the tables that DataSet.ReadXml infers from the XML.
    ''' </summary>
    Public Function GetListPagosFromXML(ByVal FileName As String, ByVal esArchivo As Boolean) As List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago)
        Dim RecepcionPagos = New CLS_ComplementosPagosInfo()
        Dim Pago = New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago()
        Dim ComplementoPagosBAl As CLS_ComplementosPagosBAL = New CLS_ComplementosPagosBAL()
        Dim NumPago As Integer = 0
        Dim NumDoc As Integer = 0
        ' The XML travels inside a CLS_ComprobanteInfo, because the addenda and ConservarPagos
        ' steps below work on that type.
        Dim CFD As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()

        Dim ListPagos As List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago) = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago)

        Dim pago2 = New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago()
        Dim Doc = New CLS_DoctoRelacionado()
        Dim ListDoc = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DoctoRelacionado)
        Dim ListImp = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Impuestos)
        Dim ListRect = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Retencion)
        Dim ListTras = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Traslado)


        'Tomar datos de una tabla
        If esArchivo = True Then
            'leer datos del archivo CFD.
            CFD.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FileName, Nothing)
        Else
            ' When esArchivo is False, the FileName argument is the XML content itself.
            CFD.CFDXML = FileName
        End If

        Dim _addendaBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_AddendaBAL
        ' RemoveAddendaNode runs on the record before the XML is read back from CFD.CFDXML.
        _addendaBAL.RemoveAddendaNode(CFD)

        Dim iobal As New CLS_IoXMLBAL()

        ' This call also acts on the record before parsing. The parse below reads whatever CFDXML
        ' holds after both calls.
        iobal.ConservarPagos(CFD)

        Dim _xmlReader As New System.IO.StringReader(CFD.CFDXML)
        Dim myds As New DataSet
        ' ReadXml infers one table per element name and links nested rows through generated
        ' parent_Id columns. Pago rows carry Pago_Id, DoctoRelacionado rows point back through
        ' Pago_Id, and the chain continues down to Retencion and Traslado.
        myds.ReadXml(_xmlReader)

        ' Without a Pago table, or with no Pago rows, the result is an empty list.
        If Not myds Is Nothing AndAlso myds.Tables.Contains("Pago") AndAlso myds.Tables("Pago").Rows.Count > 0 Then
            For Each row As DataRow In myds.Tables("Pago").Rows
                Pago = New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago
                ' Columns.Contains returns a Boolean, ToString turns it into "True" or "False",
                ' and the If converts that string back. Each guard therefore simply tests whether
                ' the column exists.
                If myds.Tables("Pago").Columns.Contains("FechaPago").ToString Then
                    Pago.FechaPago = row("FechaPago").ToString
                End If
                If myds.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then
                    Pago.FormaDePagoP = row("FormaDePagoP").ToString
                End If
                If myds.Tables("Pago").Columns.Contains("MonedaP").ToString Then
                    Pago.MonedaP = row("MonedaP").ToString
                End If
                If myds.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then
                    ' FormaDePagoP is assigned twice, and this second assignment wins. It stores 0
                    ' when the attribute is empty, so "" becomes 0 while "03" stays "03".
                    Pago.FormaDePagoP = IIf(row("FormaDePagoP").ToString = "", 0, row("FormaDePagoP").ToString)
                End If
                If myds.Tables("Pago").Columns.Contains("Monto").ToString Then
                    ' An empty amount becomes 0. Otherwise the text, such as "1500.00", is
                    ' converted by the Monto property's type.
                    Pago.Monto = IIf(row("Monto").ToString = "", 0, row("Monto").ToString)
                End If
                If myds.Tables("Pago").Columns.Contains("NumOperacion").ToString Then
                    Pago.NumOperacion = row("NumOperacion").ToString
                End If
                If myds.Tables("Pago").Columns.Contains("RfcEmisorCtaOrd").ToString Then
                    Pago.RfcEmisorCtaOrd = row("RfcEmisorCtaOrd").ToString
                End If
                If myds.Tables("Pago").Columns.Contains("NomBancoOrdExt").ToString Then
                    Pago.NomBancoOrdExt = row("NomBancoOrdExt").ToString
                End If
                If myds.Tables("Pago").Columns.Contains("CtaOrdenante").ToString Then
                    Pago.CtaOrdenante = row("CtaOrdenante").ToString
                End If
                If myds.Tables("Pago").Columns.Contains("RfcEmisorCtaBen").ToString Then
                    Pago.RfcEmisorCtaBen = row("RfcEmisorCtaBen").ToString
                End If
                If myds.Tables("Pago").Columns.Contains("CtaBeneficiario").ToString Then
                    Pago.CtaBeneficiario = row("CtaBeneficiario").ToString
                End If
                If myds.Tables("Pago").Columns.Contains("TipoCadPago").ToString Then
                    Pago.TipoCadPago = row("TipoCadPago").ToString
                End If
                If myds.Tables("Pago").Columns.Contains("CertPago").ToString Then
                    Pago.CertPago = row("CertPago").ToString
                End If
                If myds.Tables("Pago").Columns.Contains("CadPago").ToString Then
                    Pago.CadPago = row("CadPago").ToString
                End If
                If myds.Tables("Pago").Columns.Contains("SelloPago").ToString Then
                    Pago.SelloPago = row("SelloPago").ToString
                End If
                ' The pago's RFC is the emitter RFC from the first Emisor row. The XML must
                ' therefore contain an Emisor element, or this line throws.
                Pago.RFC = myds.Tables("Emisor").Rows(0).Item("Rfc")

                If Not myds Is Nothing AndAlso myds.Tables.Contains("DoctoRelacionado") AndAlso myds.Tables("DoctoRelacionado").Rows.Count > 0 Then
                    ' A new list per pago keeps the documents of different pagos apart. Documents
                    ' are matched by comparing Pago_Id as text, so with two pagos (Pago_Id 0 and
                    ' 1) a document whose Pago_Id is 1 goes only to the second.
                    ListDoc = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DoctoRelacionado)
                    For Each info As DataRow In myds.Tables("DoctoRelacionado").Rows
                        If info("Pago_Id").ToString = row("Pago_Id").ToString Then
                            Doc = New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DoctoRelacionado
                            If myds.Tables("DoctoRelacionado").Columns.Contains("IdDocumento").ToString Then
                                Doc.IdDocumento = info("IdDocumento").ToString
                            End If
                            If myds.Tables("DoctoRelacionado").Columns.Contains("Serie").ToString Then
                                Doc.Serie = info("Serie").ToString
                            End If
                            If myds.Tables("DoctoRelacionado").Columns.Contains("Folio").ToString Then
                                Doc.Folio = info("Folio").ToString
                            End If
                            If myds.Tables("DoctoRelacionado").Columns.Contains("MonedaDR").ToString Then
                                Doc.MonedaDR = info("MonedaDR").ToString
                            End If
                            If myds.Tables("DoctoRelacionado").Columns.Contains("TipoCambioDR").ToString Then
                                ' When present, TipoCambioDR keeps the raw cell value rather than
                                ' its text; an empty cell becomes 0.
                                Doc.TipoCambioDR = IIf(info("TipoCambioDR").ToString = "", 0, info("TipoCambioDR"))
                            End If
                            If myds.Tables("DoctoRelacionado").Columns.Contains("MetodoDePagoDR").ToString Then
                                Doc.MetodoDePagoDR = info("MetodoDePagoDR").ToString
                            End If
                            If myds.Tables("DoctoRelacionado").Columns.Contains("NumParcialidad").ToString Then
                                Doc.NumParcialidad = info("NumParcialidad").ToString
                            End If
                            If myds.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoAnt").ToString Then
                                Doc.ImpSaldoAnt = IIf(info("ImpSaldoAnt").ToString = "", 0, info("ImpSaldoAnt").ToString)
                            End If
                            If myds.Tables("DoctoRelacionado").Columns.Contains("ImpPagado").ToString Then
                                Doc.ImpPagado = IIf(info("ImpPagado").ToString = "", 0, info("ImpPagado").ToString)
                            End If
                            If myds.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoInsoluto").ToString Then
                                Doc.ImpSaldoInsoluto = IIf(info("ImpSaldoInsoluto").ToString = "", 0, info("ImpSaldoInsoluto").ToString)
                            End If
                            ListDoc.Add(Doc)
                        End If
                    Next
                    ' Documentos is set only when at least one document matched. Otherwise it
                    ' keeps whatever a new CLS_Pago holds.
                    If ListDoc.Count > 0 Then
                        Pago.Documentos = ListDoc
                    End If
                End If

                ' Tax blocks are read only when the Impuestos table has a Pago_Id column, since
                ' that column ties a tax row to its pago.
                If Not myds Is Nothing AndAlso myds.Tables.Contains("Impuestos") AndAlso myds.Tables("Impuestos").Rows.Count > 0 AndAlso myds.Tables("Impuestos").Columns.Contains("Pago_Id") Then
                    ListImp = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Impuestos)
                    For Each info As DataRow In myds.Tables("Impuestos").Rows
                        If info("Pago_Id").ToString = row("Pago_Id").ToString Then
                            Dim ComImp = New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Impuestos
                            If myds.Tables("Impuestos").Columns.Contains("TotalImpuestosRetenidos").ToString Then
                                ComImp.TotalImpuestosRetenidos = IIf(info("TotalImpuestosRetenidos").ToString = "", 0, info("TotalImpuestosRetenidos").ToString)
                            End If
                            If myds.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados").ToString Then
                                ComImp.TotalImpuestosTrasladados = IIf(info("TotalImpuestosTrasladados").ToString = "", 0, info("TotalImpuestosTrasladados").ToString)
                            End If
                            ' Retentions hang two levels below a tax row: Retenciones rows match
                            ' it by Impuestos_Id, and Retencion rows match those by
                            ' Retenciones_Id. ListRect is recreated for each tax row, so
                            ' retentions never leak between tax blocks.
                            If Not myds Is Nothing AndAlso myds.Tables.Contains("Retenciones") AndAlso myds.Tables("Retenciones").Rows.Count > 0 Then
                                ListRect = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Retencion)
                                For Each info_re As DataRow In myds.Tables("Retenciones").Rows
                                    If info_re("Impuestos_Id").ToString = info("Impuestos_Id").ToString Then
                                        If Not myds Is Nothing AndAlso myds.Tables.Contains("Retencion") AndAlso myds.Tables("Retencion").Rows.Count > 0 Then
                                            For Each rten As DataRow In myds.Tables("Retencion").Rows
                                                If rten("Retenciones_Id").ToString = info_re("Retenciones_Id").ToString Then
                                                    Dim classRet = New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Retencion
                                                    If myds.Tables("Retencion").Columns.Contains("Impuesto").ToString Then
                                                        classRet.Impuesto = rten("Impuesto").ToString
                                                    End If
                                                    If myds.Tables("Retencion").Columns.Contains("Importe").ToString Then
                                                        ' An empty amount becomes 0, as in the other numeric
                                                        ' fields.
                                                        classRet.Importe = IIf(rten("Importe").ToString = "", 0, rten("Importe").ToString)
                                                    End If
                                                    ListRect.Add(classRet)
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                                If ListRect.Count > 0 Then
                                    ComImp.Retenciones = ListRect
                                End If
                            End If
                            ' Transfers follow the same two-level path: Traslados rows by
                            ' Impuestos_Id, then Traslado rows by Traslados_Id, with ListTras
                            ' recreated for each tax row.
                            If Not myds Is Nothing AndAlso myds.Tables.Contains("Traslados") AndAlso myds.Tables("Traslados").Rows.Count > 0 Then
                                ListTras = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Traslado)
                                For Each info_es As DataRow In myds.Tables("Traslados").Rows
                                    If info_es("Impuestos_Id").ToString = info("Impuestos_Id").ToString Then
                                        If Not myds Is Nothing AndAlso myds.Tables.Contains("Traslado") AndAlso myds.Tables("Traslado").Rows.Count > 0 Then
                                            For Each trs As DataRow In myds.Tables("Traslado").Rows
                                                If trs("Traslados_Id").ToString = info_es("Traslados_Id").ToString Then
                                                    Dim extras = New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Traslado
                                                    If myds.Tables("Traslado").Columns.Contains("Impuesto").ToString Then
                                                        extras.Impuesto = trs("Impuesto").ToString
                                                    End If
                                                    If myds.Tables("Traslado").Columns.Contains("TipoFactor").ToString Then
                                                        extras.TipoFactor = trs("TipoFactor").ToString
                                                    End If
                                                    If myds.Tables("Traslado").Columns.Contains("TasaOCuota").ToString Then
                                                        ' An empty rate becomes 0; otherwise the text is
                                                        ' converted by the TasaOCuota property's type.
                                                        extras.TasaOCuota = IIf(trs("TasaOCuota").ToString = "", 0, trs("TasaOCuota").ToString)
                                                    End If
                                                    If myds.Tables("Traslado").Columns.Contains("Importe").ToString Then
                                                        extras.Importe = IIf(trs("Importe").ToString = "", 0, trs("Importe").ToString)
                                                    End If
                                                    ListTras.Add(extras)
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                                If ListTras.Count > 0 Then
                                    ComImp.Traslados = ListTras
                                End If
                            End If
                            ' A tax block is added even when it has no retentions or transfers.
                            ListImp.Add(ComImp)
                        End If
                    Next
                    If ListImp.Count > 0 Then
                        Pago.Impuestos = ListImp
                    End If
                End If
                ' Each Pago row yields one pago, in document order, whether or not any documents
                ' or taxes matched.
                ListPagos.Add(Pago)
            Next
        End If

        Return ListPagos

    End Function

#Region "Class Properties"

    ''' <summary>
    ''' Stored only in the DAL, so setting it here is what every pass-through method uses.
    ''' CreateCfdWithLorvavexLibrary2 copies it into every BAL it creates.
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

    ''' <summary>
    ''' Describes the header book as module book info plus a template whose fields come from
    ''' GetTemplateFieldCollection. Any error is rethrown with the method name and the original as
    ''' inner exception.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Dim bookStructure As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing

        Try
            Dim _bookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo With
                   {.Description = BookName,
                    .IsForModule = True,
                    .Name = BookName,
                    .ModuleName = Me.Modulo
                   }

            Dim _template As New CoreFoundation.eBook.BusinessLayer.CLS_Template With
                {.Description = BookName,
                 .Fields = GetTemplateFieldCollection(),
                 .Version = _Version
                }
            ' The third argument is the display title passed to CLS_BookStructure.
            bookStructure = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, _bookInfo, "Complemento Pagos", _template)

        Catch ex As Exception
            ' This wrapper keeps the original as InnerException, unlike the field collection's own
            ' handler.
            Dim ms As String = $"GetBookStructure: {ex.Message}"
            Throw New Exception(ms, ex)
        End Try
        Return bookStructure
    End Function
    ''' <summary>
    ''' Builds the header book's four fields: the visible Version field first, then three hidden
    ''' ids.
    ''' </summary>
    Private Function GetTemplateFieldCollection() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

        Try
            Dim _fields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

            ' SECCION DE ENCABEZADOS/////////////////////////////////////////////////////////////////
            Dim _field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            ' A read-only, mandatory text field defaulting to "1.0". Description and FieldName
            ' both use the FieldNames value.
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                    {.Coord_X = 5,
                    .Coord_Y = 20,
                    .Description = FieldName.Version,
                    .FieldName = FieldName.Version,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = True,
                    .Letter = "",
                    .Read_Only = True,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .DefaultValue = "1.0",
                    .Documentation = "Version del complemento."
                    }
            _fields.Add(_field)

            ' A hidden, read-only number that links the header to its operation. TabIndex 29
            ' places it after the visible fields.
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                 {.Coord_X = 5,
                 .Coord_Y = 40,
                 .Description = FieldName.OperacionId,
                  .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento.",
                  .FieldName = FieldName.OperacionId,
                  .FieldType = "NUMERO",
                  .Hide = True,
                  .isMandatory = False,
                  .Letter = "",
                  .Read_Only = True,
                  .SectionType = "E"c,
                  .TabIndex = 29,
                  .Width = 112
                 }
            _fields.Add(_field)
            ' Hidden but editable, defaulting to 0, and placed at X 50, unlike the first two
            ' fields.
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
             {.Coord_X = 50,
                    .Coord_Y = 60,
                    .Description = FieldName.OperacionBookId,
                    .Documentation = "Id del book de la prefactura a la que se relaciona este complemento.",
                    .FieldName = FieldName.OperacionBookId,
                    .FieldType = "NUMERO",
                    .Hide = True,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 30,
                    .Width = 112,
                    .DefaultValue = 0}
            _fields.Add(_field)
            ' Same layout as the book id field, but with Letter "AC".
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                 {.Coord_X = 50,
                    .Coord_Y = 80,
                    .Description = FieldName.OperacionGenericId,
                    .Documentation = "Numero de documento de la prefactura que se relaciona a este complemento.",
                    .FieldName = FieldName.OperacionGenericId,
                    .FieldType = "NUMERO",
                    .Hide = True,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "AC",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 31,
                    .Width = 112,
                    .DefaultValue = 0}
            _fields.Add(_field)

            Return _fields
        Catch ex As Exception
            ' Only the message is kept; GetBookStructure then wraps this new exception with its
            ' own prefix.
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Built the same way as GetBookStructure, but for the pago book, using BookName2 and
    ''' GetTemplateFieldCollection2.
    ''' </summary>
    Public Function GetBookStructure2(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Dim bookStructure As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing

        Try
            Dim _bookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo With
                   {.Description = BookName2,
                    .IsForModule = True,
                    .Name = BookName2,
                    .ModuleName = Me.Modulo
                   }

            Dim _template As New CoreFoundation.eBook.BusinessLayer.CLS_Template With
                {.Description = BookName2,
                 .Fields = GetTemplateFieldCollection2(),
                 .Version = _Version
                }
            bookStructure = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, _bookInfo, "Complemento RecepcionPagos Pago", _template)

        Catch ex As Exception
            ' The prefix names this method, so the wrapped message shows which book failed.
            Dim ms As String = $"GetBookStructure2: {ex.Message}"
            Throw New Exception(ms, ex)
        End Try
        Return bookStructure
    End Function
    ''' <summary>
    ''' Builds the pago book's fields top to bottom, 20 units apart. Visible fields share TabIndex
    ''' 1, while the hidden link and generation fields take 29 to 33.
    ''' </summary>
    Private Function GetTemplateFieldCollection2() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Try
            Dim _fields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

            ' SECCION DE ENCABEZADOS/////////////////////////////////////////////////////////////////
            Dim _field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            ' FechaPago is the only field typed FECHA in this book.
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                    {.Coord_X = 5,
                    .Coord_Y = 20,
                    .Description = FieldName2.FechaPago,
                     .FieldName = FieldName2.FechaPago,
                    .FieldType = "FECHA",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "Fecha de Pago"}
            _fields.Add(_field)

            ' Text-typed even where the value is numeric, as with TipoCambioP and Monto below.
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                   {.Coord_X = 5,
                    .Coord_Y = 40,
                    .Description = FieldName2.FormaDePagoP,
                    .FieldName = FieldName2.FormaDePagoP,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "Forma de PagoP"}
            _fields.Add(_field)

            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                     {.Coord_X = 5,
                    .Coord_Y = 60,
                    .Description = FieldName2.MonedaP,
                    .FieldName = FieldName2.MonedaP,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "MonedaP"}
            _fields.Add(_field)
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                              {.Coord_X = 5,
                    .Coord_Y = 80,
                    .Description = FieldName2.TipoCambioP,
                    .FieldName = FieldName2.TipoCambioP,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "TipoCambioP"}
            _fields.Add(_field)
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                              {.Coord_X = 5,
                    .Coord_Y = 100,
                    .Description = FieldName2.Monto,
                    .FieldName = FieldName2.Monto,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "Monto"}
            _fields.Add(_field)
            ' NumOperacion allows 100 characters, twice the 50 used by most fields.
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                              {.Coord_X = 5,
                    .Coord_Y = 120,
                    .Description = FieldName2.NumOperacion,
                    .FieldName = FieldName2.NumOperacion,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 100,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "NumOperacion"}
            _fields.Add(_field)
            ' Coord_Y jumps from 120 to 160 here, leaving one row empty.
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                     {.Coord_X = 5,
                    .Coord_Y = 160,
                    .Description = FieldName2.RfcEmisorCtaOrd,
                    .FieldName = FieldName2.RfcEmisorCtaOrd,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "RfcEmisorCtaOrd"}
            _fields.Add(_field)
            ' The bank name allows 300 characters.
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                     {.Coord_X = 5,
                    .Coord_Y = 180,
                    .Description = FieldName2.NomBancoOrdExt,
                    .FieldName = FieldName2.NomBancoOrdExt,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 300,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "NomBancoOrdExt"}
            _fields.Add(_field)

            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                     {.Coord_X = 5,
                    .Coord_Y = 200,
                    .Description = FieldName2.CtaOrdenante,
                    .FieldName = FieldName2.CtaOrdenante,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "CtaOrdenante"}
            _fields.Add(_field)

            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                     {.Coord_X = 5,
                    .Coord_Y = 220,
                    .Description = FieldName2.RfcEmisorCtaBen,
                    .FieldName = FieldName2.RfcEmisorCtaBen,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "RfcEmisorCtaBen"}
            _fields.Add(_field)

            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                     {.Coord_X = 5,
                    .Coord_Y = 240,
                    .Description = FieldName2.CtaBeneficiario,
                    .FieldName = FieldName2.CtaBeneficiario,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "CtaBeneficiario"}
            _fields.Add(_field)
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                     {.Coord_X = 5,
                    .Coord_Y = 260,
                    .Description = FieldName2.TipoCadPago,
                    .FieldName = FieldName2.TipoCadPago,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "TipoCadPago"}
            _fields.Add(_field)

            ' Certificate and seal allow 500 characters each, and CadPago below allows 8200.
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                     {.Coord_X = 5,
                    .Coord_Y = 280,
                    .Description = FieldName2.CertPago,
                    .FieldName = FieldName2.CertPago,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 500,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "CertPago"}
            _fields.Add(_field)
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                     {.Coord_X = 5,
                    .Coord_Y = 300,
                    .Description = FieldName2.CadPago,
                    .FieldName = FieldName2.CadPago,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 8200,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "CadPago"}
            _fields.Add(_field)
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                     {.Coord_X = 5,
                    .Coord_Y = 320,
                    .Description = FieldName2.SelloPago,
                    .FieldName = FieldName2.SelloPago,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 500,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "SelloPago"}
            _fields.Add(_field)
            ' OperacionId links the pago to its operation; it is hidden and read-only, like the
            ' fields after it.
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                 {.Coord_X = 5,
                 .Coord_Y = 340,
                 .Description = FieldName2.OperacionId,
                  .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento.",
                  .FieldName = FieldName2.OperacionId,
                  .FieldType = "NUMERO",
                  .Hide = True,
                  .isMandatory = False,
                  .Letter = "",
                  .Read_Only = True,
                  .SectionType = "E"c,
                  .TabIndex = 29,
                  .Width = 112
                 }
            _fields.Add(_field)
            ' RFC is stored as hidden text. InsPagoInmediato fills it from the receiver's RFC, and
            ' GetListPagosFromXML from the emitter's.
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                   {.Coord_X = 5,
                 .Coord_Y = 360,
                 .Description = FieldName2.RFC,
                  .Documentation = "RFC relacion de factura",
                  .FieldName = FieldName2.RFC,
                  .FieldType = "TEXTO",
                  .Hide = True,
                  .Length = 50,
                  .isMandatory = False,
                  .Letter = "",
                  .Read_Only = True,
                  .SectionType = "E"c,
                  .TabIndex = 30,
                  .Width = 112
                 }
            _fields.Add(_field)
            ' IsGenerated, ComprobanteId and ComprobanteBookId are hidden text fields that
            ' InsPagoInmediato seeds. UpdatePagoGen receives the last two as arguments.
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
             {.Coord_X = 5,
                 .Coord_Y = 380,
                 .Description = FieldName2.IsGenerated,
                  .Documentation = "IsGenerated",
                 .FieldName = FieldName2.IsGenerated,
                 .FieldType = "TEXTO",
                 .Hide = True,
                 .Length = 50,
                 .isMandatory = False,
                 .Letter = "",
                 .Read_Only = True,
                 .SectionType = "E"c,
                 .TabIndex = 31,
                 .Width = 112
                }
            _fields.Add(_field)
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
             {.Coord_X = 5,
                 .Coord_Y = 400,
                 .Description = FieldName2.ComprobanteId,
                  .Documentation = "ComprobanteId",
                 .FieldName = FieldName2.ComprobanteId,
                 .FieldType = "TEXTO",
                 .Hide = True,
                 .Length = 50,
                 .isMandatory = False,
                 .Letter = "",
                 .Read_Only = True,
                 .SectionType = "E"c,
                 .TabIndex = 32,
                 .Width = 112
                }
            _fields.Add(_field)
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
             {.Coord_X = 5,
                 .Coord_Y = 420,
                 .Description = FieldName2.ComprobanteBookId,
                  .Documentation = "ComprobanteBookId",
                 .FieldName = FieldName2.ComprobanteBookId,
                 .FieldType = "TEXTO",
                 .Hide = True,
                 .Length = 50,
                 .isMandatory = False,
                 .Letter = "",
                 .Read_Only = True,
                 .SectionType = "E"c,
                 .TabIndex = 33,
                 .Width = 112
                }
            _fields.Add(_field)
            Return _fields
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The related-document book, built the same way from BookName3 and
    ''' GetTemplateFieldCollection3.
    ''' </summary>
    Public Function GetBookStructure3(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Dim bookStructure As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing

        Try
            Dim _bookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo With
                   {.Description = BookName3,
                    .IsForModule = True,
                    .Name = BookName3,
                    .ModuleName = Me.Modulo
                   }

            Dim _template As New CoreFoundation.eBook.BusinessLayer.CLS_Template With
                {.Description = BookName3,
                 .Fields = GetTemplateFieldCollection3(),
                 .Version = _Version
                }
            bookStructure = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, _bookInfo, "Complemento RecepcionPagos DoctoRelacionado", _template)

        Catch ex As Exception
            Dim ms As String = $"GetBookStructure3: {ex.Message}"
            Throw New Exception(ms, ex)
        End Try
        Return bookStructure
    End Function
    ''' <summary>
    ''' Ten visible text fields, followed by the hidden OperacionId and ObjetoImpDR.
    ''' </summary>
    Private Function GetTemplateFieldCollection3() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Try

            Dim _fields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

            ' SECCION DE ENCABEZADOS/////////////////////////////////////////////////////////////////
            Dim _field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                    {.Coord_X = 5,
                    .Coord_Y = 20,
                    .Description = FieldName3.IdDocumento,
                    .FieldName = FieldName3.IdDocumento,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "IdDocumento"}
            _fields.Add(_field)

            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                   {.Coord_X = 5,
                    .Coord_Y = 40,
                    .Description = FieldName3.Serie,
                    .FieldName = FieldName3.Serie,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "Serie"}
            _fields.Add(_field)

            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                     {.Coord_X = 5,
                    .Coord_Y = 60,
                    .Description = FieldName3.Folio,
                    .FieldName = FieldName3.Folio,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "Folio"}
            _fields.Add(_field)
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                              {.Coord_X = 5,
                    .Coord_Y = 80,
                    .Description = FieldName3.MonedaDR,
                    .FieldName = FieldName3.MonedaDR,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "MonedaDR"}
            _fields.Add(_field)
            ' The exchange rate and the three balances below are text-typed fields, like the
            ' amounts in the pago book.
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                              {.Coord_X = 5,
                    .Coord_Y = 100,
                    .Description = FieldName3.TipoCambioDR,
                    .FieldName = FieldName3.TipoCambioDR,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "TipoCambioDR"}
            _fields.Add(_field)
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                              {.Coord_X = 5,
                    .Coord_Y = 120,
                    .Description = FieldName3.MetodoDePagoDR,
                    .FieldName = FieldName3.MetodoDePagoDR,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "MetodoDePagoDR"}
            _fields.Add(_field)
            ' NumParcialidad is also stored as a text field.
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                              {.Coord_X = 5,
                    .Coord_Y = 140,
                    .Description = FieldName3.NumParcialidad,
                    .FieldName = FieldName3.NumParcialidad,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "NumParcialidad"}
            _fields.Add(_field)
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                     {.Coord_X = 5,
                    .Coord_Y = 160,
                    .Description = FieldName3.ImpSaldoAnt,
                    .FieldName = FieldName3.ImpSaldoAnt,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "ImpSaldoAnt"}
            _fields.Add(_field)

            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                     {.Coord_X = 5,
                    .Coord_Y = 180,
                    .Description = FieldName3.ImpPagado,
                    .FieldName = FieldName3.ImpPagado,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "ImpPagado"}
            _fields.Add(_field)

            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                     {.Coord_X = 5,
                    .Coord_Y = 200,
                    .Description = FieldName3.ImpSaldoInsoluto,
                    .FieldName = FieldName3.ImpSaldoInsoluto,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "ImpSaldoInsoluto"}
            _fields.Add(_field)
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                 {.Coord_X = 5,
                 .Coord_Y = 220,
                 .Description = FieldName3.OperacionId,
                  .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento.",
                  .FieldName = FieldName3.OperacionId,
                  .FieldType = "NUMERO",
                  .Hide = True,
                  .isMandatory = False,
                  .Letter = "",
                  .Read_Only = True,
                  .SectionType = "E"c,
                  .TabIndex = 29,
                  .Width = 112
                 }
            _fields.Add(_field)
            ' Hidden and read-only, with TabIndex 30. GetListPagosFromXML and ConvertPagotoCFDPago
            ' never read or set this value.
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                 {.Coord_X = 5,
                 .Coord_Y = 240,
                 .Description = FieldName3.ObjetoImpDR,
                  .Documentation = "Indica si el pago es objeto de impuesto",
                  .FieldName = FieldName3.ObjetoImpDR,
                  .FieldType = "TEXTO",
                  .Hide = True,
                  .isMandatory = False,
                  .Letter = "",
                  .Read_Only = True,
                  .SectionType = "E"c,
                  .TabIndex = 30,
                  .Width = 112
                 }
            _fields.Add(_field)
            Return _fields
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The taxes book, built from BookName4 and GetTemplateFieldCollection4.
    ''' </summary>
    Public Function GetBookStructure4(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Dim bookStructure As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing

        Try
            Dim _bookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo With
                   {.Description = BookName4,
                    .IsForModule = True,
                    .Name = BookName4,
                    .ModuleName = Me.Modulo
                   }

            Dim _template As New CoreFoundation.eBook.BusinessLayer.CLS_Template With
                {.Description = BookName4,
                 .Fields = GetTemplateFieldCollection4(),
                 .Version = _Version
                }
            bookStructure = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, _bookInfo, "Complemento Pagos Impuestos", _template)

        Catch ex As Exception
            Dim ms As String = $"GetBookStructure4: {ex.Message}"
            Throw New Exception(ms, ex)
        End Try
        Return bookStructure
    End Function
    ''' <summary>
    ''' Two visible totals and the hidden OperacionId.
    ''' </summary>
    Private Function GetTemplateFieldCollection4() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Try

            Dim _fields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

            ' SECCION DE ENCABEZADOS/////////////////////////////////////////////////////////////////
            Dim _field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                    {.Coord_X = 5,
                    .Coord_Y = 20,
                    .Description = FieldName4.TotalImpuestosRetenidos,
                    .FieldName = FieldName4.TotalImpuestosRetenidos,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "TotalImpuestosRetenidos"}
            _fields.Add(_field)

            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                   {.Coord_X = 5,
                    .Coord_Y = 40,
                    .Description = FieldName4.TotalImpuestosTrasladados,
                    .FieldName = FieldName4.TotalImpuestosTrasladados,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "TotalImpuestosTrasladados"}
            _fields.Add(_field)
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                     {.Coord_X = 5,
                 .Coord_Y = 60,
                 .Description = FieldName4.OperacionId,
                  .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento.",
                  .FieldName = FieldName4.OperacionId,
                  .FieldType = "NUMERO",
                  .Hide = True,
                  .isMandatory = False,
                  .Letter = "",
                  .Read_Only = True,
                  .SectionType = "E"c,
                  .TabIndex = 29,
                  .Width = 112
                 }
            _fields.Add(_field)

            Return _fields
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' The retention book, built from BookName5 and GetTemplateFieldCollection5.
    ''' </summary>
    Public Function GetBookStructure5(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Dim bookStructure As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing

        Try
            Dim _bookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo With
                   {.Description = BookName5,
                    .IsForModule = True,
                    .Name = BookName5,
                    .ModuleName = Me.Modulo
                   }

            Dim _template As New CoreFoundation.eBook.BusinessLayer.CLS_Template With
                {.Description = BookName5,
                 .Fields = GetTemplateFieldCollection5(),
                 .Version = _Version
                }
            bookStructure = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, _bookInfo, "Complemento RecepcionPagos Retencion", _template)

        Catch ex As Exception
            Dim ms As String = $"GetBookStructure5: {ex.Message}"
            Throw New Exception(ms, ex)
        End Try
        Return bookStructure
    End Function
    ''' <summary>
    ''' Impuesto and Importe, plus the hidden OperacionId at Y 60.
    ''' </summary>
    Private Function GetTemplateFieldCollection5() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Try

            Dim _fields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

            ' SECCION DE ENCABEZADOS/////////////////////////////////////////////////////////////////
            Dim _field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                    {.Coord_X = 5,
                    .Coord_Y = 20,
                    .Description = FieldName5.Impuesto,
                    .FieldName = FieldName5.Impuesto,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "Impuesto"}
            _fields.Add(_field)

            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                   {.Coord_X = 5,
                    .Coord_Y = 40,
                    .Description = FieldName5.Importe,
                    .FieldName = FieldName5.Importe,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "Importe"}
            _fields.Add(_field)

            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                 {.Coord_X = 5,
                 .Coord_Y = 60,
                 .Description = FieldName5.OperacionId,
                  .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento.",
                  .FieldName = FieldName5.OperacionId,
                  .FieldType = "NUMERO",
                  .Hide = True,
                  .isMandatory = False,
                  .Letter = "",
                  .Read_Only = True,
                  .SectionType = "E"c,
                  .TabIndex = 29,
                  .Width = 112
                 }
            _fields.Add(_field)
            Return _fields
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The transfer book, built from BookName6 and GetTemplateFieldCollection6.
    ''' </summary>
    Public Function GetBookStructure6(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Dim bookStructure As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing

        Try
            Dim _bookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo With
                   {.Description = BookName6,
                    .IsForModule = True,
                    .Name = BookName6,
                    .ModuleName = Me.Modulo
                   }

            Dim _template As New CoreFoundation.eBook.BusinessLayer.CLS_Template With
                {.Description = BookName6,
                 .Fields = GetTemplateFieldCollection6(),
                 .Version = _Version
                }
            bookStructure = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, _bookInfo, "Complemento RecepcionPagos Traslado", _template)

        Catch ex As Exception
            Dim ms As String = $"GetBookStructure6: {ex.Message}"
            Throw New Exception(ms, ex)
        End Try
        Return bookStructure
    End Function
    ''' <summary>
    ''' Impuesto, TipoFactor, TasaOCuota and Importe, plus the hidden OperacionId at Y 100.
    ''' </summary>
    Private Function GetTemplateFieldCollection6() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Try
            Dim _fields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

            ' SECCION DE ENCABEZADOS/////////////////////////////////////////////////////////////////
            Dim _field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                    {.Coord_X = 5,
                    .Coord_Y = 20,
                    .Description = FieldName6.Impuesto,
                    .FieldName = FieldName6.Impuesto,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "Impuesto"}
            _fields.Add(_field)

            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                    {.Coord_X = 5,
                    .Coord_Y = 40,
                    .Description = FieldName6.TipoFactor,
                    .FieldName = FieldName6.TipoFactor,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "TipoFactor"}
            _fields.Add(_field)

            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                     {.Coord_X = 5,
                    .Coord_Y = 60,
                    .Description = FieldName6.TasaOCuota,
                    .FieldName = FieldName6.TasaOCuota,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "TasaOCuota"}
            _fields.Add(_field)

            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                     {.Coord_X = 5,
                    .Coord_Y = 80,
                    .Description = FieldName6.Importe,
                    .FieldName = FieldName6.Importe,
                    .FieldType = "TEXTO",
                    .Hide = False,
                    .Length = 50,
                    .isMandatory = False,
                    .Letter = "",
                    .Read_Only = False,
                    .SectionType = "E"c,
                    .TabIndex = 1,
                    .Width = 112,
                    .Documentation = "Importe"}
            _fields.Add(_field)

            _field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                     {.Coord_X = 5,
                 .Coord_Y = 100,
                 .Description = FieldName6.OperacionId,
                  .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento.",
                  .FieldName = FieldName6.OperacionId,
                  .FieldType = "NUMERO",
                  .Hide = True,
                  .isMandatory = False,
                  .Letter = "",
                  .Read_Only = True,
                  .SectionType = "E"c,
                  .TabIndex = 29,
                  .Width = 112
                 }
            _fields.Add(_field)

            Return _fields
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
End Class
End Namespace
