' Records cancellation and payment state for comprobantes (CFDI invoices), asks the configured
' certification provider to cancel an invoice with the tax authority, and wraps the data-access
' queries for comprobante listings. Every status change is written twice: once to the comprobante
' through the shared m_ComprobanteDAO field, then to its linked operation, which is found through
' a series looked up by folio series or by the fixed series "Recibidas" for received-invoice
' books. CancelaCFDIRetry_OLD drives the cancellation. It calls CancelaCFDI_OLD for the
' acknowledgement, then marks the operation, the invoice-control entry, a remote archive and the
' comprobante. Several methods replace m_ComprobanteDAO with a new instance, and the thin wrappers
' that do not rely on whatever instance is current.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Namespace BusinessLayer
Partial Public Class CLS_ComprobanteBAL

    ''' <summary>
    ''' Returns the id that UpdateStatusComprobante reports. A Nothing argument raises an exception
    ''' saying the invoice to cancel was not found. Any failure is rethrown to the caller.
    ''' </summary>
    Public Function SetComprobanteVigente(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            ' Both the DAO and the general-configuration BAL get this object's ConnectionString,
            ' so every read and write in this method goes to the same database.
            If Not ComprobanteInfo Is Nothing Then
                m_ComprobanteDAO = New CLS_ComprobanteDAO
                m_ComprobanteDAO.ConnectionString = Me.ConnectionString

                Dim comprobanteId As Integer
                Dim GeneralConfigurationBAL As New CLS_GeneralConfigBAL
                GeneralConfigurationBAL.ConnectionString = Me.ConnectionString
                ' The configuration is loaded only to read SavePDFInDB below.
                Dim gc As CLS_GeneralConfigInfo = GeneralConfigurationBAL.LoadGeneralConfiguracion()

                ' A cancelled comprobante is not sent to the hub and gets the current time as its
                ' SAT cancellation date. A valid one is flagged for sending and loses its
                ' SAT-cancelled flag, while its old CancelledOnSAT value is left as it was.
                If ComprobanteInfo.IsCancelled Then
                    ComprobanteInfo.SendToHub = False
                    ComprobanteInfo.isCancelledSAT = True
                    ComprobanteInfo.CancelledOnSAT = Now
                Else
                    ComprobanteInfo.SendToHub = True
                    ComprobanteInfo.isCancelledSAT = False
                End If
                ' When the PDF is kept in the database, PDFFile is blanked before the update.
                ' Otherwise the caller's value passes through unchanged.
                ComprobanteInfo.PDFFile = IIf(gc.SavePDFInDB, "", ComprobanteInfo.PDFFile)

                ' The comprobante row is written before the operation lookup, so a failure in the
                ' operation steps below leaves the comprobante already updated.
                comprobanteId = m_ComprobanteDAO.UpdateStatusComprobante(ComprobanteInfo)

                Dim comprobanteinfoP As New CLS_ComprobanteInfo
                comprobanteinfoP = GetComprobante(ComprobanteInfo.UUID, "eFact_ReceivedCFD")

                Dim book As New CLS_Book
                Dim FilteBAL As New CLS_FileFieldAttachmentBAL
                Dim ocpinfo As New CLS_OperacionInfo
                Dim ObjOperacionDAOP As New CLS_OperacionDAO()

                Dim OperacionDAO As New CLS_OperacionDAO
                Dim SerieInfoe As New CLS_SerieInfo
                Dim sebal As New CLS_SerieBAL
                Dim bk As New CLS_Book
                bk.ConnectionString = Me.ConnectionString
                ' The operation's book name, not the comprobante's book, decides which series is
                ' used to find the operation.
                Dim NombreLibro As String = bk.GetBookName(ComprobanteInfo.OperationBookId)

                ' Both received-invoice books map to the fixed series "Recibidas". Every other
                ' book uses the comprobante's own FolioSeries.
                If NombreLibro = "eFact_SRecibidas09" OrElse NombreLibro = "eFact_SRECPAG09" Then
                    SerieInfoe = sebal.GetSeriesBySerie("Recibidas")
                Else
                    SerieInfoe = sebal.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                End If

                ' ojo aquí bookid debe ser el book de la operación no del booki de comprobante
                ocpinfo = OperacionDAO.GetOperacionByComprobante(SerieInfoe, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)


                ' When no operation matches the series, book and id, only the comprobante is
                ' updated and its id is still returned.
                If Not ocpinfo Is Nothing Then
                    ' The operation copies the comprobante's CancelledOn date but takes its SAT
                    ' cancellation time from the clock, so the two can differ.
                    If ComprobanteInfo.IsCancelled Then
                        ocpinfo.IsCancelled = True
                        ocpinfo.CancelledOn = ComprobanteInfo.CancelledOn
                        ocpinfo.IsCancelledonSAT = True
                        ocpinfo.CancelledOnSAT = Now
                    Else
                        ocpinfo.IsCancelled = False
                        ocpinfo.IsCancelledonSAT = False
                    End If

                    ' Two separate DAO calls persist the general cancellation flag and the
                    ' SAT-specific flag.
                    OperacionDAO.UpdateStatusCancelado(ocpinfo)
                    OperacionDAO.UpdateStatusCanceladoOnSATCFDI(ocpinfo)
                End If


                Return comprobanteId
            Else
                Throw New Exception(String.Format("No se encontró la factura que intenta cancelar."))
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the status was reset, or False when loading or updating fails.
    ''' </summary>
    Public Function SetEstatusIni(ByVal comprobanteid As Integer) As Boolean

        Try

            ' The book id and the Id set on the new object are discarded when
            ' GetComprobanteRecibido replaces comprobanteinfoP below.
            Dim book As New CLS_Book
            Dim bookid As Integer = book.GetId("eFact_ReceivedCFD")
            Dim comprobanteinfoP As New CLS_ComprobanteInfo
            comprobanteinfoP.Id = comprobanteid
            comprobanteinfoP.ComprobanteBookId = bookid
            ' GetComprobanteRecibido reads through m_ComprobanteDAO, so the field must be replaced
            ' before that call and not after it.
            m_ComprobanteDAO = New CLS_ComprobanteDAO
            m_ComprobanteDAO.ConnectionString = Me.ConnectionString
            comprobanteinfoP = Me.GetComprobanteRecibido(comprobanteid)
            m_ComprobanteDAO.UpdateStatusIni(comprobanteinfoP)

        Catch ex As Exception
            ' Any exception, including a missing record or a failed update, is reported only as
            ' False; the exception itself is discarded.
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Returns the acknowledgement text from the provider chosen by GeneralConfigInfo.PSECFDI, or
    ''' an empty string when no case matches. A test-mode check (CFDIenProduccion False) runs only
    ''' when the caller passes Nothing and the configuration is loaded here. A configuration passed
    ''' in skips that check.
    ''' </summary>
    Public Function CancelaCFDI_OLD(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal GeneralConfigInfo As CLS_GeneralConfigInfo) As String
        Dim Acuse As String = ""
        If GeneralConfigInfo Is Nothing Then
            Dim gConfigBAL As New CLS_GeneralConfigBAL()
            GeneralConfigInfo = gConfigBAL.LoadGeneralConfiguracion()
            If Not GeneralConfigInfo Is Nothing AndAlso GeneralConfigInfo.CFDIenProduccion = False Then
                Throw New Exception("No es posible cancelar en modo de pruebas.")
            End If
        End If

        ' The company and the certificate active at the current moment are loaded before the
        ' provider switch, whichever case runs.
        Dim compania As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo()
        Dim CertificadoInfo As CLS_CertificadoInfo = New CLS_CertificadoBAL().GetCertificadoActivo(Now)
        Dim SerieBALCanc As New CLS_SerieBAL()
        Dim OperacionBO As New CLS_OperacionDAO
        Dim OperacionInfold As New CLS_OperacionInfo
        ' Each case packs the single UUID into an array where the handler expects one. Some cases
        ' send the company RFC and others the comprobante's EmisorRFC. Most cases read the
        ' acknowledgement from sRes after the call.
        Select Case GeneralConfigInfo.PSECFDI
            Case CLS_GeneralConfigInfo.ePSECFDI.Edicom
                Dim facturaHandler As New CFDLib.Bussines.FacturaHandler
                Dim UUIDs As String() = {ComprobanteInfo.UUID}
                Dim sRes As String = ""
                ' The credentials passed to GetPacCredentials are not always those of the case's
                ' own provider. Several cases request the InvoiceOne credentials.
                Dim dCred As CFDLib.PacService.CLS_Credentials_Info = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.Edicom)
                facturaHandler.EdicomCancelaCFDI(dCred.Username, dCred.Password, compania.Rfc, UUIDs, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, sRes)
                Acuse = sRes

            Case CLS_GeneralConfigInfo.ePSECFDI.SmartKunna
                Dim facturaHandler As New CFDLib.Bussines.FacturaHandler
                Dim UUID As String = ComprobanteInfo.UUID
                ' The integrator id is decoded from configuration only in production. In test mode
                ' a fixed value is used instead. The variable is not passed to the handler call in
                ' this case.
                Dim IdIDIIntegrador As String = IIf(GeneralConfigInfo.CFDIenProduccion, Procnasa.Funciones.Decodifica_(GeneralConfigInfo.IdIntegrador), "<ID_INTEGRADOR_PRUEBAS>") 'PR Y PI respectivamente
                Dim UUIDs As String() = {ComprobanteInfo.UUID}
                Dim sRes As String = ""
                Dim dCred As CFDLib.PacService.CLS_Credentials_Info = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne)
                facturaHandler.InvoiceOneCancelaCFDI(dCred.Username, dCred.Password, ComprobanteInfo.EmisorRFC, UUIDs, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, sRes)
                Acuse = sRes

            Case CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                Dim facturaHandler As New CFDLib.Bussines.FacturaHandler
                Dim UUID As String = ComprobanteInfo.UUID
                Dim UUIDs As String() = {ComprobanteInfo.UUID}
                Dim sRes As String = ""
                ' For CFDI 3.3 and 4.0 configurations this case sends base64 key and certificate
                ' bytes with a document type. Older configurations fall back to the PFX-based call
                ' below.
                If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    Dim eTypeXML As String = ""
                    Dim iTipoDeComprobante As Integer = 0
                    Dim s33ContactoCC As String = ""
                    ' The numeric comprobante type comes from the operation type. A value of 4
                    ' selects the payroll document type below.
                    iTipoDeComprobante = GetCFDTypeByOperType(ComprobanteInfo.OperationType)

                    OperacionInfold = OperacionBO.GetOperacionByComprobante(SerieBALCanc.GetSerie(ComprobanteInfo.SerieId), ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)


                    ' The CC contact comes from the operation's receptor email. With no operation
                    ' it comes from the client configuration's SMTP login, and when both are
                    ' missing it falls back to the fixed address below.
                    If Not OperacionInfold Is Nothing Then
                        s33ContactoCC = OperacionInfold.Receptor.Email
                    Else

                        Dim econf As New CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
                        Dim objecBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
                        econf = objecBAL.GetConfig()
                        If Not econf Is Nothing Then
                            s33ContactoCC = econf.SmtpLogin
                        End If

                    End If

                    ' Only versions "3.2" and "3.3" set eTypeXML. Any other Version, such as
                    ' "4.0", leaves it as an empty string for the call.
                    Select Case ComprobanteInfo.Version

                        Case "3.2"
                            'versión factura 3.2
                            If iTipoDeComprobante = 4 Then
                                eTypeXML = "nomina1.0"
                            Else
                                eTypeXML = "cfdi3.2"
                            End If


                        Case "3.3"
                            'versión factura 3.3
                            If iTipoDeComprobante = 4 Then
                                eTypeXML = "nomina1.0"
                            Else
                                eTypeXML = "cfdi3.3"
                            End If

                    End Select

                    If String.IsNullOrEmpty(s33ContactoCC) Then s33ContactoCC = "facturas@proveedor.example"

                    Dim dCred As CFDLib.PacService.CLS_Credentials_Info = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital)
                    ' The production flag goes to the handler, which presumably picks the matching
                    ' endpoint. The key and certificate are converted from byte arrays to base64
                    ' here.
                    facturaHandler.ComercioDigitalCancelaCFDI33(GeneralConfigInfo.CFDIEnProduccion, dCred.Username, dCred.Password, eTypeXML, ComprobanteInfo.EmisorRFC, UUID, CertificadoInfo.Password, Convert.ToBase64String(CertificadoInfo.KeyFileBytes), Convert.ToBase64String(CertificadoInfo.CetificateFileBytes), ComprobanteInfo.Email, s33ContactoCC, sRes)
                Else
                    Dim dCred As CFDLib.PacService.CLS_Credentials_Info = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne)
                    facturaHandler.InvoiceOneCancelaCFDI(dCred.Username, dCred.Password, ComprobanteInfo.EmisorRFC, UUIDs, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, sRes)
                End If
                Acuse = sRes

            Case CLS_GeneralConfigInfo.ePSECFDI.Servisimple
                Dim facturaHandler As New CFDLib.Bussines.FacturaHandler
                Dim UUIDs As String() = {ComprobanteInfo.UUID}
                Dim sRes As String = ""
                Dim dCred As CFDLib.PacService.CLS_Credentials_Info = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.Edicom)
                ' Unlike the other cases, this one takes the handler's return value as the
                ' acknowledgement instead of sRes.
                Acuse = facturaHandler.EdicomCancelaCFDI(dCred.Username, dCred.Password, compania.Rfc, UUIDs, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, sRes)

            Case CLS_GeneralConfigInfo.ePSECFDI.InfoSysDigitus
                Dim facturaHandler As New CFDLib.Bussines.FacturaHandler
                Dim UUIDs As String() = {ComprobanteInfo.UUID}
                Dim sRes As String = ""
                Dim dCred As CFDLib.PacService.CLS_Credentials_Info = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne)
                facturaHandler.InvoiceOneCancelaCFDI(dCred.Username, dCred.Password, ComprobanteInfo.EmisorRFC, UUIDs, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, sRes)
                Acuse = sRes

            Case CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                Dim facturaHandler As New CFDLib.Bussines.FacturaHandler
                Dim UUIDs As String() = {ComprobanteInfo.UUID}
                Dim sRes As String = ""
                Dim dCred As CFDLib.PacService.CLS_Credentials_Info = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne)
                facturaHandler.InvoiceOneCancelaCFDI(dCred.Username, dCred.Password, ComprobanteInfo.EmisorRFC, UUIDs, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, sRes)
                Acuse = sRes

            Case CLS_GeneralConfigInfo.ePSECFDI.AdminPaq
                Dim facturaHandler As New CFDLib.Bussines.FacturaHandler
                Dim UUIDs As String() = {ComprobanteInfo.UUID}
                Dim sRes As String = ""
                Dim dCred As CFDLib.PacService.CLS_Credentials_Info = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne)
                facturaHandler.InvoiceOneCancelaCFDI(dCred.Username, dCred.Password, ComprobanteInfo.EmisorRFC, UUIDs, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, sRes)
                Acuse = sRes
        End Select

        ' An empty string here means no acknowledgement; CancelaCFDIRetry_OLD treats that as
        ' failure.
        Return Acuse
    End Function

    ''' <summary>
    ''' Returns 1 on success, 0 for a payment with no UUID, and -1 when no acknowledgement came
    ''' back. Other failures are rethrown wrapped in a message telling the user to cancel manually
    ''' on the SAT site. The final write goes through the m_ComprobanteDAO field as it already
    ''' stands, because this method never assigns it.
    ''' </summary>
    Public Function CancelaCFDIRetry_OLD(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal EsPago As Boolean = False) As Integer
        Dim iResult As Integer
        Dim genconfig As New CLS_GeneralConfigBAL(), gcInfo As CLS_GeneralConfigInfo = genconfig.LoadGeneralConfiguracion()
        'CFDI 3.3
        If Not (gcInfo.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI32 AndAlso gcInfo.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI32 AndAlso gcInfo.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33) OrElse gcInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
            Try
                ' A payment without a UUID was never stamped, so nothing is cancelled and 0 is
                ' returned before any lookup.
                If EsPago AndAlso String.IsNullOrEmpty(ComprobanteInfo.UUID) Then
                    Return 0
                End If

                Dim OperacionInfo As New CLS_OperacionInfo
                Dim OperacionDAO As New CLS_OperacionDAO
                Dim SerieInfo As New CLS_SerieInfo
                Dim sebal As New CLS_SerieBAL
                Dim bk As New CLS_Book
                ' Here only "eFact_SRecibidas09" maps to the "Recibidas" series, unlike
                ' SetComprobanteVigente, which also maps "eFact_SRECPAG09".
                Dim NombreLibro As String = bk.GetBookName(ComprobanteInfo.OperationBookId)
                If NombreLibro = "eFact_SRecibidas09" Then
                    SerieInfo = sebal.GetSeriesBySerie("Recibidas")
                Else
                    SerieInfo = sebal.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                End If

                ' Received invoices are not cancelled with a provider. The literal "Recibidas"
                ' stands in as a non-empty acknowledgement so the bookkeeping below still runs.
                Dim Acuse As String = If(NombreLibro = "eFact_SRecibidas09", "Recibidas", CancelaCFDI_OLD(ComprobanteInfo, gcInfo))
                If Not String.IsNullOrEmpty(Acuse) Then

                    iResult = 1

                    If iResult > 0 Then
                        'Verificar estatus de la cuentas por cobrar
                        Me.CanceloDocumento = True
                        ' For payments, the comprobante's OperationId and OperationBookId are
                        ' redirected to the receivables operation found by UUID or folio number.
                        ' The lookup below then uses those values.
                        If EsPago Then
                            Dim OperacionCXCInfo As CLS_OperacionInfo
                            If ComprobanteInfo.UUID = "" Then
                                OperacionCXCInfo = OperacionDAO.GetOperacionPolizaCXCByFolioNumber(SerieInfo, ComprobanteInfo.FolioNumber)
                            Else
                                OperacionCXCInfo = OperacionDAO.GetOperacionPolizaCXCByUUID(SerieInfo, ComprobanteInfo.UUID)
                            End If
                            If Not OperacionCXCInfo Is Nothing Then
                                ComprobanteInfo.OperationId = OperacionCXCInfo.Id
                                ComprobanteInfo.OperationBookId = OperacionCXCInfo.BookId
                            End If
                        End If
                        ' After the redirect above, a payment resolves to its receivables
                        ' operation rather than the originally linked one.
                        OperacionInfo = OperacionDAO.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)

                        If Not OperacionInfo Is Nothing Then
                            OperacionInfo.IsCancelledonSAT = True
                            OperacionInfo.CancelledOnSAT = Now
                        End If

                        ' This update runs whether or not an operation was found.
                        OperacionDAO.UpdateStatusCanceladoOnSATCFDI(OperacionInfo)

                        Dim invoicecontrol As CLS_InvoiceControlBAL = New CLS_InvoiceControlBAL()
                        ' The invoice-control entry is keyed by series, folio and issuer RFC. The
                        ' service proxy is notified only when that delete reports success.
                        Dim resultib As Boolean = invoicecontrol.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC)
                        If resultib Then
                            Dim facturak As CLS_FacturakServiceProxy = New CLS_FacturakServiceProxy()
                            Dim resultp As Boolean = facturak.CancelaCFDI(ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID)
                        End If

                        ' The archive update is best effort: any exception is swallowed, so
                        ' archive problems never block the local SAT-cancellation write below.
                        Try
                            If (gcInfo.IdZalrevikProject > 0) AndAlso (gcInfo.IsAutomaticSending2Zalrevik = True) Then
                                Dim CheckBO As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy = New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                                CheckBO.LicenseServiceActive()

                                Dim pinfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(gcInfo.IdZalrevikProject)

                                If pinfo Is Nothing Then
                                    pinfo = CheckBO.GetProject(gcInfo.IdZalrevikProject)
                                End If

                                ' The archive connection string is built from the project record,
                                ' which is read from the local system first and fetched through
                                ' the license service only when missing.
                                Dim ConstringZalrevik As String = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(pinfo.EbookServer, pinfo.EbookUser, pinfo.EbookPassword, pinfo.EbookDatabase)
                                Dim gMBO As Business.CLS_gMaestraBAL = New Facturak.Business.CLS_gMaestraBAL With {.ConnectionString = ConstringZalrevik}
                                Dim gmInfo As Entity.CLS_gMaestraInfo = gMBO.GetEntityObjectsByUUID(ComprobanteInfo.UUID)

                                ' Only an existing archive record (ID above zero) is marked.
                                ' IsCancelledInZalrevik is set only when Save reports at least one
                                ' row.
                                If Not gmInfo Is Nothing AndAlso gmInfo.ID > 0 Then
                                    gmInfo.Cancelado = True
                                    gmInfo.Informacion = "Cancelado"
                                    gmInfo.AcuseCancelado = Acuse

                                    Dim resultados As Integer = gMBO.Save(gmInfo, Nothing, Nothing)
                                    If resultados > 0 Then ComprobanteInfo.IsCancelledInZalrevik = True
                                End If
                            End If
                        Catch exg As Exception
                        End Try

                        ' The comprobante is marked last, with the acknowledgement stored, after
                        ' the operation and external steps have run.
                        ComprobanteInfo.isCancelledSAT = True
                        ComprobanteInfo.CancelledOnSAT = Now
                        ComprobanteInfo.AcuseCancelado = Acuse

                        m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)
                    End If
                Else
                    ' An empty acknowledgement leaves every record unchanged and reports -1.
                    iResult = -1
                End If

                Return iResult
            Catch ex As Exception
                ' The original message is kept in the new exception, but the original exception
                ' object is not attached to it.
                iResult = -1
                Throw New Exception(String.Format("No fue posible cancelar el CFDI directamente con el SAT. La factura se marcará como cancelada pero recuerde que tiene que cancelar manualmente esta factura en la página del SAT. {0}.", ex.Message))
            End Try
        Else
            ' Reached for any configured version other than CFDI 3.2, 3.3 or 4.0.
            Throw New Exception("Configuración general de Facturak está marcada como CFDs.")
        End If
    End Function


    ''' <summary>
    ''' Returns the id reported by UpdateStatusPagado2, which also becomes ComprobanteInfo.Id. The
    ''' result of the first update call is not used.
    ''' </summary>
    Public Function PagaComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO
            ' An unset payment date (Date.MinValue) defaults to the current time, so the
            ' comprobante and the operation get the same PaidOn.
            If ComprobanteInfo.PaidOn = Date.MinValue Then
                ComprobanteInfo.PaidOn = Now
            End If
            Dim iOldId As Integer = m_ComprobanteDAO.UpdateStatusPagado(ComprobanteInfo)

            ' Both payment update calls run in sequence on the comprobante, and the pair is
            ' repeated on the operation below.
            Dim iResult As Integer = m_ComprobanteDAO.UpdateStatusPagado2(ComprobanteInfo)
            ComprobanteInfo.Id = iResult

            Dim OperacionPInfo As New CLS_OperacionInfo
            Dim OperacionDAO As New CLS_OperacionDAO
            Dim OperacionDAOP As New CLS_OperacionDAO
            Dim SerieInfo As New CLS_SerieInfo
            Dim sebal As New CLS_SerieBAL
            SerieInfo = sebal.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
            ' The operation is found through the comprobante's own FolioSeries. There is no
            ' special case here for received-invoice books.
            OperacionPInfo = OperacionDAOP.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)

            ' The scheduled, paid, date and payment-state values are copied from the comprobante,
            ' so the operation mirrors it exactly. Without a matching operation only the
            ' comprobante changes.
            If Not OperacionPInfo Is Nothing Then
                OperacionPInfo.IsProgramado = ComprobanteInfo.IsProgramado
                OperacionPInfo.IsPaid = ComprobanteInfo.IsPaid
                OperacionPInfo.PaidOn = ComprobanteInfo.PaidOn
                OperacionPInfo.EstadoPagado = ComprobanteInfo.EstadoPagado
                OperacionDAOP.UpdateStatusPagado(OperacionPInfo)
                OperacionDAOP.UpdateStatusPagado2(OperacionPInfo)
            End If

            Return iResult
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' This and the following thin wrappers use whatever DAO instance m_ComprobanteDAO currently
    ''' holds, as set by an earlier method call, and pass their arguments straight through.
    ''' </summary>
    Public Function GetComprobantesTable(ByVal Book_Name As String, ByVal Anio As Integer, ByVal Mes As Integer) As DataTable

        Return m_ComprobanteDAO.GetComprobantesTable(Book_Name, Anio, Mes)
    End Function

    Public Function GetComprobantesTable2(ByVal Book_Name As String, ByVal fini As String, ByVal ffin As String, ByVal usr As String) As DataTable

        Return m_ComprobanteDAO.GetComprobantesTable2(Book_Name, fini, ffin, usr)
    End Function
    Public Function UpdateValInterna(ByVal Book_Name As String, ByVal Id As Integer) As Boolean

        Return m_ComprobanteDAO.UpdateValInterna(Book_Name, Id)
    End Function

    Public Function UpdateSAP(ByVal Book_Name As String, ByVal UUID As String, ByVal DocSAP As String, ByVal MonSAP As String, ByVal ImporteSAP As String) As Boolean
        Return m_ComprobanteDAO.UpdateSAP(Book_Name, UUID, DocSAP, MonSAP, ImporteSAP)
    End Function
    Public Function UpdateComentario(ByVal Book_Name As String, ByVal Id As Integer, ByVal Comment As String) As Boolean
        Return m_ComprobanteDAO.UpdateComentario(Book_Name, Id, Comment)
    End Function

    Public Function UpdateReferencia(ByVal Book_Name As String, ByVal Id As Integer, ByVal Comment As String) As Boolean
        Return m_ComprobanteDAO.UpdateReferencia(Book_Name, Id, Comment)
    End Function

    Public Function GetComprobantesTable(ByVal FechaInicial As Date, ByVal FechaFinal As Date, ByVal Direccion As CLS_ComprobanteInfo.eCFDDirection) As DataTable

        Return m_ComprobanteDAO.GetComprobantesTable(FechaInicial, FechaFinal, Direccion)
    End Function

    ''' <summary>
    ''' A local DAO is used here, so the shared field is left untouched.
    ''' </summary>
    Public Function GetComprobantesTableEx(ByVal Book_Name As String, ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
        Dim dao As New CLS_ComprobanteDAO
        Return dao.GetComprobantesTableEx(Book_Name, Anio, Mes)
    End Function

    ''' <summary>
    ''' Overloaded by folio number (String) and by comprobante id (Integer). Both read through the
    ''' shared field.
    ''' </summary>
    Public Function GetComprobanteRecibido(ByVal FolioNumber As String) As CLS_ComprobanteInfo
        Return m_ComprobanteDAO.GetComprobanteRecibido(FolioNumber)
    End Function

    Public Function GetComprobanteRecibido(ByVal ComprobanteId As Integer) As CLS_ComprobanteInfo
        Return m_ComprobanteDAO.GetComprobanteRecibido(ComprobanteId)
    End Function

    ''' <summary>
    ''' Each of the listing methods from here on replaces the shared field with a new DAO before
    ''' querying. Later wrapper calls then reuse that new instance.
    ''' </summary>
    Public Function GetComprobantesPendientesEnvioTable() As DataTable
        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO
            Return m_ComprobanteDAO.GetComprobantesPendientesEnvioTable()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetComprobantesPendientesEnvioTableSS() As DataTable
        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO
            Return m_ComprobanteDAO.GetComprobantesPendientesEnvioTableSS()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetRecibosPendientesEnvioTableSS() As DataTable
        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO
            Return m_ComprobanteDAO.GetRecibosPendientesEnvioTableSS()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' These overridable listings rethrow with Throw, which keeps the original stack trace.
    ''' </summary>
    Public Overridable Function GetComprobantesEmitidosTable(ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO
            Return m_ComprobanteDAO.GetComprobantesEmitidosTable(Anio, Mes)
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Overridable Function GetComprobantesEmitidosTable33(ByVal Anio As Integer, ByVal Mes As Integer, ByVal BaseDatos As String) As DataTable
        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO
            Return m_ComprobanteDAO.GetComprobantesEmitidosTable33(Anio, Mes, BaseDatos)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Overridable Function GetComprobantesEmitidosWithOperationTable(ByVal Anio As Integer, ByVal Mes As Integer, ByVal FieldOperation As String) As DataTable
        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO
            Return m_ComprobanteDAO.GetComprobantesEmitidosWithOperationTable(Anio, Mes, FieldOperation)
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Overridable Function GetComprobantesEmitidosWithOperationTable33(ByVal Anio As Integer, ByVal Mes As Integer, ByVal FieldOperation As String, ByVal CamposSimples As String, ByVal BaseDatos As String) As DataTable
        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO
            Return m_ComprobanteDAO.GetComprobantesEmitidosWithOperationTable33(Anio, Mes, FieldOperation, CamposSimples, BaseDatos)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Unlike its neighbours, this method rethrows a new exception that keeps only the original
    ''' message.
    ''' </summary>
    Public Overridable Function GetComprobantesEmitidosWithOperationTable33NC(ByVal Anio As Integer, ByVal Mes As Integer, ByVal FieldOperation As String, ByVal CamposSimples As String, ByVal BaseDatos As String) As DataTable
        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO
            Return m_ComprobanteDAO.GetComprobantesEmitidosWithOperationTable33NC(Anio, Mes, FieldOperation, CamposSimples, BaseDatos)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Overridable Function GetComprobantesEmitidosTableSS(ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO
            Return m_ComprobanteDAO.GetComprobantesEmitidosTableSS(Anio, Mes)
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
End Namespace
