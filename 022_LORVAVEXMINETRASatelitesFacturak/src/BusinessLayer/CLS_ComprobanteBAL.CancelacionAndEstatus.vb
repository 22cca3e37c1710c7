' Records, interprets and applies invoice cancellation state. A pending cancellation request is
' built from an invoice, and status strings from a status reply are mapped onto the invoice's
' cancellation fields. The invoice and its linked operation are then marked cancelled locally and,
' depending on configuration and CFDI version, on the SAT. The cancelling and status-saving
' methods follow one sequence. Each loads the general configuration, reassigns the shared
' m_ComprobanteDAO with this instance's ConnectionString, and persists the invoice. They then
' resolve a serie (the "Recibidas" serie for the eFact_SRecibidas09 book, otherwise the invoice's
' FolioSeries), fetch the operation by book and id, and update it.
Option Strict Off
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports CFDLib.Bussines.FacturaHandler
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Proxy
Imports LORVAVEX.PROCNASA

Namespace BusinessLayer

Partial Public Class CLS_ComprobanteBAL

    ''' <summary>
    ''' Loads the cancellation record for the invoice's UUID, or creates one, and overwrites its
    ''' header fields from the invoice. It then appends one detail entry and saves. Calling it again
    ''' for the same UUID reuses the record and keeps its earlier details, so each call adds one
    ''' more detail.
    ''' </summary>
    Public Sub RegistrarCancelacionPendiente(ComprobanteInfo As CLS_ComprobanteInfo, EmailEmisor As String, EmailReceptor As String,
                                             TipoComprobante As String, OperacionInfo As CLS_OperacionInfo, CfdiInfo As CfdiStatusInfo,
                                             SerieInfo As CLS_SerieInfo, Folio As Long, Motivo As String, FolioSustitucion As String)
        Try
            Dim BALCancel As New CLS_FacturasCancelacion_BAL()
            ' Non-MXN totals are divided by Paridad, and the currency comparison ignores case. For
            ' example, Total 1800 with Moneda "usd" and Paridad 18 gives 100. A zero Paridad keeps
            ' the original total, which avoids dividing by zero.
            Dim totalCancel As Double = ComprobanteInfo.Total
            If String.Compare(ComprobanteInfo.Moneda, "MXN", True) <> 0 AndAlso ComprobanteInfo.Paridad <> Decimal.Zero Then
                totalCancel = ComprobanteInfo.Total / ComprobanteInfo.Paridad
            End If
            Dim Cancelacion = BALCancel.GetCancelacionInfo(ComprobanteInfo.UUID)
            If Cancelacion Is Nothing Then
                Cancelacion = New CLS_FacturasCancelacion_Info
            End If
            Dim _DetailsInfo As CLS_FacturasCancelacion_Info.DetailsInfo
            With Cancelacion
                ' An invoice already EnProceso is recorded as RespuestaPendienteDeCliente, and
                ' every other status as a plain Cancelacion.
                If ComprobanteInfo IsNot Nothing AndAlso ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then

                    .Tipo = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente
                Else
                    .Tipo = CLS_FacturasCancelacion_Info.eTipoCancelacion.Cancelacion
                End If

                .RFCEmisor = ComprobanteInfo.EmisorRFC
                .RFCReceptor = ComprobanteInfo.ReceptorRfc
                .EmailEmisor = EmailEmisor
                .EmailReceptor = EmailReceptor
                .UUID = ComprobanteInfo.UUID
                .FolioNumber = ComprobanteInfo.FolioNumber
                .FolioSerie = ComprobanteInfo.FolioSeries
                .Total = totalCancel
                .TipoComprobante = TipoComprobante
                .FechaEmision = ComprobanteInfo.InvoiceDate
                ' The detail's FechaConsulta_ reads this value back, so the header and the new
                ' detail carry the same timestamp.
                .FechaSolicitud = Now
                .EstatusCancelacion = ComprobanteInfo.EstatusCancelacion
                .ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                .ComprobanteId = ComprobanteInfo.Id
                ' Without an operation, OperacionBookId and OperacionId keep whatever the loaded
                ' or new record already held.
                If OperacionInfo IsNot Nothing Then
                    .OperacionBookId = OperacionInfo.BookId
                    .OperacionId = OperacionInfo.Id
                End If
                .MotivoSAT = Motivo
                .FolioSustitucion = FolioSustitucion
            End With
            _DetailsInfo = New CLS_FacturasCancelacion_Info.DetailsInfo
            With _DetailsInfo
                .FechaConsulta_ = Cancelacion.FechaSolicitud
                ' The detail records the login of the globally current user as the requester.
                .Usuario_ = [GLOBAL].gUsuario.Login
                .UUID_ = Cancelacion.UUID
                ' The detail's serie and folio come from the SerieInfo and Folio arguments, not
                ' from the invoice's FolioSeries and FolioNumber used in the header.
                .FolioSerie_ = SerieInfo.Serie
                .FolioNumber_ = Folio
                ' When CfdiInfo.PAC is not a valid ePSECFDI name or value, TryParse leaves
                ' PSECFDI_ at the enum's default and raises no error.
                [Enum].TryParse(Of CLS_GeneralConfigInfo.ePSECFDI)(CfdiInfo.PAC, .PSECFDI_)
            End With
            ' The details list can be Nothing on a newly created record, so it is created before
            ' the add.
            If Cancelacion.Details Is Nothing Then
                Cancelacion.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
            End If
            Cancelacion.Details.Add(_DetailsInfo)
            BALCancel.Save(Cancelacion)

        Catch ex As Exception
            ' Callers receive a new Exception whose message is prefixed with
            ' "RegistrarCancelacion:" and carries only the original message.
            Throw New Exception(String.Format("RegistrarCancelacion: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the operation's book name equals "eFact_SRecibidas09". Any other
    ''' book, including an empty name, gives False.
    ''' </summary>
    Public Function IsInvoiceReceived(OperationBookId As Integer) As Boolean
        Try
            Dim BooksBAL As New CLS_Book() With {.ConnectionString = Me.ConnectionString}
            Dim BookName As String = BooksBAL.GetBookName(OperationBookId)
            Return (BookName = "eFact_SRecibidas09")
        Catch ex As Exception
            Throw New Exception(String.Format("IsInvoiceReceived:  {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Searches by folio number when UUID is Nothing, empty or whitespace, and by UUID otherwise.
    ''' Returns 0 when no operation is found, because operationIdXPoliza keeps its Integer default.
    ''' </summary>
    Public Function GetOperationIdByPoliza(ByVal FolioNumber As String, ByVal UUID As String, ByVal m_serieInfo As CLS_SerieInfo, ByVal m_operacionDAO As CLS_OperacionDAO) As Integer
        'Facturas canceladas no se actualiza su poliza cuando esta timbrada.
        Dim operationIdXPoliza As Integer
        Try
            Dim OpXPoliza As CLS_OperacionInfo

            If String.IsNullOrWhiteSpace(UUID) Then
                OpXPoliza = m_operacionDAO.GetOperacionPolizaCXCByFolioNumber(m_serieInfo, FolioNumber)
            Else
                OpXPoliza = m_operacionDAO.GetOperacionPolizaCXCByUUID(m_serieInfo, UUID)
            End If

            If OpXPoliza IsNot Nothing Then
                operationIdXPoliza = OpXPoliza.Id
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetOperationIdByPoliza: {0}", ex.Message))
        End Try

        Return operationIdXPoliza
    End Function

    ''' <summary>
    ''' Updates the invoice's cancellation fields from a status reply and returns False only when
    ''' EsCancelable normalizes to NO_CANCELABLE. In that case it only sets isCancelledSAT to False.
    ''' In every other case it returns True, whatever status was applied.
    ''' </summary>
    Public Function SetComprobanteEstatusCancelacion(ComprobanteInfo As CLS_ComprobanteInfo, CfdiInfo As CfdiStatusInfo, PSECFDI As CLS_GeneralConfigInfo.ePSECFDI) As Boolean
        Dim Iscancelable = True

        If Not String.IsNullOrEmpty(CfdiInfo.EsCancelable) Then
            ' Both status strings are normalized the same way: trim, spaces to underscores,
            ' uppercase, then special-character removal. For example, " En proceso" becomes
            ' "EN_PROCESO" before that last step.
            Dim esCancelableSatFormat = PROCNASA.Funciones.RemoveSpecialCharacters(CfdiInfo.EsCancelable.Trim.Replace(" ", "_").ToUpper)
            If esCancelableSatFormat = "NO_CANCELABLE" Then
                ComprobanteInfo.isCancelledSAT = False
                Iscancelable = False
                Return Iscancelable
            End If
        End If

        If Not String.IsNullOrEmpty(CfdiInfo.EstatusCancelacion) Then
            Dim CleanString = PROCNASA.Funciones.RemoveSpecialCharacters(CfdiInfo.EstatusCancelacion.Trim.Replace(" ", "_").ToUpper)
            ' The four cancelled outcomes stamp CancelledOnSAT with the reply's Fecha. EN_PROCESO
            ' and the rejection values change only the status and the flag. Any unlisted value
            ' leaves the invoice untouched.
            Select Case CleanString
                Case "CANCELADO"
                    ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                    ComprobanteInfo.CancelledOnSAT = CfdiInfo.Fecha
                    ComprobanteInfo.isCancelledSAT = True
                    Exit Select
                Case "CANCELADO_SIN_ACEPTACION"
                    ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoSinAceptacion
                    ComprobanteInfo.CancelledOnSAT = CfdiInfo.Fecha
                    ComprobanteInfo.isCancelledSAT = True
                    Exit Select
                Case "CANCELADO_CON_ACEPTACION"
                    ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoConAceptacion
                    ComprobanteInfo.CancelledOnSAT = CfdiInfo.Fecha
                    ComprobanteInfo.isCancelledSAT = True
                    Exit Select
                Case "PLAZO_VENCIDO"
                    ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                    ComprobanteInfo.CancelledOnSAT = CfdiInfo.Fecha
                    ComprobanteInfo.isCancelledSAT = True
                    Exit Select
                Case "EN_PROCESO"
                    ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso
                    ComprobanteInfo.isCancelledSAT = False
                    Exit Select
                ' Several spellings of a rejected request all map to SolicitudRechazada.
                Case "RECHAZO", "RECHAZADO", "RECHAZO_CANCELACION", "RECHAZO_DE_CANCELACION", "SOLICITUD_RECHAZADA"
                    ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.SolicitudRechazada
                    ComprobanteInfo.isCancelledSAT = False
                    Exit Select
            End Select
        Else
            ' With no cancellation status, the general Estatus decides. CANCELADO marks the
            ' invoice cancelled, and VIGENTE resets it to Ninguno with Date.MinValue. Any other
            ' value changes nothing.
            If CfdiInfo.Estatus.ToUpper.Trim = "CANCELADO" Then
                ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                ComprobanteInfo.CancelledOnSAT = CfdiInfo.Fecha
                ComprobanteInfo.isCancelledSAT = True
            ElseIf CfdiInfo.Estatus.ToUpper.Trim = "VIGENTE" Then
                ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno
                ComprobanteInfo.CancelledOnSAT = Date.MinValue
                ComprobanteInfo.isCancelledSAT = False
            End If
        End If

        Return Iscancelable
    End Function

    ''' <summary>
    ''' Cancels the invoice locally, then its linked operation, then, in production, on the SAT. It
    ''' returns 0 for payments in test mode, and in production for payments with no UUID. It throws
    ''' for non-payments in test mode. It returns 1 when an acuse is obtained and -1 when it is
    ''' empty. For other CFDI versions it returns the local update count.
    ''' </summary>
    Public Function CancelaComprobante_OLD(ComprobanteInfo As CLS_ComprobanteInfo, Optional EsPago As Boolean = False) As Integer
        Try
            If ComprobanteInfo IsNot Nothing Then
                m_ComprobanteDAO = New CLS_ComprobanteDAO
                m_ComprobanteDAO.ConnectionString = Me.ConnectionString

                Dim Cancelado As Integer

                Dim generalConfigBal As New CLS_GeneralConfigBAL() With {.ConnectionString = Me.ConnectionString}
                Dim generalConfig = generalConfigBal.LoadGeneralConfiguracion()
                ComprobanteInfo.IsCancelled = True
                ComprobanteInfo.CancelledOn = Now
                ComprobanteInfo.SendToHub = False
                ' When PDFs are stored in the database, PDFFile is cleared here and the stored
                ' attachment is deleted below. Both steps depend on the same SavePDFInDB flag.
                ComprobanteInfo.PDFFile = IIf(generalConfig.SavePDFInDB, "", ComprobanteInfo.PDFFile)
                Cancelado = m_ComprobanteDAO.UpdateStatusCancelado(ComprobanteInfo)
                Dim booksBAL As New CLS_Book()
                Dim ComprobanteBalEx As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL()
                If generalConfig.SavePDFInDB Then
                    ComprobanteBalEx.DeleteFile(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile")
                End If

                ' CanceloDocumento reflects only the local update count and is set before any SAT
                ' step runs.
                If Cancelado > 0 Then
                    CanceloDocumento = True
                Else
                    CanceloDocumento = False
                End If


                Dim OperacionInfo As New CLS_OperacionInfo
                Dim OperacionDAO As New CLS_OperacionDAO
                Dim OperacionDAOEx As New CLS_OperacionDAO
                Dim SerieInfo As New CLS_SerieInfo
                Dim SerieBAL As New CLS_SerieBAL
                BooksBAL = New CLS_Book() With {.ConnectionString = Me.ConnectionString}
                Dim BookName = BooksBAL.GetBookName(ComprobanteInfo.OperationBookId)

                ' Invoices in the received-invoices book always use the fixed "Recibidas" serie
                ' instead of their own folio serie.
                If BookName = "eFact_SRecibidas09" Then
                    SerieInfo = SerieBAL.GetSeriesBySerie("Recibidas")
                Else
                    SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                End If
                ' For payments, the invoice's OperationId and OperationBookId are replaced with
                ' those of the póliza operation when one is found. The operation cancelled below
                ' is then that one, and the caller's ComprobanteInfo is changed too.
                If EsPago Then

                    Dim OpXPoliza As CLS_OperacionInfo
                    ' Under VB string comparison a Nothing UUID also equals "", so it falls to the
                    ' folio-number search.
                    If ComprobanteInfo.UUID = "" Then
                        OpXPoliza = OperacionDAOEx.GetOperacionPolizaCXCByFolioNumber(SerieInfo, ComprobanteInfo.FolioNumber)
                    Else
                        OpXPoliza = OperacionDAOEx.GetOperacionPolizaCXCByUUID(SerieInfo, ComprobanteInfo.UUID)
                    End If

                    If OpXPoliza IsNot Nothing Then

                        ComprobanteInfo.OperationId = OpXPoliza.Id
                        ComprobanteInfo.OperationBookId = OpXPoliza.BookId
                    End If
                End If

                ' The operation is looked up by the invoice's (possibly replaced) book and id and
                ' gets the same CancelledOn timestamp as the invoice.
                OperacionInfo = OperacionDAOEx.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                If OperacionInfo IsNot Nothing Then
                    OperacionInfo.IsCancelled = True
                    OperacionInfo.CancelledOn = ComprobanteInfo.CancelledOn
                    OperacionDAOEx.UpdateStatusCancelado(OperacionInfo)
                End If


                ' In production, a payment without a UUID only has its invoice-control relation
                ' deleted by serie, folio and RFC. It returns 0 without contacting the SAT.
                If generalConfig IsNot Nothing AndAlso generalConfig.CFDIEnProduccion Then
                    If EsPago AndAlso String.IsNullOrEmpty(ComprobanteInfo.UUID) Then
                        Dim rel As New CLS_InvoiceControlBAL
                        rel.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC)
                        Return 0
                    End If

                End If

                ' In test mode the local invoice and operation updates above are already saved.
                ' Payments then return 0, and other invoices get an exception saying cancellation
                ' happens only in the system.
                If (generalConfig IsNot Nothing) AndAlso (Not generalConfig.CFDIEnProduccion) AndAlso EsPago Then
                    Return 0
                End If
                If generalConfig IsNot Nothing AndAlso Not generalConfig.CFDIEnProduccion Then
                    Throw New Exception("El proyecto está configurado en modo Prueba la cancelación solo se realiza en el Sistema.")
                Else
                    ' Only the CFDI, CFDI32 and CFDI33 versions go through SAT cancellation. Other
                    ' versions fall through and return the local update count.
                    If (generalConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI Or generalConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32) Or generalConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        Try
                            ' Received invoices skip CancelaCFDI_OLD and use the literal
                            ' "Recibidas" as the acuse. They therefore always take the success
                            ' branch, and that literal is stored as AcuseCancelado.
                            Dim AcuseCancelado As String = If(BookName = "eFact_SRecibidas09", "Recibidas", CancelaCFDI_OLD(ComprobanteInfo, generalConfig))
                            If Not String.IsNullOrEmpty(AcuseCancelado) Then
                                Cancelado = 1
                                If OperacionInfo IsNot Nothing Then
                                    OperacionInfo.IsCancelledonSAT = True
                                    OperacionInfo.CancelledOnSAT = Now
                                    OperacionDAOEx.UpdateStatusCanceladoOnSATCFDI(OperacionInfo)
                                End If
                                ComprobanteInfo.isCancelledSAT = True
                                ComprobanteInfo.CancelledOnSAT = Now
                                ComprobanteInfo.AcuseCancelado = AcuseCancelado
                                m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)
                                ' The proxy's CancelaCFDI runs only when the invoice-control
                                ' relation was actually deleted, and its Boolean result is not
                                ' used.
                                Dim rel As New CLS_InvoiceControlBAL
                                Dim _isRelDeleted As Boolean = rel.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC)
                                If _isRelDeleted Then
                                    Dim pacProxy As New CLS_FacturakServiceProxy
                                    Dim result As Boolean = pacProxy.CancelaCFDI(ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID)
                                End If

                            Else
                                Cancelado = -1
                            End If
                        Catch ex As Exception
                            Cancelado = -1
                            Throw New Exception(String.Format("No fue posible cancelar el CFDI directamente con el SAT. La factura se marcará como cancelada pero recuerde que tiene que cancelar manualmente esta factura en la página del SAT. {0}.", ex.Message))
                        End Try
                    End If

                End If
                Return Cancelado
            Else
                Throw New Exception("No se encontró la factura que intenta cancelar.")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Follows the same local steps as CancelaComprobante_OLD but has no payment handling, no
    ''' production check and no CancelaCFDI_OLD call. For CFDI, CFDI32 and CFDI33 it marks the
    ''' invoice and operation SAT-cancelled with Now and no acuse, then returns 1. Other versions
    ''' return the local update count.
    ''' </summary>
    Public Function CancelaComprobanteImportado(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            If ComprobanteInfo IsNot Nothing Then
                m_ComprobanteDAO = New CLS_ComprobanteDAO
                m_ComprobanteDAO.ConnectionString = Me.ConnectionString

                Dim Cancelado As Integer


                Dim generalConfigBal As New CLS_GeneralConfigBAL() With {.ConnectionString = Me.ConnectionString}
                Dim generalConfig = generalConfigBal.LoadGeneralConfiguracion()
                ComprobanteInfo.IsCancelled = True
                ComprobanteInfo.CancelledOn = Now
                ComprobanteInfo.SendToHub = False
                ' Clearing PDFFile here pairs with the attachment deletion below, and both use
                ' SavePDFInDB.
                ComprobanteInfo.PDFFile = IIf(generalConfig.SavePDFInDB, "", ComprobanteInfo.PDFFile)

                Cancelado = m_ComprobanteDAO.UpdateStatusCancelado(ComprobanteInfo)
                Dim booksBAL As New CLS_Book()
                Dim ComprobanteBalEx As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL()
                If generalConfig.SavePDFInDB Then
                    ComprobanteBalEx.DeleteFile(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile")
                End If

                ' As in CancelaComprobante_OLD, CanceloDocumento reflects only the local update.
                If Cancelado > 0 Then
                    CanceloDocumento = True
                Else
                    CanceloDocumento = False
                End If


                Dim OperacionInfo As New CLS_OperacionInfo
                Dim OperacionDAO As New CLS_OperacionDAO
                Dim OperacionDAOEx As New CLS_OperacionDAO
                Dim SerieInfo As New CLS_SerieInfo
                Dim SerieBAL As New CLS_SerieBAL

                BooksBAL = New CLS_Book() With {.ConnectionString = Me.ConnectionString}
                Dim BookName = BooksBAL.GetBookName(ComprobanteInfo.OperationBookId)

                ' The received-invoices book resolves to the "Recibidas" serie, and every other
                ' book to the invoice's own serie.
                If BookName = "eFact_SRecibidas09" Then
                    SerieInfo = SerieBAL.GetSeriesBySerie("Recibidas")
                Else
                    SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                End If

                OperacionInfo = OperacionDAOEx.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                If OperacionInfo IsNot Nothing Then
                    OperacionInfo.IsCancelled = True
                    OperacionInfo.CancelledOn = ComprobanteInfo.CancelledOn
                    OperacionDAOEx.UpdateStatusCancelado(OperacionInfo)
                End If


                ' The SAT-cancelled flags are set unconditionally for these versions, with no
                ' reply from any service deciding them.
                If (generalConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI Or generalConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32) Or generalConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                    Try
                        Cancelado = 1
                        If OperacionInfo IsNot Nothing Then
                            OperacionInfo.IsCancelledonSAT = True
                            OperacionInfo.CancelledOnSAT = Now
                            OperacionDAOEx.UpdateStatusCanceladoOnSATCFDI(OperacionInfo)
                        End If
                        ComprobanteInfo.isCancelledSAT = True
                        ComprobanteInfo.CancelledOnSAT = Now
                        m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)
                        Dim rel As New CLS_InvoiceControlBAL
                        ' The relation delete determines whether the proxy cancellation is
                        ' attempted, and the proxy result is ignored.
                        Dim _isRelDeleted As Boolean = rel.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC)
                        If _isRelDeleted Then
                            Dim pacProxy As New CLS_FacturakServiceProxy
                            Dim result As Boolean = pacProxy.CancelaCFDI(ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID)
                        End If

                    Catch ex As Exception
                        Cancelado = -1
                        Throw New Exception(String.Format("No fue posible cancelar el CFDI directamente con el SAT. La factura se marcará como cancelada pero recuerde que tiene que cancelar manualmente esta factura en la página del SAT. {0}.", ex.Message))
                    End Try

                End If
                Return Cancelado
            Else
                Throw New Exception("No se encontró la factura que intenta cancelar.")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Persists whatever status fields the caller has already set on the invoice through
    ''' UpdateStatusComprobante and returns that call's result. It changes no operation. Unlike the
    ''' cancelling methods, it clears PDFFile when SavePDFInDB is set but does not delete the stored
    ''' attachment.
    ''' </summary>
    Public Function SetEstatusDeComprobanteRespectoAZalrevik(ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        Try
            If ComprobanteInfo IsNot Nothing Then
                m_ComprobanteDAO = New CLS_ComprobanteDAO
                m_ComprobanteDAO.ConnectionString = Me.ConnectionString
                Dim generalConfigBal As New CLS_GeneralConfigBAL() With {.ConnectionString = Me.ConnectionString}
                Dim generalConfig = generalConfigBal.LoadGeneralConfiguracion()
                ComprobanteInfo.PDFFile = IIf(generalConfig.SavePDFInDB, "", ComprobanteInfo.PDFFile)

                Return m_ComprobanteDAO.UpdateStatusComprobante(ComprobanteInfo)
            Else
                Throw New Exception("No se encontró la factura que intenta cancelar.")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Saves the invoice's status, then aligns the linked operation with the invoice's
    ''' isCancelledSAT flag, which SetComprobanteEstatusCancelacion sets from a status reply.
    ''' Returns the invoice update result, not the operation's.
    ''' </summary>
    Public Function SetComprobanteEmitidoVigente(ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        Try
            If ComprobanteInfo IsNot Nothing Then
                m_ComprobanteDAO = New CLS_ComprobanteDAO
                m_ComprobanteDAO.ConnectionString = Me.ConnectionString
                Dim Cancelado As Integer
                Dim generalConfigBal As New CLS_GeneralConfigBAL() With {.ConnectionString = Me.ConnectionString}
                Dim generalConfig = generalConfigBal.LoadGeneralConfiguracion()
                ComprobanteInfo.PDFFile = IIf(generalConfig.SavePDFInDB, "", ComprobanteInfo.PDFFile)

                Cancelado = m_ComprobanteDAO.UpdateStatusComprobante(ComprobanteInfo)

                Dim OperacionInfo As New CLS_OperacionInfo
                Dim OperacionDAO As New CLS_OperacionDAO
                Dim OperacionDAOEx As New CLS_OperacionDAO
                Dim SerieInfo As New CLS_SerieInfo
                Dim SerieBAL As New CLS_SerieBAL

                Dim BooksBAL As New CLS_Book() With {.ConnectionString = Me.ConnectionString}
                Dim BookName = BooksBAL.GetBookName(ComprobanteInfo.OperationBookId)

                If BookName = "eFact_SRecibidas09" Then
                    SerieInfo = SerieBAL.GetSeriesBySerie("Recibidas")
                Else
                    SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                End If
                OperacionInfo = OperacionDAOEx.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                If OperacionInfo IsNot Nothing Then
                    ' A SAT-cancelled invoice marks the operation cancelled both locally and on
                    ' the SAT, stamping the SAT date with Now. Otherwise only IsCancelledonSAT is
                    ' cleared, and IsCancelled keeps its loaded value.
                    If ComprobanteInfo.isCancelledSAT Then
                        OperacionInfo.IsCancelled = True
                        OperacionInfo.CancelledOn = ComprobanteInfo.CancelledOn
                        OperacionInfo.IsCancelledonSAT = True
                        OperacionInfo.CancelledOnSAT = Now
                    Else
                        OperacionInfo.IsCancelledonSAT = False
                    End If

                    ' Both branches persist through the same SAT-status update, so the operation
                    ' is written whenever it is found.
                    OperacionDAOEx.UpdateStatusCanceladoOnSATCFDI(OperacionInfo)
                End If

                Return Cancelado
            Else
                Throw New Exception("No se encontró la factura que intenta cancelar.")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
End Namespace
