' Handles follow-up work on CFD invoices: it re-checks stored received invoices against the SAT
' status service, renders or copies an invoice PDF to disk, emails administrators a spreadsheet of
' pending invoices for each configured project, and applies post-validation rules to an incoming
' invoice row. The last part runs in ValInternaNH and TeldaFen, which follow the same order. First
' a readability check on the PDF next to the XML, then the supplier's MM rule when the row passed
' fiscal validation, then a Finally block that classifies the row and rewrites its ResultMessage
' for the supplier. Both call DeleteFtpFiles on rejection and record rule outcomes through
' ValInterna. The switches they read come from CLS_TorlaTia_Info.LoadConfig(), which is loaded
' again on every IsEnabled* call, so a single row can read the configuration several times.
Imports LORVAVEX.PROCNASA.CFD
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports System.IO
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Math
Imports System.Web.UI.WebControls
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes.ValroNor
Imports CFDlibSerializer.v1._0._0._2
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports System.ServiceModel
Imports LORVAVEX.OCRREADER.IMAGES
Imports LORVAVEX.PDFREADER
Imports System.Windows.Forms

Namespace BusinessLayer.Interfaces

    Partial Public Class CLS_ImportCFDBAL

        ''' <summary>
        ''' Re-checks each received invoice whose id appears in the comma-separated list against the
        ''' SAT status service and saves the outcome. Returns True only when the list is non-empty
        ''' and every id is processed without an exception. The first exception stops the loop and
        ''' returns False, and invoices already saved keep their updated state.
        ''' </summary>
        Public Function ValidarContraElSATSinMsj(IdComprobantesRecibidos As String) As Boolean
            Dim RetVal As Boolean
            ' intDescanceladosChecar counts invoices SAT reports as CANCELADO, intcanceladosChecar
            ' counts invoices already flagged as cancelled in the system before this check, and
            ' intNoEncontrados counts invoices that got any other reply.
            Dim intDescanceladosChecar As Integer = 0
            Dim intcanceladosChecar As Integer = 0
            Dim intNoEncontrados As Integer = 0
            Dim MiDoserror As Boolean = False
            Dim encontrado As Boolean = False
            Try
                If Not String.IsNullOrEmpty(IdComprobantesRecibidos) Then

                    Dim strtextpart As String() = IdComprobantesRecibidos.Split(",")

                    For i As Integer = 0 To strtextpart.Length - 1 Step 1
                        ' Pumps the Windows Forms message queue between the slow per-invoice calls
                        ' so the UI stays responsive. Because of this, other UI events can run in
                        ' the middle of the loop.
                        Application.DoEvents()
                        ' CInt throws on an empty or non-numeric piece, for example the empty
                        ' middle entry of "12,,13", and that exception aborts the whole batch
                        ' through the outer Catch.
                        Dim IdComprobante As Integer = CInt(strtextpart(i))

                        Dim baseEntityId As Integer

                        Dim ComprobanteBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                        Dim ComprobanteBookId As Integer = ComprobanteBook.GetId("eFact_ReceivedCFD")
                        Dim comprobanteBAL As New CLS_ComprobanteBAL
                        Dim comprobanteInfo As New CLS_ComprobanteInfo

                        baseEntityId = IdComprobante
                        comprobanteInfo.Id = baseEntityId
                        comprobanteInfo.ComprobanteBookId = ComprobanteBookId

                        ' The object built just above is replaced by the stored record. A Nothing
                        ' result or an Id of 0 or less skips the invoice without counting it in
                        ' any total.
                        comprobanteInfo = comprobanteBAL.GetComprobanteRecibido(IdComprobante)

                        Dim EstatusActual As Boolean

                        If Not comprobanteInfo Is Nothing Then

                            If comprobanteInfo.Id > 0 Then

                                EstatusActual = comprobanteInfo.IsCancelled

                                ' This counter is read before the SAT call, so it reflects the
                                ' cancellation flag as it was stored before this run.
                                If comprobanteInfo.IsCancelled = True Then intcanceladosChecar += 1

                                Dim Valido = True
                                Dim SatValido = 1

                                ' Looks for the lowercase total attribute first and then for the
                                ' capitalised one. IIf evaluates both branches, so the lowercase
                                ' search always runs twice. If neither attribute exists, the
                                ' position is -1 and the read below starts at offset 7.
                                Dim intTotalPos As Integer = IIf(comprobanteInfo.CFDXML.IndexOf(" total=""") <> -1, comprobanteInfo.CFDXML.IndexOf(" total="""), comprobanteInfo.CFDXML.IndexOf(" Total="""))
                                ' Offset 8 skips the eight characters of the matched text: a
                                ' space, the word total, the equals sign and the opening quote. A
                                ' fixed 50-character window is taken, so Substring throws when
                                ' fewer than 58 characters remain from the match position, which
                                ' ends the batch.
                                Dim intTotalPos50 As String = comprobanteInfo.CFDXML.Substring(intTotalPos + 8, 50)
                                ' The value runs up to the first closing quote. For example, `
                                ' total="1160.00" moneda=...` yields "1160.00", which CDec turns
                                ' into 1160.00. If no quote falls inside the 50-character window,
                                ' IndexOf returns -1 and Substring(0, -1) throws.
                                Dim strTotal = intTotalPos50.Substring(0, intTotalPos50.IndexOf(""""))
                                Dim didTotal As Decimal = CDec(strTotal)

                                ' The status query is keyed by issuer RFC, receiver RFC, total and
                                ' UUID. The reply is compared below as an exact, case-sensitive
                                ' string.
                                Dim SAT As String = comprobanteBAL.EstatusAnteSAT(comprobanteInfo.EmisorRFC.ToString(), comprobanteInfo.ReceptorRfc.ToString(), didTotal, comprobanteInfo.UUID)

                                ' Any other reply, including an empty one, is set as "NO
                                ' ENCONTRADO" and SatValido = 0, so the invoice is counted as not
                                ' found and left unsaved.
                                If SAT = "VIGENTE" Or SAT = "CANCELADO" Then
                                    If SAT = "VIGENTE" Then
                                        Valido = True
                                    End If
                                    If SAT = "CANCELADO" Then
                                        Valido = False
                                    End If
                                    comprobanteInfo.EstatusSAT = SAT
                                Else
                                    comprobanteInfo.EstatusSAT = "NO ENCONTRADO"
                                    SatValido = 0
                                End If

                                ' SatValido is an Integer used as a condition: 1 (a VIGENTE or
                                ' CANCELADO reply) is True, and 0 is False.
                                If SatValido Then

                                    If Not Valido Then

                                        intDescanceladosChecar += 1
                                        ' The cancellation dates are stamped only on the first
                                        ' transition to cancelled, so re-running the check on an
                                        ' already cancelled invoice keeps its original dates.
                                        If comprobanteInfo.isCancelledSAT = False Then
                                            comprobanteInfo.CancelledOnSAT = Date.Now
                                        End If

                                        If comprobanteInfo.IsCancelled = False Then
                                            comprobanteInfo.CancelledOn = Date.Now
                                        End If
                                        comprobanteInfo.IsCancelled = True
                                        comprobanteInfo.isCancelledSAT = True

                                    Else

                                        ' Only the flags are reset for a VIGENTE reply.
                                        ' CancelledOn and CancelledOnSAT keep whatever dates they
                                        ' already held.
                                        comprobanteInfo.IsCancelled = False
                                        comprobanteInfo.isCancelledSAT = False

                                    End If

                                    ' Follow-up work happens only when the save reports a positive
                                    ' count. The invoice is then re-read by UUID from the
                                    ' eFact_ReceivedCFD book, so
                                    ' SetEstatusDeComprobanteRespectoAZalrevik sees the stored
                                    ' state rather than the in-memory copy. A zero result skips
                                    ' both steps without counting a failure.
                                    If comprobanteBAL.SetComprobanteVigente(comprobanteInfo) > 0 Then

                                        comprobanteInfo = comprobanteBAL.GetComprobante(comprobanteInfo.UUID, "eFact_ReceivedCFD")
                                        MiDoserror = comprobanteInfo.IsCancelled
                                        comprobanteBAL.SetEstatusDeComprobanteRespectoAZalrevik(comprobanteInfo)

                                    End If

                                Else

                                    ' Invoices with an unrecognised reply are neither saved nor
                                    ' marked. Their stored status stays as it was.
                                    intNoEncontrados += 1

                                End If

                            End If

                        End If

                    Next

                    Dim mensajefinal As String = "El proceso de validación ha finalizado, " + "se encontraron: " + vbNewLine + intDescanceladosChecar.ToString + " comprobantes cancelados en SAT." + vbNewLine + intcanceladosChecar.ToString() + " comprobantes cancelados en el Sistema." + vbNewLine + intNoEncontrados.ToString() + " comprobantes NO encontrados en el SAT." + vbNewLine + "Los comprobantes han sido actualizados en base a la información del SAT, de la siguiente manera: " + vbNewLine + intDescanceladosChecar.ToString() + " comprobantes cancelados en SAT." + vbNewLine + intDescanceladosChecar.ToString() + " comprobantes cancelados en el Sistema." + vbNewLine
                    RetVal = True

                End If

            Catch ex As Exception
            End Try
            Return RetVal

        End Function

        ''' <summary>
        ''' Writes the invoice's printable PDF to the file path given in directorio, which is used
        ''' both as the target of a stored attachment and as the export target. A CBB-version
        ''' invoice returns True without writing anything. A received invoice with a stored PDF
        ''' attachment is copied as is. Otherwise the PDF is rendered through Crystal Reports. Any
        ''' exception is swallowed and gives False, and Finally closes and disposes the report on
        ''' every path, including the early Return.
        ''' </summary>
        Public Function GenericPDF(ByVal m_ComprobanteInfo As CLS_ComprobanteInfo, ByVal CfdDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal directorio As String) As Boolean
            Dim RetVal As Boolean
            Dim oReport As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
            Try
                If Not m_ComprobanteInfo Is Nothing Then

                    oReport = New CrystalDecisions.CrystalReports.Engine.ReportDocument()
                    Dim fiOpt As CrystalDecisions.Shared.DiskFileDestinationOptions
                    Dim SerieInfo As CLS_SerieInfo
                    Dim ComprobanteBAL As New CLS_ComprobanteBAL()

                    ' The CBB branch is skipped entirely, yet RetVal is still set to True further
                    ' down.
                    If m_ComprobanteInfo.Version <> "CBB" Then

                        Dim SerieBAL As New CLS_SerieBAL()
                        SerieInfo = New CLS_SerieInfo
                        ' Emitted invoices look up their own FolioSeries. Received invoices all
                        ' share the series named "Recibidas".
                        If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas Then
                            SerieInfo = SerieBAL.GetSeriesBySerie(m_ComprobanteInfo.FolioSeries)
                        Else
                            SerieInfo = SerieBAL.GetSeriesBySerie("Recibidas")
                        End If

                        Dim printRule As CLS_PrintTemplateInfo

                        If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas Then

                            Dim FileFieldAttachmentBal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
                            ' The attachment is addressed by the operation's book id, the literal
                            ' "E", the operation id and the field name "PDFFile". The same four
                            ' values are passed to GetFileData below.
                            Dim strFileName As String = FileFieldAttachmentBal.GetFileName(m_ComprobanteInfo.OperationBookId, "E", m_ComprobanteInfo.OperationId, "PDFFile")

                            If Not String.IsNullOrEmpty(strFileName) Then
                                'Cargamos el arreglo de bytes del archivo que se encuentra almacenado en la base de datos
                                Dim buffer As Byte() = FileFieldAttachmentBal.GetFileData(m_ComprobanteInfo.OperationBookId, "E", m_ComprobanteInfo.OperationId, "PDFFile")
                                If Not buffer Is Nothing Then
                                    'Si se cargó correctamente lo escribimos en la carpeta de salida
                                    CLS_FileAccess.WriteFile(directorio, buffer)
                                    RetVal = True
                                End If
                                ' When an attachment name exists, this path always returns here:
                                ' True if the bytes loaded, and False with no fallback to
                                ' rendering if they did not. The Return still runs the Finally
                                ' block.
                                Return RetVal
                            End If
                        End If

                        'Obtenemos el data source para el reporte de impresión
                        Dim ds As DataSet = ComprobanteBAL.GetReportDataSource(m_ComprobanteInfo, SerieInfo)

                        'leemos y cargamos el objeto de impresión
                        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then

                            'Obtenemos el archivo rpt
                            Dim strRptFileName As String = ""

                            ' A print rule selects a published template. Without a rule, the
                            ' invoice's default report file is used. Both results are joined to
                            ' TempDirectory by plain concatenation, so that value must end with a
                            ' path separator.
                            printRule = ComprobanteBAL.GetComprobantePrintRule(m_ComprobanteInfo, SerieInfo, ds)

                            If Not printRule Is Nothing Then
                                Dim TemplateBal As New CLS_PrintTemplateBAL
                                strRptFileName = gSystemConfig.TempDirectory & TemplateBal.LookForRPTPublished(printRule)
                            Else
                                strRptFileName = gSystemConfig.TempDirectory & ComprobanteBAL.LookForRPTPublished(m_ComprobanteInfo)
                            End If

                            'Verificamos si existen algunos valores nulos (Series y Folio), si es la misma empresa y no es importación
                            If ComprobanteBAL.FaltanValoresEnComprobante(m_ComprobanteInfo) AndAlso CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas Then
                                ' Emitted invoices missing series or folio values are saved before
                                ' the report loads, so the printed copy and the stored record
                                ' match.
                                ComprobanteBAL.Save(m_ComprobanteInfo, DateTime.MinValue)
                            End If

                            'Cargamos el archivo rpt
                            oReport.Load(strRptFileName)

                            'Cargamos los datos del dataset en el reporte
                            oReport.SetDataSource(ds)

                            'cargamos las imagenes del CBB y la cadena para el codigo
                            Dim CBBBal As New CLS_ComprobanteBAL
                            ' The QR-code parameters are applied after SetDataSource, once the
                            ' report has its data bound.
                            CBBBal.LoadQRCodeParameters(oReport, m_ComprobanteInfo)

                            'Creamos las propiedades de Exportación
                            fiOpt = New CrystalDecisions.Shared.DiskFileDestinationOptions()
                            fiOpt.DiskFileName = directorio

                            oReport.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                            ' ExportFormatType is assigned twice. The later PortableDocFormat
                            ' value is the one Export uses, with the PdfRtfWordFormatOptions
                            ' object as its format options.
                            oReport.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows
                            oReport.ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions()
                            oReport.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                            oReport.ExportOptions.DestinationOptions = fiOpt
                            oReport.Export()

                            fiOpt = Nothing

                            Dim qrCodeBal = New CLS_QRCodeBAL With {
                                .ConnectionString = CONFIG.SystemConnectionString
                            }

                        End If
                    End If

                    ' This is also reached when the report data set comes back empty, so True here
                    ' does not guarantee that a file was written.
                    RetVal = True
                End If
            Catch ex As Exception

            Finally
                If oReport IsNot Nothing Then
                    oReport.Close()
                    oReport.Dispose()
                End If
            End Try
            Return RetVal
        End Function

        ''' <summary>
        ''' Passing Nothing makes the worker process every project in the multi-company
        ''' configuration instead of a single group.
        ''' </summary>
        Public Function SendPendingCFDByMail() As Boolean
            Return SendPendingCFDByMail(Nothing)
        End Function

        ''' <summary>
        ''' Envia por correo electrónico a los administradores la relación de CFDs pendientes de cada proyecto
        ''' </summary>
        ''' <returns>Boolean</returns>
        Public Function SendPendingCFDByMail(MultiCompanyGroup As String) As Boolean

            ' Result becomes True only after a mail is actually sent. When no project has pending
            ' invoices, no mail goes out and the method returns False.
            Dim Result As Boolean

            Try
                'Validamos si existe la configuración de estuder
                Dim estuderConfig = New CLS_ClientConfiguration().GetConfig()
                If estuderConfig Is Nothing Then
                    Throw New Exception("No se ha podido cargar la configuración del sistema (F5).")
                ElseIf String.IsNullOrWhiteSpace(estuderConfig.SmtpServer) OrElse
                       String.IsNullOrWhiteSpace(estuderConfig.SmtpLogin) OrElse
                       String.IsNullOrWhiteSpace(estuderConfig.SmtpPass) OrElse
                       String.IsNullOrWhiteSpace(estuderConfig.SmtpPort) Then
                    Throw New Exception("No se encuentra configurado un correo de salida (F5).")
                ElseIf String.IsNullOrWhiteSpace(estuderConfig.AdministratorEmail) Then
                    Throw New Exception("No se encuentra configurado un correo de usuario administrador (F5).")
                End If

                ' Addresses are split on ";" and empty pieces are dropped, so a trailing or
                ' doubled separator adds no candidate. Pieces are not trimmed before validation,
                ' and only those that IsValidEmailAddress accepts receive the mail.
                Dim arrMailAdmin = estuderConfig.AdministratorEmail.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                Dim mailAdmins As New List(Of String)
                If Not arrMailAdmin Is Nothing AndAlso arrMailAdmin.Length > 0 Then
                    For Each m In arrMailAdmin
                        If CLS_Email.IsValidEmailAddress(m) Then mailAdmins.Add(m)
                    Next
                End If
                If mailAdmins.Count <= 0 Then
                    Throw New Exception("No se encuentra configurado un correo de usuario administrador válido (F5).")
                End If

                'Validamos si existe la configuración multi-empresa de la app.
                Dim configInfo = CLS_MultiCompanyConfigInfo.LoadConfig()
                ' A missing configuration or project list is replaced by an empty one, so the
                ' group lookups below never meet Nothing.
                If configInfo Is Nothing Then configInfo = New CLS_MultiCompanyConfigInfo
                If configInfo.ProjectsConfigList Is Nothing Then configInfo.ProjectsConfigList = New List(Of CLS_MultiCompanyConfigInfo.ProjectConfigInfo)


                'Obtenemos la lista de proyectos a trabajar
                Dim arrProjects As List(Of CLS_MultiCompanyConfigInfo.ProjectConfigInfo)
                If Not String.IsNullOrWhiteSpace(MultiCompanyGroup) Then
                    arrProjects = configInfo.GetProyectsConfigList(MultiCompanyGroup)
                Else
                    arrProjects = configInfo.GetProyectsConfigList()
                End If
                Dim isMultiCompaniesEnabled As Boolean = True
                ' When no project is configured, the current company becomes the only project,
                ' identified by its RFC and by CONFIG.ProjectCode. CInt throws if that code is not
                ' numeric. Clearing isMultiCompaniesEnabled makes the loop use this instance's own
                ' ConnectionString instead of a per-project one.
                If arrProjects Is Nothing OrElse arrProjects.Count <= 0 Then
                    Dim currentCompany = New CLS_CompaniaBAL().GetCompaniaInfo()
                    If currentCompany Is Nothing Then
                        Throw New Exception("No se encuentra configurado los datos de la compañia.")
                    End If
                    If arrProjects Is Nothing Then arrProjects = New List(Of CLS_MultiCompanyConfigInfo.ProjectConfigInfo)
                    arrProjects.Add(
                        New CLS_MultiCompanyConfigInfo.ProjectConfigInfo With {
                            .RFC = currentCompany.Rfc,
                            .ProjectId = CInt(CONFIG.ProjectCode)
                        }
                    )
                    isMultiCompaniesEnabled = False
                End If

                '1.- Consultar los comprobantes sin autorización dentro del periodo.
                Dim dsAllCFDs As New DataSet
                If Not arrProjects Is Nothing AndAlso arrProjects.Count > 0 Then
                    For Each p In arrProjects
                        ' Each project runs in its own Try, so a missing connection string or a
                        ' query failure is logged under that project's RFC and the loop moves on
                        ' to the next project.
                        Try
                            Dim projectDBConnectionString As String
                            If isMultiCompaniesEnabled Then
                                projectDBConnectionString = MOD_Funciones.GetProjectConnectionString(p.ProjectId)
                            Else
                                projectDBConnectionString = Me.ConnectionString
                            End If
                            If String.IsNullOrWhiteSpace(projectDBConnectionString) Then
                                Throw New Exception($"No se encontró la cadena de conexión del proyecto: {p.ProjectId}")
                            End If

                            'Obtenemos los comprobantes pendientes de dicho proyecto
                            Dim cfdBAL = New CLS_ReceivedComprobanteBAL With {.ConnectionString = projectDBConnectionString}
                            Using dtCFDPend As DataTable = cfdBAL.GetPendingCFD()
                                If Not dtCFDPend Is Nothing AndAlso dtCFDPend.Rows.Count > 0 Then
                                    ' Each table is named after the project's RFC, and a DataSet
                                    ' requires unique table names. A second project with the same
                                    ' RFC therefore throws DuplicateNameException on Add, and that
                                    ' project is logged and skipped.
                                    dtCFDPend.TableName = p.RFC
                                    dsAllCFDs.Tables.Add(dtCFDPend)
                                End If
                            End Using
                        Catch ex As Exception
                            CLS_EventLog.AppendToLogFile($"ValidaNET.SendPendingCFDByMail({p.RFC}): {ex.Message}")
                        End Try
                    Next
                End If

                '2.- Enviar correo a los administradores del sistema con la info de los pendientes.
                Dim tmpFile As String = Nothing
                Try
                    If Not dsAllCFDs Is Nothing AndAlso dsAllCFDs.Tables.Count > 0 Then
                        ' The spreadsheet goes to an eFactTMP folder under the current working
                        ' directory, created if needed. The file name carries a timestamp down to
                        ' milliseconds so that concurrent runs do not collide.
                        tmpFile = Path.Combine(System.Environment.CurrentDirectory, "eFactTMP")
                        If Not Directory.Exists(tmpFile) Then Directory.CreateDirectory(tmpFile)
                        tmpFile = Path.Combine(tmpFile, $"CFDPENDIENTES_{Now.ToString("yyyyMMddHHmmssfff")}.xls")
                        ' The writer receives the folder and the bare name separately. The
                        ' exact-path existence check further down decides whether the file is
                        ' attached.
                        CLS_Excel.Save2ExcelFile(dsAllCFDs, Path.GetDirectoryName(tmpFile), Path.GetFileNameWithoutExtension(tmpFile))
                    End If
                Catch ex As Exception
                    CLS_EventLog.AppendToLogFile($"ValidaNET.SendPendingCFDByMail: Error al obtener los comprobantes pendientes: {ex.Message}")
                Finally
                    ' The data set is disposed whether or not the spreadsheet was written. If the
                    ' writer failed after tmpFile was assigned, the mail is still sent, just
                    ' without the attachment.
                    If Not dsAllCFDs Is Nothing Then dsAllCFDs.Dispose() : dsAllCFDs = Nothing
                End Try

                Try
                    ' tmpFile is set only when at least one project returned pending rows, so this
                    ' is what gates sending the mail.
                    If Not tmpFile Is Nothing Then
                        Dim estuderBody = $"Estimado(a) administrador(a),{vbNewLine}"
                        estuderBody &= $"Se le notifica que tiene facturas pendientes dentro del proceso de validación.{vbNewLine}"

                        Dim attachmnts As List(Of String) = Nothing
                        ' The file is attached, and the sentence about it added to the body, only
                        ' if a file exists at the exact expected path.
                        If Path.HasExtension(tmpFile) AndAlso File.Exists(tmpFile) Then
                            attachmnts = New List(Of String)
                            attachmnts.Add(tmpFile)
                            estuderBody &= "Así mismo se le adjunta un archivo de Excel con la información necesaria para que tome acción sobre esto."
                        End If

                        'Enviamos correo con listado de proyectos y los CFD pendientes
                        With estuderConfig
                            ' SmtpLogin is passed twice, serving both as the login and as the
                            ' sender address. SmtpSSL selects the secure connection mode.
                            CLS_Email.SendEmailMessage(
                                .SmtpServer,
                                .SmtpPort,
                                .SmtpLogin,
                                .SmtpPass,
                                .SmtpLogin,
                                $"ValidaNET - Recepción de Facturas.",
                                mailAdmins,
                                $"Facturas pendientes",
                                estuderBody,
                                False,
                                False,
                                attachmnts,
                                .SmtpSSL
                            )
                        End With

                        Result = True

                    End If
                Catch ex As Exception
                    ' The message is wrapped again by the outer Catch, so the caller sees
                    ' "SendPendingCFDByMail: Error en el envío de correo: ..." followed by the
                    ' original text.
                    Throw New Exception($"Error en el envío de correo: {ex.Message}")
                Finally
                    Try
                        ' The temporary spreadsheet is removed after both success and failure.
                        ' File.Exists returns False for a Nothing path, and any error during the
                        ' delete is ignored.
                        If File.Exists(tmpFile) Then File.Delete(tmpFile)
                    Catch
                    End Try
                End Try
            Catch ex As Exception
                Throw New Exception($"SendPendingCFDByMail: {ex.Message}")
            End Try

            Return Result

        End Function

        ''' <summary>
        ''' Reads the EnableValInterna switch, the same flag that IsEnabledValInternaNH reads. A
        ''' missing configuration or a load exception yields False.
        ''' </summary>
        Public Function IsEnabledTeldaFen() As Boolean
            Try
                Dim config = CLS_TorlaTia_Info.LoadConfig()
                If Not config Is Nothing Then
                    Return config.EnableValInterna
                End If
            Catch
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Same lookup as IsEnabledTeldaFen. The only difference is that the configuration is held
        ''' in an explicitly typed variable.
        ''' </summary>
        Public Function IsEnabledValInternaNH() As Boolean
            Try
                Dim pCfg As CLS_TorlaTia_Info.GeneralConfig = CLS_TorlaTia_Info.LoadConfig()

                If pCfg IsNot Nothing Then
                    Return pCfg.EnableValInterna
                End If
            Catch
                'Se usa el valor por defecto que es False
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Checks an incoming invoice row after fiscal validation and rewrites its ResultMessage as
        ''' the reply to the supplier. The return value is never assigned, so it is always False,
        ''' and the outcome is visible only in the row's ResultMessage and in the ValInterna
        ''' records. Exceptions whose message lacks "FILES_ERROR" are rethrown with a
        ''' "ValInternaNH:" prefix after the Finally block has already updated the row.
        ''' </summary>
        Public Function ValInternaNH(ByRef CfdRow As DataRow) As Boolean
            Dim ValidaNHEnabled As Boolean = False
            ' These are local switches. As set here, the MM rule is evaluated and the FI rule is
            ' not.
            Dim EnabledMM As Boolean = True
            Dim EnabledFI As Boolean = False

            Dim HasClientRuleMM As Boolean = False
            Dim HasClientRuleFI As Boolean = False
            Dim IsValidMM As Boolean = True
            Dim IsValidFI As Boolean = True
            Dim FilesError As Boolean = False
            ' PDFExists starts True, so PDF_NOT_EXISTS can be reported only when the FTP check
            ' below actually ran and found no PDF.
            Dim PDFExists As Boolean = True
            Try
                If IsEnabledAdjustSupplierResponse() Then
                    ' The early PDF check runs only when supplier-response adjustment is enabled
                    ' and ActivarFTP is on. The PDF is expected in the same folder as the XML.
                    Dim pdfDir As String = System.IO.Path.GetDirectoryName(CfdRow.Item("CfdFileName").ToString)

                    If ActivarFTP AndAlso Not String.IsNullOrWhiteSpace(pdfDir) Then
                        Dim xmlName As String = IO.Path.GetFileNameWithoutExtension(CfdRow.Item("CfdFileName"))
                        ' Example: a CfdFileName of C:\In\A1.xml gives C:\In\A1.pdf. The expected
                        ' PDF name is derived from the XML name, never taken from a separate
                        ' field.
                        Dim pdfPath As String = String.Format("{0}.pdf", IO.Path.Combine(pdfDir, xmlName))

                        PDFExists = IO.File.Exists(pdfPath)

                        If PDFExists Then
                            Try
                                Try
                                    ' The extracted text is discarded; this call only proves the
                                    ' file can be read. The second reader is tried if the first
                                    ' throws, and FilesError is set only when both fail.
                                    LORVAVEX.PDFREADER.PdfReader.GetPdfText(pdfPath)
                                Catch
                                    CLS_PdfReader.GetPdfText(pdfPath)
                                End Try
                            Catch ex As Exception
                                FilesError = True
                            End Try

                            ' Exit Function inside the Try still runs Finally, which sets the
                            ' FILES_ERROR or PDF_NOT_EXISTS reply and deletes the FTP copies.
                            If FilesError Then Exit Function
                        Else
                            PDFExists = False
                            Exit Function
                        End If
                    End If
                End If

                If EnabledMM = True OrElse EnabledFI = True Then
                    ValidaNHEnabled = IsEnabledValInternaNH()
                End If

                ' Rules apply only to rows already marked valid. CBool throws on a DBNull or
                ' non-boolean value, and that exception is rethrown with the method's prefix.
                If CBool(CfdRow.Item("IsValid")) Then
                    If ValidaNHEnabled AndAlso (EnabledMM = True OrElse EnabledFI = True) Then
                        Dim xLoadedCfd = LoadComprobante2(CfdRow.Item("CFDXMLString"), CfdRow.Item("Version"))
                        ' Only document types 0 and 1 are checked against supplier rules. Other
                        ' types, or XML that fails to load, pass through without any rule result.
                        If xLoadedCfd IsNot Nothing AndAlso (xLoadedCfd.tipoDeComprobante = 0 OrElse xLoadedCfd.tipoDeComprobante = 1) Then
                            Dim xpath As String = IO.Path.GetDirectoryName(CfdRow.Item("CfdFileName"))
                            Dim xfilename As String = IO.Path.GetFileNameWithoutExtension(CfdRow.Item("CfdFileName"))
                            Dim xpdfpath As String = String.Format("{0}.pdf", IO.Path.Combine(xpath, xfilename))

                            ' The PDF path is computed again here. If the file is missing at this
                            ' point, the rules are skipped silently and no PDF_NOT_EXISTS code is
                            ' produced.
                            If IO.File.Exists(xpdfpath) Then
                                Dim boProveedorBal As New CLS_SupplierBAL
                                Dim gpFiltro As New CLS_SupplierInfo With {
                                    .RFC = CfdRow("EmisorRFC").ToString
                                }

                                ' The first supplier matching the issuer RFC supplies the rule
                                ' list. An unregistered supplier raises an exception that escapes
                                ' the method after Finally runs.
                                Dim varProveedor As List(Of CLS_SupplierInfo) = boProveedorBal.FindBy(gpFiltro)

                                If varProveedor IsNot Nothing AndAlso varProveedor.Count > 0 Then
                                    gpFiltro = varProveedor(0)
                                Else
                                    Throw New Exception(String.Format("Proveedor <{0}> No registrado en el sistema de validación. No es posible validar las reglas de negocio.", gpFiltro.RFC))
                                End If

                                If EnabledMM = True Then
                                    ' The rule applies when the supplier's ValInterna text
                                    ' contains "MM" anywhere. It passes when at least one account
                                    ' number is found in the PDF, and the outcome is recorded
                                    ' against the row's NUM_DOC.
                                    If gpFiltro.ValInterna.Contains("MM") Then
                                        IsValidMM = PdfGetAccountNumbers(xpdfpath).Count > 0
                                        HasClientRuleMM = True
                                        ValInterna(If(IsValidMM, "MM_VALIDO", "MM_NO_VALIDO"), CfdRow.Item("NUM_DOC"))

                                    End If
                                End If

                                If EnabledFI = True Then
                                    If gpFiltro.ValInterna.Contains("FI") Then

                                        Dim CompaniaBal As New CLS_CompaniaBAL
                                        Dim CompaniaInfo As CLS_CompaniaInfo = CompaniaBal.GetCompaniaInfo()
                                        If CompaniaInfo IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(CompaniaInfo.RazonSocial) Then
                                            IsValidFI = PdfContainRazonSocial(xpdfpath, CfdRow.Item(CompaniaInfo.RazonSocial.Trim).ToString)
                                            HasClientRuleFI = True
                                            ValInterna(If(IsValidFI, "FI_VALIDO", "FI_NO_VALIDO"), CfdRow.Item("NUM_DOC"))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                ' A "FILES_ERROR" message is absorbed and treated like an unreadable PDF. Any
                ' other exception leaves the method with the "ValInternaNH:" prefix once Finally
                ' has finished.
                FilesError = ex.Message.Contains("FILES_ERROR")

                If Not FilesError Then
                    Throw New Exception(String.Format("ValInternaNH: {0}", ex.Message))
                End If
            Finally
                ' The reason code is settled by successive assignments in which the later one
                ' wins. PDF_NOT_EXISTS overrides FILES_ERROR, and the fiscal classification runs
                ' only when neither file problem occurred.
                Dim ReasonCod As String = String.Empty
                If FilesError Then
                    ReasonCod = "FILES_ERROR"
                End If

                If Not PDFExists Then
                    ReasonCod = "PDF_NOT_EXISTS"
                End If

                If FilesError OrElse Not PDFExists Then
                    ' Rejected uploads are removed from the FTP\<RFC> folder next to the XML, so
                    ' the supplier can send them again.
                    Me.DeleteFtpFiles(CfdRow.Item("CfdFileName"), CfdRow.Item("EmisorRFC"))
                End If

                ' The fiscal classification needs an existing ResultMessage. With an empty message
                ' and no file problem, the code stays empty and the reply is left unchanged.
                If (Not String.IsNullOrWhiteSpace(CfdRow.Item("ResultMessage").ToString()) AndAlso Not FilesError AndAlso PDFExists) Then
                    Dim SATMessage As String = CfdRow.Item("ResultMessage").ToString().Trim

                    If Not String.IsNullOrWhiteSpace(CfdRow.Item("IsValid").ToString()) AndAlso CBool(CfdRow.Item("IsValid")) = True Then
                        If SATMessage.Contains("CANCELADO EN SAT") Then
                            ReasonCod = "CANCELADO"
                        End If

                        ' The SHA check runs after the cancellation check, so it wins. For
                        ' example, "CANCELADO EN SAT ... SHA256" ends as VALIDO. A valid row whose
                        ' message contains neither text keeps an empty code.
                        Dim pattern As Regex = New Regex("SHA\d+")

                        If pattern.IsMatch(SATMessage.Trim) Then
                            ReasonCod = "VALIDO"
                        End If
                    Else
                        ReasonCod = "NO_VALIDO"
                    End If

                End If

                ' Replies are rewritten only when adjustment is enabled. An empty or unmatched
                ' code leaves the existing ResultMessage untouched.
                If IsEnabledAdjustSupplierResponse() Then
                    Select Case ReasonCod
                        Case "VALIDO"
                            CfdRow.Item("ResultMessage") = "Su factura ha sido recibida y está aceptada: cumple con validación fiscal."
                        Case "NO_VALIDO"
                            CfdRow.Item("ResultMessage") = "Su factura ha sido recibida pero está rechazada. Razón: No cumple con validación fiscal. Favor de validarlo en portal SAT y enviarla nuevamente."
                        Case "CANCELADO"
                            CfdRow.Item("ResultMessage") = "Su factura ha sido recibida pero está cancelada ante el SAT."
                        Case "FILES_ERROR"
                            CfdRow.Item("ResultMessage") = "Su Factura ha sido recibida pero está rechazada. Razón: Los archivos están dañados."
                        Case "PDF_NOT_EXISTS"
                            CfdRow.Item("ResultMessage") = "Su factura ha sido recibida pero está rechazada. Razón: Nombre de archivo PDF y XML son diferentes. Favor de corregir y enviarla nuevamente."

                    End Select
                End If

                ' The MM override does not depend on the adjustment flag. It needs a VALIDO code
                ' and the MM rule actually evaluated. A failed rule replaces the acceptance with a
                ' rejection and deletes the FTP copies.
                If ValidaNHEnabled Then
                    If ReasonCod = "VALIDO" Then
                        If EnabledMM AndAlso HasClientRuleMM Then
                            If IsValidMM Then
                                CfdRow.Item("ResultMessage") = "Su factura ha sido recibida y está aceptada: cumple con validación fiscal y con regla de negocio: 10 dígitos de la orden de compra."
                            Else
                                CfdRow.Item("ResultMessage") = "Su factura ha sido recibida pero está rechazada. Razón: No cumple con regla de negocio 10 dígitos de orden de compra. Favor de corregir y enviarla nuevamente."
                                Me.DeleteFtpFiles(CfdRow.Item("CfdFileName"), CfdRow.Item("EmisorRFC"))
                            End If
                        End If
                    End If
                End If

            End Try

        End Function

        ''' <summary>
        ''' Reads the AdjustMessajes switch that turns on the FTP PDF check and the standard
        ''' supplier replies. The configuration is reloaded on each call, and errors yield False.
        ''' </summary>
        Public Function IsEnabledAdjustSupplierResponse() As Boolean
            Try
                Dim config = CLS_TorlaTia_Info.LoadConfig()
                If Not config Is Nothing Then
                    Return config.AdjustMessajes
                End If
            Catch
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Reads the PdfSearchTextInImages switch, with the same fallback to False when the
        ''' configuration is missing or fails to load.
        ''' </summary>
        Public Function IsEnabledPdfSearchTextInImages() As Boolean
            Try
                Dim config = CLS_TorlaTia_Info.LoadConfig()
                If Not config Is Nothing Then
                    Return config.PdfSearchTextInImages
                End If
            Catch
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Removes the XML and PDF copies uploaded for an issuer. Example: an InputPath of
        ''' C:\In\A1.xml with RfcEmisor R1 targets C:\In\FTP\R1\A1.XML and C:\In\FTP\R1\A1.PDF.
        ''' Errors are ignored and nothing is returned.
        ''' </summary>
        Public Sub DeleteFtpFiles(InputPath As String, RfcEmisor As String)
            Try
                'Instruccciones para eliminar el archivo xml dañado subido desde el FTP
                'Borramos el archivo de la ruta
                Dim uploadedFtpXmlFile = String.Format("{0}.XML", Path.Combine(Path.GetDirectoryName(InputPath), "FTP", RfcEmisor, Path.GetFileNameWithoutExtension(InputPath)))
                If File.Exists(uploadedFtpXmlFile) Then
                    File.Delete(uploadedFtpXmlFile)
                End If
            Catch
            End Try

            ' The PDF is handled in a separate Try, so it is still deleted even when removing the
            ' XML fails.
            Try
                'Instruccciones para eliminar el archivo pdf dañado subido desde el FTP
                'Borramos el archivo de la ruta
                Dim uploadedFtpPdf = String.Format("{0}.PDF", Path.Combine(Path.GetDirectoryName(InputPath), "FTP", RfcEmisor, Path.GetFileNameWithoutExtension(InputPath)))
                If File.Exists(uploadedFtpPdf) Then
                    File.Delete(uploadedFtpPdf)
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Runs the same row check as ValInternaNH, reading the switch through IsEnabledTeldaFen.
        ''' It leaves through Exit Try, so after Finally runs, control reaches Return Result, whose
        ''' value is never assigned and is always False. The outcome is visible only in the row's
        ''' ResultMessage and in the ValInterna records.
        ''' </summary>
        Public Function TeldaFen(ByRef CfdRow As DataRow) As Boolean
            Dim Result As Boolean

            Dim ValidationMessageUpdated As Boolean = False

            ' These are local switches. As set here, the MM rule is evaluated and the FI rule is
            ' not.
            Dim enableFI = False
            Dim enableMM = True
            Dim enableValInterna As Boolean = False

            Dim flagMMValido As Boolean = True
            Dim flagFIValido As Boolean = True

            ' Starts True, so PDF_NOT_EXISTS can be reported only when the FTP check ran and found
            ' no PDF.
            Dim PDF_file_exists As Boolean = True
            Dim hasFileErrors As Boolean = False
            Try
                'BLOQUE PARA VALIDAR SI EXISTE O NO EL PDF ASOCIADO AL XML
                If IsEnabledAdjustSupplierResponse() Then
                    Dim filePath = Path.GetDirectoryName(CfdRow("CfdFileName").ToString)

                    If ActivarFTP AndAlso Not String.IsNullOrWhiteSpace(filePath) Then


                        'PDF
                        Dim FileName As String = Path.GetFileNameWithoutExtension(CfdRow("CfdFileName"))
                        Dim pdfPath = String.Format("{0}.pdf", Path.Combine(filePath, FileName))
                        PDF_file_exists = System.IO.File.Exists(pdfPath)

                        If PDF_file_exists Then
                            Try
                                Try
                                    LORVAVEX.PDFREADER.PdfReader.GetPdfText(pdfPath)
                                Catch
                                    CLS_PdfReader.GetPdfText(pdfPath)
                                End Try
                            Catch ex As Exception
                                hasFileErrors = True
                            End Try

                            If hasFileErrors Then
                                ' This Exit Try sits after the inner Try has closed, so it leaves
                                ' the outer Try. Finally then reports the damaged files.
                                Exit Try
                            End If

                        Else
                            PDF_file_exists = False
                            Exit Try
                        End If

                    End If
                End If

                'BLOQUE PARA VALIDAR REGLAS DE NEGOCIO NH
                If enableMM OrElse enableFI Then
                    enableValInterna = IsEnabledTeldaFen()
                End If

                'Solamente aquellos CFD que hayan cumplido la validación fiscal serán considerados para realizar la ValInterna

                'Debe ser una factura válida fiscalmente
                If Not CBool(CfdRow("IsValid")) Then
                    ' Rows that failed fiscal validation skip the rules, but Finally still
                    ' classifies them as NO_VALIDO when their message is not empty.
                    Exit Try
                End If

                'Validar reglas de negocio configuradas
                If enableValInterna Then
                    'Cargamos el XML en memoria para poder validar algunos elementos funcionales
                    'Continuamos realizando la validación
                    If enableMM OrElse enableFI Then

                        Dim CfdObject = LoadComprobante2(CStr(CfdRow("CFDXMLString")), CStr(CfdRow("Version")))

                        ' If the XML cannot be loaded, the rule step is skipped without any error
                        ' code, and the row keeps its fiscal classification.
                        If CfdObject Is Nothing Then
                            Exit Try
                        End If

                        'Solo las facturas serán sujeto de validación
                        If Not (CfdObject.tipoDeComprobante = 0 OrElse CfdObject.tipoDeComprobante = 1) Then
                            Exit Try
                        End If

                        'Encontrar el PDF subido desde el FTP
                        'PDF
                        Dim filePath = Path.GetDirectoryName(CfdRow("CfdFileName"))
                        Dim FileName As String = Path.GetFileNameWithoutExtension(CfdRow("CfdFileName"))

                        Dim pdfPath = String.Format("{0}.pdf", Path.Combine(filePath, FileName))

                        ' A PDF missing at this stage ends the rule step silently. PDF_file_exists
                        ' is left True, so no PDF_NOT_EXISTS reply is produced here.
                        If Not System.IO.File.Exists(pdfPath) Then
                            Exit Try
                        End If

                        Dim supplierBal As New CLS_SupplierBAL

                        'Leemos la configuración de este proveedor desde su clave fiscal
                        Dim supplierInfo As New CLS_SupplierInfo With {.RFC = CfdRow("EmisorRFC").ToString}
                        ' The first registered supplier for the issuer RFC supplies the rule list.
                        ' If none is found, the exception is rethrown as a "TeldaFen:" error after
                        ' Finally has rewritten the reply.
                        Dim supplierList = supplierBal.FindBy(supplierInfo)
                        If Not supplierList Is Nothing AndAlso supplierList.Count > 0 Then
                            supplierInfo = supplierList.Item(0)
                        Else
                            Throw New Exception($"Proveedor <{supplierInfo.RFC}> No registrado en el sistema de validación. No es posible validar las reglas de negocio.")
                        End If

                        'MM
                        If enableMM AndAlso supplierInfo.ValInterna.Contains("MM") Then

                            flagMMValido = PdfGetAccountNumbers(pdfPath).Count > 0
                            ' Marks that the MM rule was actually evaluated. The acceptance or
                            ' rejection override in Finally depends on this flag.
                            ValidationMessageUpdated = True

                            ValInterna(
                                If(flagMMValido, "MM_VALIDO", "MM_NO_VALIDO"),
                                CfdRow("NUM_DOC")
                            )

                        End If

                        'FI
                        If enableFI AndAlso supplierInfo.ValInterna.Contains("FI") Then

                            'Obtenemos los datos de la compañia activa actual
                            Dim currenCompany = New CLS_CompaniaBAL().GetCompaniaInfo()
                            If Not currenCompany Is Nothing AndAlso Not String.IsNullOrWhiteSpace(currenCompany.RazonSocial) Then
                                'Buscamos dentro del PDF alguna coincidencia de la RazonSocial definida en la compañia
                                flagFIValido = PdfContainRazonSocial(pdfPath, CfdRow(currenCompany.RazonSocial.Trim()).ToString)

                                ValInterna(
                                    If(flagFIValido, "FI_VALIDO", "FI_NO_VALIDO"),
                                    CfdRow("NUM_DOC")
                                )

                            End If

                        End If

                    End If

                End If
            Catch ex As Exception
                ' An exception whose message contains "FILES_ERROR" is treated as damaged files
                ' and swallowed. Any other exception is rethrown with the "TeldaFen:" prefix after
                ' Finally has already rewritten the reply and deleted files.
                hasFileErrors = ex.Message.Contains("FILES_ERROR")
                If Not hasFileErrors Then
                    Throw New Exception($"TeldaFen: {ex.Message}")
                End If
            Finally
                ' Later assignments win here as in ValInternaNH: PDF_NOT_EXISTS overrides
                ' FILES_ERROR, and file problems block the fiscal classification.
                Dim ErrMessage As String = String.Empty

                'Si los arhcivos XML-PDF estan dañados
                If hasFileErrors Then ErrMessage = "FILES_ERROR"
                'si el archivo PDF no existe.
                If Not PDF_file_exists Then ErrMessage = "PDF_NOT_EXISTS"

                If hasFileErrors OrElse Not PDF_file_exists Then
                    Call DeleteFtpFiles(CfdRow("CfdFileName"), CfdRow("EmisorRFC"))
                End If

                'Aquí mostramos los mensajes de error que se encontraron al desarrollar el proceso de validación fiscal.
                If (Not String.IsNullOrWhiteSpace(CfdRow("ResultMessage").ToString())) AndAlso Not hasFileErrors Then
                    If PDF_file_exists Then
                        Dim resultmessage = CfdRow("ResultMessage").ToString.Trim

                        If (Not String.IsNullOrWhiteSpace(CfdRow("IsValid").ToString())) AndAlso CBool(CfdRow("IsValid")) Then
                            'Verificamos si no está CANCELADO EN SAT
                            If resultmessage.Contains("CANCELADO EN SAT") Then
                                ErrMessage = "CANCELADO"
                            End If

                            'Verificamos por la respuesta de SHA
                            Dim regex As New Regex("SHA\d+")
                            ' The SHA match is checked after the cancellation text, so a message
                            ' containing both ends as VALIDO.
                            If regex.IsMatch(resultmessage.Trim) Then
                                ErrMessage = "VALIDO"
                            End If
                        Else
                            ErrMessage = "NO_VALIDO"
                        End If
                    End If
                End If

                ' The standard replies replace ResultMessage only while adjustment is enabled. An
                ' empty code leaves the message as it was.
                If IsEnabledAdjustSupplierResponse() Then
                    Select Case ErrMessage
                        Case "VALIDO"
                            CfdRow("ResultMessage") = "Su factura ha sido recibida y está aceptada: cumple con validación fiscal."
                        Case "NO_VALIDO"
                            CfdRow("ResultMessage") = "Su factura ha sido recibida pero está rechazada. Razón: No cumple con validación fiscal. Favor de validarlo en portal SAT y enviarla nuevamente."
                        Case "CANCELADO"
                            CfdRow("ResultMessage") = "Su factura ha sido recibida pero está cancelada ante el SAT."
                        Case "FILES_ERROR"
                            CfdRow("ResultMessage") = "Su Factura ha sido recibida pero está rechazada. Razón: Los archivos están dañados."
                        Case "PDF_NOT_EXISTS"
                            CfdRow("ResultMessage") = "Su factura ha sido recibida pero está rechazada. Razón: Nombre de archivo PDF y XML son diferentes. Favor de corregir y enviarla nuevamente."
                    End Select
                End If

                'Agregamos al mensaje el resultado de la validación interna
                If enableValInterna AndAlso ErrMessage = "VALIDO" Then

                    If enableMM Then

                        If ValidationMessageUpdated Then

                            If flagMMValido Then
                                CfdRow("ResultMessage") = "Su factura ha sido recibida y está aceptada: cumple con validación fiscal y con regla de negocio: 10 dígitos de la orden de compra."
                            Else
                                CfdRow("ResultMessage") = "Su factura ha sido recibida pero está rechazada. Razón: No cumple con regla de negocio 10 dígitos de orden de compra. Favor de corregir y enviarla nuevamente."

                                'Eliminamos los archivos subidos desde el FTP
                                Call DeleteFtpFiles(CfdRow("CfdFileName"), CfdRow("EmisorRFC"))

                            End If

                        End If

                    End If

                End If
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Forwards to the two-argument overload with 0 as the second argument.
        ''' </summary>
        Public Function PdfGetAccountNumbers(PdfPath As String) As List(Of String)
            Return PdfGetAccountNumbers(PdfPath, 0)
        End Function

    End Class

End Namespace
