' Saves and cancels electronic invoice records (comprobantes): it decides whether to insert or
' update a record, and drives CFDI cancellation with the SAT through a PAC and the linked
' accounting operation. The save overloads either open their own transaction or use a book name.
' They pick between Insert and Update by whether ExisteComprobante finds the record.
' CancelaComprobante and CancelaCFDIRetry call CancelaCFDI, which talks to the PAC, consumes
' folios and commits its own connections. The two callers then store the cancellation status on
' the comprobante, its operation and the invoice control list. All three share the DAO held in
' m_ComprobanteDAO and a Shared cancellation flag.
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports CFDLib
Imports CFDLib.Bussines
Imports CFDLib.PacService
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Constants
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.ElectronicDocuments
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.ValueObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.FieldAttachments
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.ElectronicDbBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Constants.eProjectsComprobante
Imports MinetraCore.Docs.Rules.Common.ImportacionDiversas
Imports MinetraData
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.Clases
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports System.Xml
Imports CFDlibSerializer.CFD
Imports CFDlibSerializer.BaseObjects

Namespace BusinessLayer

Partial Public Class CLS_ComprobanteBAL

    ''' <summary>
    ''' Data access object used by most members; several methods replace it with a new instance, so
    ''' any state set on the old one is lost unless copied into the new one.
    ''' </summary>
    Protected m_ComprobanteDAO As CLS_ComprobanteDAO
    ' ERROR CONTROL
    Private _IsValid As Boolean = True
    Private _ResultMessage As String = String.Empty
    Public Reader As XmlTextReader

    ''' <summary>
    ''' Exposes the Shared Boolean below as a String, so the getter returns the Boolean's text and
    ''' the setter converts its text back to Boolean.
    ''' </summary>
    Public Property CanceloDocumento As String
        Get
            Return m_CanceloDocumento
        End Get
        Set(value As String)
            m_CanceloDocumento = value
        End Set
    End Property

    ''' <summary>
    ''' Shared across every instance, so a cancellation on one object is visible through
    ''' CanceloDocumento on all others.
    ''' </summary>
    Private Shared m_CanceloDocumento As Boolean
    Public Property EsSolicitudCancelacion As Boolean
    ' File name
    Private m_IFileName As String
    Public Property IFileName() As String
        Get
            Return (m_IFileName)
        End Get
        Set(ByVal value As String)
            m_IFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Has no storage of its own: it reads and writes the current DAO, so it follows
    ''' m_ComprobanteDAO whenever that field is replaced.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return m_ComprobanteDAO.ConnectionString
        End Get
        Set(value As String)
            m_ComprobanteDAO.ConnectionString = value
        End Set
    End Property

    Public Property Transaction As CLS_SqlCommandWithTransaction
    ''' <summary>
    ''' Stays False in this code; if True, SAT cancellation would run outside production and the
    ''' test-mode exit after saving would be skipped.
    ''' </summary>
    Private IntegralTest As Boolean = False

    Public Sub New()
        m_ComprobanteDAO = New CLS_ComprobanteDAO()
    End Sub

    ''' <summary>
    ''' Any exception is swallowed, and the function then returns Integer's default 0.
    ''' </summary>
    Public Function UpdateEmail(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim folioId = m_ComprobanteDAO.UpdateEmail(ComprobanteInfo)

            Return folioId

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Wraps the transactional overload in its own transaction; CommitTransaction is reached only
    ''' when the inner Save returns without throwing.
    ''' </summary>
    Public Function Save(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional Fechafacturacion As DateTime = Nothing) As Integer
        Using dtdata As New CLS_SqlCommandWithTransaction(ConnectionString)
            Dim folioId = Save(ComprobanteInfo, dtdata, Fechafacturacion)
            dtdata.CommitTransaction()
            Return folioId
        End Using

    End Function

    ''' <summary>
    ''' Makes sure the year's book exists, then inserts new records and updates existing ones, with
    ''' one extra path for temporary ("TMP") series under a specific license serial.
    ''' </summary>
    Public Function Save(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Transaction As CLS_SqlCommandWithTransaction, Optional Fechafacturacion As DateTime = Nothing) As Integer

        Try
            ' Records are kept in one book per invoice year, so a first invoice dated in a new
            ' year creates that year's book before anything is written.
            If Not CheckIfBookExists(ComprobanteInfo.InvoiceDate.Year) Then
                CreateComprobanteBook(ComprobanteInfo.InvoiceDate.Year)
            End If

            Dim ExisteComprobante As Boolean = Me.ExisteComprobante(ComprobanteInfo, Fechafacturacion)
            If Not ExisteComprobante Then
                Return m_ComprobanteDAO.Insert(ComprobanteInfo, Transaction)
            Else
                ' Applies only when the configured license serial equals this exact value; every
                ' other license goes straight to Update.
                If CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-XXXX" Then
                    If ComprobanteInfo.FolioSeries.Contains("TMP") Then

                        ' When FolioRepetidoMensual returns False, no branch below returns, so the
                        ' function ends with 0 and writes nothing.
                        ExisteComprobante = FolioRepetidoMensual(ComprobanteInfo.FolioNumber, ComprobanteInfo.InvoiceDate)

                        If ExisteComprobante = True Then
                            If UniqueUUIDBMes(ComprobanteInfo.UUID, ComprobanteInfo.InvoiceDate) Then
                                ' Clearing Id makes Insert create a new record instead of reusing
                                ' the matched one, because the UUID is unique for that month.
                                ComprobanteInfo.Id = 0
                                Return m_ComprobanteDAO.Insert(ComprobanteInfo, Transaction)
                            Else
                                Return m_ComprobanteDAO.Update(ComprobanteInfo, Transaction, Fechafacturacion)
                            End If
                        End If
                    Else
                        Return m_ComprobanteDAO.Update(ComprobanteInfo, Transaction, Fechafacturacion)
                    End If
                Else
                    Return m_ComprobanteDAO.Update(ComprobanteInfo, Transaction, Fechafacturacion)
                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Same insert-or-update choice, but against the book given by name and without the year-book
    ''' check.
    ''' </summary>
    Public Function Save(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String) As Integer

        Try
            ' The initializer reads ConnectionString from the current DAO before the field is
            ' reassigned, so the new DAO keeps the same connection.
            m_ComprobanteDAO = New CLS_ComprobanteDAO() With {.ConnectionString = ConnectionString}
            If Not ExisteComprobante(ComprobanteInfo, Book_Name) Then
                Return m_ComprobanteDAO.Insert(ComprobanteInfo, Book_Name)
            Else
                Return m_ComprobanteDAO.Update(ComprobanteInfo, Book_Name)
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Writes one value into the record with this Id in the named book through a fresh DAO that
    ''' keeps the connection string.
    ''' </summary>
    Public Function SaveValInterna(ByVal Valor As String, Id As Long, Book_Name As String) As Integer

        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO() With {.ConnectionString = ConnectionString}
            Return m_ComprobanteDAO.Update(Valor, Id, Book_Name)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Same pattern as SaveValInterna, but through the DAO's UpdateLista.
    ''' </summary>
    Public Function SaveListanegra(ByVal Valor As String, Id As Long, Book_Name As String) As Integer

        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO() With {.ConnectionString = ConnectionString}
            Return m_ComprobanteDAO.UpdateLista(Valor, Id, Book_Name)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' The Transaction argument is not passed on: Insert and Update are called with their book-name
    ''' overloads on a DAO whose connection string is not copied.
    ''' </summary>
    Public Function Save(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
        m_ComprobanteDAO = New CLS_ComprobanteDAO()
        If Not ExisteComprobante(ComprobanteInfo, Book_Name) Then
            Return m_ComprobanteDAO.Insert(ComprobanteInfo, Book_Name)
        Else
            Return m_ComprobanteDAO.Update(ComprobanteInfo, Book_Name)
        End If

    End Function

    ''' <summary>
    ''' Uses its own DAO built with constructor defaults and leaves m_ComprobanteDAO and its
    ''' connection string untouched.
    ''' </summary>
    Public Function FindBy(ComprobanteInfo As CLS_ComprobanteInfo) As List(Of CLS_ComprobanteInfo)

        Dim objDAO As New CLS_ComprobanteDAO()

        Return objDAO.FindBy(ComprobanteInfo)

    End Function

    Public Function SetStatusEnvio(ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        Return m_ComprobanteDAO.UpdateStatusEnvio(ComprobanteInfo)

    End Function

    Public Function SetStatusCancelled(ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        Return m_ComprobanteDAO.UpdateStatusCancelado(ComprobanteInfo)

    End Function

    ''' <summary>
    ''' Returns 0 when ComprobanteInfo is Nothing or when the DAO throws, since the exception is
    ''' swallowed.
    ''' </summary>
    Public Function SetEstatusComprobante(ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        Try

            If ComprobanteInfo IsNot Nothing Then
                Return m_ComprobanteDAO.UpdateStatusComprobante(ComprobanteInfo)
            End If

        Catch ex As Exception

        End Try


    End Function

    ''' <summary>
    ''' Sets the Shared flag directly, so it affects every instance's CanceloDocumento.
    ''' </summary>
    Public Shared Sub SetCanceloDocumento(cancelo As Boolean)

        m_CanceloDocumento = cancelo

    End Sub

    ''' <summary>
    ''' Returns 1 on cancellation, -1 when the PAC did not cancel, and 0 for non-CFDI configurations
    ''' or test-mode payments. It marks both the linked operation and the comprobante as cancelled,
    ''' and the Finally block mirrors result &gt; 0 into the Shared flag.
    ''' </summary>
    Public Function CancelaComprobante(ComprobanteInfo As CLS_ComprobanteInfo, Motivo As String, Optional FolioSustitucion As String = Nothing, Optional EsPago As Boolean = False) As Integer

        Dim result As Integer

        Try
            If ComprobanteInfo Is Nothing Then
                Throw New Exception("No se encontró la factura que intenta cancelar.")
            End If

            Dim generalConfigBal As New CLS_GeneralConfigBAL() With {.ConnectionString = ConnectionString}
            Dim generalConfigInfo = generalConfigBal.LoadGeneralConfiguracion()
            ' Received invoices are never sent to the PAC; their cancellation is only recorded
            ' locally.
            Dim invoiceReceived = IsInvoiceReceived(ComprobanteInfo.OperationBookId)

            Select Case generalConfigInfo.CFDVersion
                Case CLS_GeneralConfigInfo.eCFDVersion.CFDI, CLS_GeneralConfigInfo.eCFDVersion.CFDI33, CLS_GeneralConfigInfo.eCFDVersion.CFDI32, CLS_GeneralConfigInfo.eCFDVersion.CFDI40

                    Dim wasCancelledInSAT As Boolean = False
                    Try
                        Dim cancelaCFDIResult As Boolean = False

                        ' The PAC is contacted only for issued invoices with a UUID, and only in
                        ' production or integral-test mode; CancelaCFDI reports its outcome
                        ' through ComprobanteInfo.isCancelledSAT.
                        If (Not invoiceReceived AndAlso Not String.IsNullOrWhiteSpace(ComprobanteInfo.UUID)) AndAlso
                            (generalConfigInfo.CFDIEnProduccion OrElse IntegralTest) Then
                            CancelaCFDI(ComprobanteInfo, generalConfigInfo, Motivo, FolioSustitucion)
                            cancelaCFDIResult = ComprobanteInfo.isCancelledSAT
                        Else
                            ' In every other case the cancellation is treated as successful and
                            ' recorded only in the local data.
                            cancelaCFDIResult = True
                        End If

                        If cancelaCFDIResult Then
                            result = 1

                            ' registramos la operación de cancelación tanto si el ingreso fue
                            ' emitido de forma automática como si fue registrado manualmente.
                            Dim serieBal As New CLS_SerieBAL
                            Dim serieinfo As CLS_SerieInfo
                            ' The operation is looked up under the "Recibidas" series for received
                            ' invoices, otherwise under the comprobante's own series.
                            If invoiceReceived Then
                                serieinfo = serieBal.GetSeriesBySerie("Recibidas")
                            Else
                                serieinfo = serieBal.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                            End If
                            Dim operacionDAO As New CLS_OperacionDAO
                            ' Para el caso de los comprobantes de pago, se debe buscar la operación asociada al complemento de pago.
                            If EsPago AndAlso ComprobanteInfo.OperationId <= 0 Then
                                ComprobanteInfo.OperationId = GetOperationIdByPoliza(ComprobanteInfo.FolioNumber, ComprobanteInfo.UUID, serieinfo, operacionDAO)
                            End If
                            Dim operaciontInfo As CLS_OperacionInfo = operacionDAO.GetOperacionByComprobante(serieinfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                            If operaciontInfo IsNot Nothing Then
                                operaciontInfo.IsCancelled = True
                                operaciontInfo.CancelledOn = Now()
                                operacionDAO.UpdateStatusCancelado(operaciontInfo)
                            End If

                            ' Fresh DAO with the current connection string for the status updates
                            ' below.
                            m_ComprobanteDAO = New CLS_ComprobanteDAO() With {.ConnectionString = ConnectionString}

                            ComprobanteInfo.IsCancelled = True
                            ComprobanteInfo.CancelledOn = Now
                            ComprobanteInfo.SendToHub = False
                            ComprobanteInfo.MotivoSAT = Motivo

                            ComprobanteInfo.FolioSustitucion = FolioSustitucion

                            ' When PDFs are stored in the database, the stored PDF reference is
                            ' cleared and its attachment row is deleted by book, "E", record Id
                            ' and field name.
                            If generalConfigInfo.SavePDFInDB Then
                                ComprobanteInfo.PDFFile = String.Empty
                            End If

                            Dim attachmentBAL As New CLS_FileFieldAttachmentBAL()

                            If generalConfigInfo.SavePDFInDB Then
                                attachmentBAL.DeleteFile(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile")
                            End If

                            ' In non-production mode there is no SAT status to record, so a status
                            ' still at Ninguno is set to Cancelado to reflect the local
                            ' cancellation.
                            If ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno AndAlso
                                Not generalConfigInfo.CFDIEnProduccion Then
                                ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                            End If

                            m_ComprobanteDAO.UpdateStatusCancelado(ComprobanteInfo)

                            ' Test mode ends here after the local cancellation is saved. Setting
                            ' wasCancelledInSAT keeps result at 1, so the thrown message reaches
                            ' the caller wrapped while Finally still sets the flag to True. A
                            ' payment returns 0 instead, though the flag is still set from result
                            ' 1.
                            If Not generalConfigInfo.CFDIEnProduccion AndAlso Not IntegralTest Then
                                wasCancelledInSAT = True
                                If EsPago Then Return 0
                                Throw New Exception("El proyecto está configurado en modo Prueba la cancelación solo se realiza en el Sistema.")
                            End If

                            ' SAT-side bookkeeping runs only when CancelaCFDI reported the SAT
                            ' cancellation.
                            If ComprobanteInfo.isCancelledSAT Then
                                If operaciontInfo IsNot Nothing Then
                                    operaciontInfo.IsCancelledonSAT = ComprobanteInfo.isCancelledSAT
                                    operaciontInfo.CancelledOnSAT = ComprobanteInfo.CancelledOnSAT
                                    operacionDAO.UpdateStatusCanceladoOnSATCFDI(operaciontInfo)
                                End If

                                m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)

                                Dim invoiceControlBal As New CLS_InvoiceControlBAL

                                ' The Facturak service is notified only when a control entry for
                                ' this series, folio and RFC was deleted; its reply is not used.
                                If invoiceControlBal.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC) Then
                                    Dim facturakServiceProxy As New CLS_FacturakServiceProxy

                                    Dim NotificaEnviado = facturakServiceProxy.CancelaCFDI(ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID)

                                End If
                            End If
                        Else
                            ' The PAC did not cancel; the status CancelaCFDI put on the
                            ' comprobante is still saved.
                            result = -1
                            m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)
                        End If
                    Catch ex As Exception
                        ' Any failure before the test-mode exit turns result into -1, so Finally
                        ' sets the flag to False.
                        If Not wasCancelledInSAT Then result = -1
                        Throw New Exception($"No fue posible cancelar el CFDI directamente con el SAT. {ex.Message}")
                    End Try

                ' Other CFD versions do nothing and return 0.
                Case Else
                    ' Funcionalidad en proceso para contibuyente con PSE Facturak Online

            End Select

            Return result

        Catch ex As Exception
            Throw ex
        Finally
            ' Runs on every exit, including exceptions, so the Shared flag always matches the
            ' final value of result.
            CanceloDocumento = result > 0
        End Try

    End Function

    ''' <summary>
    ''' Only CFDI, CFDI32, CFDI33 and CFDI40 proceed. Any other version throws the message at the
    ''' end.
    ''' </summary>
    Public Function CancelaCFDIRetry(ComprobanteInfo As CLS_ComprobanteInfo, motive As String, Optional substitutionUUID As String = "", Optional EsPago As Boolean = False) As Integer

        ' Unlike CancelaComprobante, a success here writes only SAT-cancellation fields, not the
        ' local cancelled flag, the motive or the PDF cleanup.
        Dim result As Integer

        ' The configuration is loaded outside the Try, so a failure here reaches the caller
        ' unwrapped.
        Dim inBal As New CLS_GeneralConfigBAL()
        Dim inInfo = inBal.LoadGeneralConfiguracion()

        Select Case inInfo.CFDVersion
            Case CLS_GeneralConfigInfo.eCFDVersion.CFDI, CLS_GeneralConfigInfo.eCFDVersion.CFDI33, CLS_GeneralConfigInfo.eCFDVersion.CFDI32, CLS_GeneralConfigInfo.eCFDVersion.CFDI40

                Dim wasCancelledInSAT As Boolean = False
                Try
                    If EsPago AndAlso String.IsNullOrEmpty(ComprobanteInfo.UUID) Then
                        Return 0 ' Se regresa 0 para que el Facturador_View marque el comprobante de pago como cancelado sin intentar cancelarlo.
                    End If
                    Dim invoiceReceived = IsInvoiceReceived(ComprobanteInfo.OperationBookId)
                    Dim cancelaCFDIResult As Boolean = False
                    If (Not invoiceReceived AndAlso Not String.IsNullOrWhiteSpace(ComprobanteInfo.UUID)) AndAlso
                            (inInfo.CFDIEnProduccion OrElse IntegralTest) Then
                        CancelaCFDI(ComprobanteInfo, inInfo, motive, substitutionUUID)
                        cancelaCFDIResult = ComprobanteInfo.isCancelledSAT
                    Else
                        cancelaCFDIResult = True
                    End If

                    If cancelaCFDIResult Then
                        result = 1

                        ' The flag is set as soon as the cancellation counts as successful and
                        ' stays True even if a later step throws.
                        Me.CanceloDocumento = True

                        ' When automatic sending to Zalrevik is configured, the cancellation is
                        ' passed on there before any status is saved.
                        If inInfo.IsAutomaticSending2Zalrevik Then
                            CLS_CancelacionCFDI.CancelarEnZalrevik(ComprobanteInfo, inInfo.IdZalrevikProject, False)
                        End If

                        If ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno AndAlso
                                Not inInfo.CFDIEnProduccion Then
                            ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                        End If

                        ' The status is saved before the test-mode check, so it is kept even when
                        ' the test-mode exception follows.
                        m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)

                        ' Same test-mode exit as in CancelaComprobante: payments return 0 and
                        ' other documents get the wrapped message.
                        If Not inInfo.CFDIEnProduccion AndAlso Not IntegralTest Then
                            wasCancelledInSAT = True
                            If EsPago Then Return 0
                            Throw New Exception("El proyecto está configurado en modo Prueba la cancelación solo se realiza en el Sistema.")
                        End If

                        If ComprobanteInfo.isCancelledSAT Then
                            ' registramos la operación de cancelación
                            Dim serieBal As New CLS_SerieBAL
                            Dim serieinfo As CLS_SerieInfo
                            If invoiceReceived Then
                                serieinfo = serieBal.GetSeriesBySerie("Recibidas")
                            Else
                                serieinfo = serieBal.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                            End If
                            Dim operacionDAO As New CLS_OperacionDAO
                            ' Para el caso de los comprobantes de pago, se debe buscar la operación asociada al complemento de pago.
                            If EsPago Then
                                ComprobanteInfo.OperationId = GetOperationIdByPoliza(ComprobanteInfo.FolioNumber, ComprobanteInfo.UUID, serieinfo, operacionDAO)
                            End If
                            Dim operacionInfo As CLS_OperacionInfo = operacionDAO.GetOperacionByComprobante(serieinfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                            If operacionInfo IsNot Nothing Then
                                operacionInfo.IsCancelledonSAT = True
                                operacionInfo.CancelledOnSAT = Now()
                                operacionDAO.UpdateStatusCanceladoOnSATCFDI(operacionInfo)
                            End If

                            ' The SAT-cancelled mark and the current time are stored on the
                            ' comprobante and written again after the operation is updated.
                            ComprobanteInfo.isCancelledSAT = True
                            ComprobanteInfo.CancelledOnSAT = Now

                            m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)

                            Dim invoiceControlBal As New CLS_InvoiceControlBAL

                            If invoiceControlBal.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC) Then
                                Dim facturakServiceProxy As New CLS_FacturakServiceProxy

                                Dim NotificaEnviado = facturakServiceProxy.CancelaCFDI(ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID)

                            End If
                        End If

                    Else
                        result = -1
                        m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)
                    End If

                    Return result

                Catch ex As Exception
                    If Not wasCancelledInSAT Then result = -1
                    Throw New Exception($"No fue posible cancelar el CFDI directamente con el SAT. {ex.Message}.")
                End Try

            Case Else
                Throw New Exception("Configuración general de Facturak está marcada como CFDs.")

        End Select

    End Function

    ''' <summary>
    ''' Validates the motive, loads the issuer, certificate and operation data, and opens checked
    ''' connections. It then locks the CANC and CONS series and asks the PAC to cancel. The live
    ''' status is read back, the folio is chosen, the pending cancellation is registered and
    ''' everything is committed. It returns the cancellation acknowledgement XML; every error is
    ''' rethrown with a "CancelaCFDI:" prefix after a rollback attempt.
    ''' </summary>
    Public Function CancelaCFDI(ByRef ComprobanteInfo As CLS_ComprobanteInfo,
                                GeneralConfigInfo As CLS_GeneralConfigInfo,
                                Motivo As String,
                                Optional FolioSustitucion As String = Nothing,
                                Optional EsNomina As Boolean = False) As String

        Dim result As String = String.Empty
        Dim chkConnections As LORVAVEX.PROCNASA.Clases.CLS_CHKConnections = Nothing

        Try
            If String.IsNullOrEmpty(Motivo) Then
                Throw New Exception("Se debe especificar el motivo de la cancelación")
            End If

            ' Motive "01" is the only one that needs a substitution folio; the other motives pass
            ' with FolioSustitucion empty.
            If Motivo.Equals("01") AndAlso String.IsNullOrEmpty(FolioSustitucion) Then
                Throw New Exception("Se debe especificar el folio de sustitución cuando el motivo de cancelacion es 01 (Comprobante emitido con errores con relación)")
            End If

            ' A caller may pass Nothing, in which case the configuration is loaded here; a second
            ' Nothing stops the cancellation.
            If GeneralConfigInfo Is Nothing Then
                Dim generalConfigBal As New CLS_GeneralConfigBAL()
                GeneralConfigInfo = generalConfigBal.LoadGeneralConfiguracion()
            End If

            If GeneralConfigInfo Is Nothing Then
                Throw New Exception("No fue posible cargar la configuración general.")
            End If

#Region "Cargar Datos de Emisor, Certificado CSD y Lista de Facturados"

            Dim companiaBal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL

            Dim compania = companiaBal.GetCompaniaInfo

            Dim certificadoBal As New CLS_CertificadoBAL
            ' The certificate valid at the current moment signs the request, not the one in force
            ' when the invoice was issued.
            Dim certificadoInfo As CLS_CertificadoInfo = certificadoBal.GetCertificadoActivo(Now)

            Dim serieBal As New CLS_SerieBAL()
            Dim operacionDAO As New CLS_OperacionDAO()
            Dim operacionInfo As CLS_OperacionInfo = Nothing

            ' Payroll documents have no linked operation, so operacionInfo stays Nothing and
            ' registration of the pending cancellation is skipped later.
            If Not EsNomina Then
                operacionInfo = operacionDAO.GetOperacionByComprobante(serieBal.GetSerie(ComprobanteInfo.SerieId), ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
            End If

            Dim estuderConfigurationSmtpLogin As String = String.Empty

            Dim estuderConfigurationBal As New CLS_ClientConfiguration
            Dim estuderConfigurationInfo As CLS_EstuderConfigurationInfo = estuderConfigurationBal.GetConfig

            If estuderConfigurationInfo IsNot Nothing Then
                estuderConfigurationSmtpLogin = estuderConfigurationInfo.SmtpLogin
            End If

            ' The SMTP login falls back to a fixed sender address when the client configuration
            ' has none.
            If String.IsNullOrWhiteSpace(estuderConfigurationSmtpLogin) Then
                estuderConfigurationSmtpLogin = "notificaciones@correo.example"
            End If

            Dim reciverEmail As String = String.Empty

            If operacionInfo IsNot Nothing Then
                reciverEmail = operacionInfo.Receptor.Email
            End If

            ' Without a receiver email on the operation, the notification goes to the sender
            ' address instead.
            If String.IsNullOrWhiteSpace(reciverEmail) Then
                reciverEmail = estuderConfigurationSmtpLogin
            End If

            Dim tipoComprobanteBal As New CLS_TipoComprobanteBAL()
            Dim tipoComprobanteInfo As CLS_TipoComprobanteInfo = tipoComprobanteBal.GetTipoComprobante(ComprobanteInfo.OperationType)
            ' Only the uppercased first letter of the TipoCfd name is kept.
            Dim nombreTipoComprobante As String = tipoComprobanteInfo.TipoCfd.ToString.Substring(0, 1).ToUpper()


#End Region

            chkConnections = New LORVAVEX.PROCNASA.Clases.CLS_CHKConnections

            chkConnections.StartConnectionsAndTransactions()

            ' Connections are treated as failed only when every public property of the checker is
            ' Nothing; one open connection is enough to continue.
            Dim connectionFailed = chkConnections.GetType.GetProperties().All(Function(c) c.GetValue(chkConnections, Nothing) Is Nothing)

            If connectionFailed Then
                Throw New Exception("Fallo al intentar conectar a la base de datos.")
            Else
                ' Published through the Shared SqlHelper.CHKConnections so the data calls below
                ' run on these connections until commit or rollback.
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.CHKConnections = chkConnections
            End If

            Dim serieComprobanteInfo As CLS_SerieInfo = serieBal.GetSeriesBySerie("CANC") 'Serie donde se consume el folio.
            If serieComprobanteInfo Is Nothing Then
                Throw New Exception($"No se encontró la Serie para cancelaciones: {"CANC"}")
            End If
            ' The CANC and CONS series rows are locked before any folio is read, so concurrent
            ' cancellations cannot take the same folio.
            MOD_Funciones.LockBookByUpdate(CLS_SerieDAO.BookName, serieComprobanteInfo.Id) 'Id del controlFolio

            serieComprobanteInfo = serieBal.GetSeriesBySerie("CONS") 'Serie donde se consume el folio.
            If serieComprobanteInfo Is Nothing Then
                Throw New Exception($"No se encontró la Serie para consultas de Estatus de cancelación: {"CONS"}")
            End If
            MOD_Funciones.LockBookByUpdate(CLS_SerieDAO.BookName, serieComprobanteInfo.Id)

#Region "Cargar Datos del folios consumidos"

            Dim foliosConsumidosBal As New CLS_FoliosConsumidos_BAL()
            Dim foliosConsumidosInfo As CLS_FoliosConsumidos_Info = Nothing
            Dim foliosConsumidosDAO As New CLS_FoliosControlBAL With {.ConnectionString = ConnectionString}
            ' Purchased folios are checked and a consumption record is created only for CFDI32.
            If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Then

                Dim foliosControlInfo As CLS_FoliosControlInfo = foliosConsumidosDAO.GetFoliosControl()

                ' The check is strictly greater: 100 bought and 100 consumed passes, 101 consumed
                ' throws.
                If foliosControlInfo Is Nothing OrElse foliosControlInfo.FolioConsumidos > foliosControlInfo.FoliosComprados Then
                    Throw New Exception("No hay folios disponibles. Favor de verificar.")
                End If

                foliosConsumidosInfo = foliosConsumidosBal.CreateNewObject(compania.Rfc, compania.RazonSocial, "CANCELACION", String.Empty)

            End If

#End Region

#Region "Cargar datos del Certificado CSD"

            Dim facturaHandler As New FacturaHandler()
            Dim cfdiStatusInfo As CFDLib.Bussines.FacturaHandler.CfdiStatusInfo = Nothing
            Dim total As Double = CDbl(ComprobanteInfo.Total)

            ' Non-MXN totals are converted by dividing by the exchange rate, e.g. Total 1950 with
            ' Paridad 19.5 gives 100; a zero rate leaves the total unchanged.
            If String.Compare(ComprobanteInfo.Moneda, "MXN", True) <> 0 AndAlso ComprobanteInfo.Paridad <> 0D Then
                total = ComprobanteInfo.Total / ComprobanteInfo.Paridad
            End If

            Dim credentialsInfo As CLS_Credentials_Info = Nothing

            ' The UNIVERSAL PAC credentials are always used, whatever PSECFDI the configuration
            ' names.
            credentialsInfo = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.UNIVERSAL)

            ' The cancellation request sends the production flag, both RFCs, the converted total,
            ' the UUID, the certificate and the motive with the substitution folio.
            cfdiStatusInfo = facturaHandler.InvoiceOneCancelaCFDI(GeneralConfigInfo.CFDIEnProduccion, credentialsInfo.Username, credentialsInfo.Password, ComprobanteInfo.EmisorRFC, ComprobanteInfo.ReceptorRfc, total, ComprobanteInfo.UUID, certificadoInfo.PfxFile, certificadoInfo.PfxPassword, Motivo, FolioSustitucion)

            'Solo las cancelaciones y consulta de status en los pac tiene costo 1 folio.
            If foliosConsumidosInfo IsNot Nothing AndAlso foliosConsumidosInfo.Id > 0 Then
                ' Id > 0 means the CFDI32 consumption record exists; it is completed with the PAC
                ' code and the returned UUID, or empty text when either is missing.
                foliosConsumidosBal.UpdateObject(foliosConsumidosInfo.Id, If(credentialsInfo Is Nothing, String.Empty, credentialsInfo.PacCode), If(cfdiStatusInfo Is Nothing, String.Empty, cfdiStatusInfo.UUID))
            End If

            ' A separate status query; its code, cancelability, state and cancellation status
            ' replace those in the PAC's reply.
            Dim cfdiStatusResult As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_CfdiStatusInfo = GetCfdiStatus(ComprobanteInfo.EmisorRFC, ComprobanteInfo.ReceptorRfc, total, ComprobanteInfo.UUID)

            If cfdiStatusInfo IsNot Nothing Then
                If Not String.IsNullOrWhiteSpace(cfdiStatusInfo.AcuseXml) Then
                    ComprobanteInfo.AcuseCancelado = cfdiStatusInfo.AcuseXml
                End If

                cfdiStatusInfo.CodigoEstatus = cfdiStatusResult.CodigoEstatus
                cfdiStatusInfo.EsCancelable = cfdiStatusResult.EsCancelable
                cfdiStatusInfo.Estatus = cfdiStatusResult.Estado
                cfdiStatusInfo.EstatusCancelacion = cfdiStatusResult.EstatusCancelacion

            End If

            ' Defaults to cancelable; only an explicit NO_CANCELABLE from the status query blocks
            ' it.
            Dim esCancelable = True

            If cfdiStatusResult IsNot Nothing Then
                Dim esCancelableEnum As CLS_ComprobanteInfo.eEsCancelable = CLS_CancelacionCFDI.GetEnumEsCancelable(cfdiStatusResult.EsCancelable)

                If esCancelableEnum = CLS_ComprobanteInfo.eEsCancelable.NO_CANCELABLE Then
                    esCancelable = False
                End If

                SetComprobanteEstatusCancelacion(ComprobanteInfo, cfdiStatusInfo, GeneralConfigInfo.PSECFDI)
            End If

            Dim serieResult As CLS_SerieInfo
            Dim folioReal As Long

            ' A cancelled document consumes a CANC folio, reusing FolioCancelacion when it is
            ' already above 0, e.g. 15 stays 15 and 0 takes NextFolio; otherwise a CONS folio is
            ' used.
            If CLS_CancelacionCFDI.IsCancelled(ComprobanteInfo.EstatusCancelacion) Then

                serieResult = serieBal.GetSerieFolio("CANC", ComprobanteInfo.FolioCancelacion, False)
                folioReal = If(ComprobanteInfo.FolioCancelacion > 0, ComprobanteInfo.FolioCancelacion, serieResult.NextFolio)

                ComprobanteInfo.FolioCancelacion = folioReal
                ' TryParse leaves PSECFDICAN at the enum's default when the PAC name does not
                ' match a member.
                [Enum].TryParse(Of CLS_GeneralConfigInfo.ePSECFDI)(cfdiStatusInfo.PAC, ComprobanteInfo.PSECFDICAN)
            Else
                serieResult = serieBal.GetSerieFolio("CONS", 0, False)
                folioReal = serieResult.NextFolio
            End If

#End Region

            ' Runs inside the open transactions, so it is committed together with the folio and
            ' status changes.
            If Not EsNomina Then RegistrarCancelacionPendiente(ComprobanteInfo, estuderConfigurationSmtpLogin, reciverEmail, nombreTipoComprobante, operacionInfo, cfdiStatusInfo, serieResult, folioReal, Motivo, FolioSustitucion)

            ' Everything above is committed here, before the cancelability check below.
            chkConnections.CloseWithCommit()

            ' This exception is raised only after CloseWithCommit has run, so it reaches the catch
            ' below after the commit.
            If Not esCancelable Then
                ' 20150325 La cancelación no fue regresada como transacción exitosa para que el facturador pueda identificar el error y rollback la transacción debido a bug en la programación de proyectos.
                ' 20150908 Se requiere regresar este error si el comprobanteInfo no es cancelable
                Throw New Exception(String.Format("El comprobante Serie: {0} Folio: {1} No es cancelable. Primero cancele los documentos relacionados.", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber))
            Else
                result = ComprobanteInfo.AcuseCancelado
            End If

        Catch ex As Exception
            ' Rollback is tried only when the eBook transaction still has a connection, and its
            ' own errors are ignored so the original message survives.
            If chkConnections IsNot Nothing AndAlso chkConnections.TransactionEbook.Connection IsNot Nothing Then
                Try
                    chkConnections.CloseWithRollBack()
                Catch
                End Try
            End If

            Throw New Exception($"CancelaCFDI: {ex.Message}")
        Finally
        End Try

        ' Stays empty unless the cancelable branch copied AcuseCancelado, which itself may be
        ' empty when the PAC returned no acknowledgement.
        Return result

    End Function

End Class
End Namespace
