' Part of the invoice import class, this code works with received and issued CFDI invoices in
' several ways. It checks received invoices against the SAT status service and updates their
' cancellation flags, and it either copies a stored PDF or renders one from a Crystal Reports
' template. It emails administrators an Excel list of invoices still pending validation, gathered
' across one or more project databases. It also decides the supplier-facing ResultMessage of an
' imported invoice row. ValInternaNH relies on the IsEnabled* flag readers, on DeleteFtpFiles and
' on PdfGetAccountNumbers, and reads the class members ActivarFTP and ConnectionString. The flag
' readers reload their configuration on each call, so no state is kept between calls.
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Xml.Serialization

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Imports LORVAVEX.PDFREADER
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.OCR
Imports LORVAVEX.EFACTURAS.Cryptography

Imports System.Xml
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports System.Web

Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes.ValroNor
Imports LORVAVEX.MINETRA.Satelites.Facturak.BLLCliente

Namespace BusinessLayer.Interfaces
Partial Public Class CLS_ImportCFDBALVilla

    ''' <summary>
    ''' Takes a comma-separated list of received-invoice ids, asks the SAT for each invoice's status
    ''' and saves the outcome. Returns True only when the whole list was processed. Any exception,
    ''' such as a non-numeric id, ends the loop early and returns False. For "12,abc", invoice 12 is
    ''' processed, then CInt("abc") throws and the result is False. Null or empty input also returns
    ''' False.
    ''' </summary>
    Public Function ValidarContraElSATSinMsj(ByVal IdComprobantesRecibidos As String) As Boolean
        Dim bResult As Boolean
        Dim ComprobantesCancelados As Integer = 0
        Dim ComprobantesYaCancelados As Integer = 0
        Dim ComprobantesVigentesRecuperados As Integer = 0
        Dim canceladosEnsistema As Boolean = False
        Dim canceladosEnsistemaput As Boolean = False
        Try
            If Not String.IsNullOrEmpty(IdComprobantesRecibidos) = True Then
                Dim arrComprobantesRecibidos As String()
                arrComprobantesRecibidos = IdComprobantesRecibidos.Split(",")
                For index As Integer = 0 To arrComprobantesRecibidos.Length - 1
                    ' Pumps pending window messages between invoices so the UI keeps responding
                    ' during long batches, since every iteration makes a remote SAT query.
                    Application.DoEvents()
                    ' CInt throws on an entry that is not numeric, and the outer Catch then stops
                    ' the whole batch.
                    Dim idComprobante As Integer = CInt(arrComprobantesRecibidos(index))
                    Dim bkID As Integer = New eBook.BusinessLayer.CLS_Book().GetId("eFact_ReceivedCFD")
                    Dim comprobanteBAL As New CLS_ComprobanteBAL
                    Dim m_ComprobanteInfo As New CLS_ComprobanteInfo()
                    m_ComprobanteInfo.Id = idComprobante
                    m_ComprobanteInfo.ComprobanteBookId = bkID
                    m_ComprobanteInfo = comprobanteBAL.GetComprobanteRecibido(idComprobante)
                    ' Ids that do not resolve to a stored received invoice are skipped silently
                    ' and are not counted.
                    If m_ComprobanteInfo IsNot Nothing AndAlso m_ComprobanteInfo.Id > 0 Then
                        canceladosEnsistema = m_ComprobanteInfo.IsCancelled
                        If m_ComprobanteInfo.IsCancelled = True Then
                            ' Counts invoices already marked cancelled locally before the SAT
                            ' answer is applied.
                            ComprobantesYaCancelados = ComprobantesYaCancelados + 1
                        End If
                        Dim est As Boolean = True
                        Dim res As Integer = 1
                        ' Reads the invoice total straight from the XML text, trying the lowercase
                        ' attribute first and then the capitalised one. The +8 skips the eight
                        ' characters of a leading space plus total=". Fifty characters are taken,
                        ' so at least that many must follow the attribute start.
                        Dim total2 As String = m_ComprobanteInfo.CFDXML.Substring(IIf(m_ComprobanteInfo.CFDXML.IndexOf(" total=""") <> -1, m_ComprobanteInfo.CFDXML.IndexOf(" total="""), m_ComprobanteInfo.CFDXML.IndexOf(" Total=""")) + 8, 50)
                        ' Cuts at the closing quote. For Total="1160.00" the text becomes "1160.00
                        ' ..." and the decimal value is 1160.00. CDec follows the current
                        ' culture's decimal separator.
                        Dim total3 As Decimal = CDec(total2.Substring(0, total2.IndexOf("""")))
                        ' The SAT lookup is keyed by the issuer RFC, the receiver RFC, the total
                        ' as a Double and the UUID, so all four must match what was stamped.
                        Dim Estatus As String = comprobanteBAL.EstatusAnteSAT(m_ComprobanteInfo.EmisorRFC.ToString, m_ComprobanteInfo.ReceptorRfc.ToString, Convert.ToDouble(total3), m_ComprobanteInfo.UUID)
                        ' Any other answer, including an empty one, is set as NO ENCONTRADO and
                        ' res = 0, so the invoice is counted as not found and left unsaved.
                        If Estatus = "VIGENTE" Or Estatus = "CANCELADO" Then
                            If Estatus = "VIGENTE" Then
                                est = True
                            End If
                            If Estatus = "CANCELADO" Then
                                est = False
                            End If
                            m_ComprobanteInfo.EstatusSAT = Estatus
                        Else
                            m_ComprobanteInfo.EstatusSAT = "NO ENCONTRADO"
                            res = 0
                        End If

                        ' Only a definite VIGENTE or CANCELADO answer changes the stored flags.
                        ' Not-found invoices keep their current state.
                        If res <> 0 Then
                            If Not est Then
                                ComprobantesCancelados = ComprobantesCancelados + 1
                                ' Cancellation timestamps are written only on the first transition
                                ' to cancelled, so re-validating an already cancelled invoice
                                ' keeps the original dates.
                                If Not m_ComprobanteInfo.isCancelledSAT Then
                                    m_ComprobanteInfo.CancelledOnSAT = DateTime.Now
                                End If
                                If Not m_ComprobanteInfo.IsCancelled Then
                                    m_ComprobanteInfo.CancelledOn = DateTime.Now
                                End If
                                m_ComprobanteInfo.IsCancelled = True
                                m_ComprobanteInfo.isCancelledSAT = True
                            Else
                                ' A VIGENTE answer clears both flags, which reverts a local
                                ' cancellation that the SAT does not confirm.
                                m_ComprobanteInfo.IsCancelled = False
                                m_ComprobanteInfo.isCancelledSAT = False
                            End If

                            ' Reloaded by UUID after a successful save, so the Zalrevik status is
                            ' set from the stored record.
                            If comprobanteBAL.SetComprobanteVigente(m_ComprobanteInfo) > 0 Then
                                m_ComprobanteInfo = comprobanteBAL.GetComprobante(m_ComprobanteInfo.UUID, "eFact_ReceivedCFD")
                                canceladosEnsistemaput = m_ComprobanteInfo.IsCancelled
                                comprobanteBAL.SetEstatusDeComprobanteRespectoAZalrevik(m_ComprobanteInfo)
                            End If
                        Else
                            ' Despite the counter's name, this counts invoices with no usable SAT
                            ' answer, which the summary text reports as not found.
                            ComprobantesVigentesRecuperados = ComprobantesVigentesRecuperados + 1
                        End If

                    End If
                Next
                Dim MM As String
                ' The summary text is assembled here; the function's result depends only on
                ' bResult.
                MM = "El proceso de validación ha finalizado, se encontraron: " & vbCrLf & ComprobantesCancelados.ToString & " comprobantes cancelados en SAT." & vbCrLf & ComprobantesYaCancelados.ToString & " comprobantes cancelados en el Sistema." & vbCrLf & ComprobantesVigentesRecuperados.ToString & " comprobantes NO encontrados en el SAT." & vbCrLf & "Los comprobantes han sido actualizados en base a la información del SAT, de la siguiente manera: " & vbCrLf & ComprobantesCancelados.ToString & " comprobantes cancelados en SAT." & vbCrLf & ComprobantesCancelados.ToString & " comprobantes cancelados en el Sistema." & vbCrLf
                bResult = True
            End If
        Catch ex As Exception
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Writes a PDF for one invoice to the file path given in directorio. For a received invoice
    ''' with a stored PDF attachment, those bytes are copied as they are. Otherwise, and for all
    ''' issued invoices, the invoice is rendered through a Crystal Reports template. Returns False
    ''' when the info is Nothing, when an exception occurs, or when an attachment name exists but
    ''' has no data.
    ''' </summary>
    Public Function GenericPDF(ByVal m_ComprobanteInfo As CLS_ComprobanteInfo, ByVal CfdDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal directorio As String) As Boolean
        Dim bResult As Boolean
        Dim report As ReportDocument = Nothing
        Try
            If m_ComprobanteInfo IsNot Nothing Then
                Dim eported As Boolean = False
                report = New ReportDocument()
                Dim oDisOpts12 As DiskFileDestinationOptions
                oDisOpts12 = Nothing
                Dim m_Seriesinfo As CLS_SerieInfo
                Dim bComprobanteBal As New CLS_ComprobanteBAL
                ' For version "CBB" nothing is rendered, yet the method still reaches the True
                ' result below.
                If m_ComprobanteInfo.Version <> "CBB" Then


                    Dim bSERIE As New CLS_SerieBAL
                    m_Seriesinfo = New CLS_SerieInfo
                    ' Issued invoices use the print series of their own folio series. Every
                    ' received invoice shares the series named "Recibidas".
                    If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas Then
                        m_Seriesinfo = bSERIE.GetSeriesBySerie(m_ComprobanteInfo.FolioSeries)
                    Else
                        m_Seriesinfo = bSERIE.GetSeriesBySerie("Recibidas")
                    End If
                    Dim _DataSource As DataSet
                    If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas Then
                        Dim bAttach As New eBook.BusinessLayer.CLS_FileFieldAttachmentBAL()
                        Dim bName As String = bAttach.GetFileName(m_ComprobanteInfo.OperationBookId, _
                                                                  "E", m_ComprobanteInfo.OperationId, "PDFFile")
                        ' A named attachment takes precedence over rendering. Exit Try leaves
                        ' straight after the copy, and the Finally block still closes the report
                        ' object.
                        If Not String.IsNullOrEmpty(bName) Then
                            Dim bData As Byte() = bAttach.GetFileData(m_ComprobanteInfo.OperationBookId, _
                                                                      "E", m_ComprobanteInfo.OperationId, "PDFFile")

                            If bData IsNot Nothing Then
                                CLS_FileAccess.WriteFile(directorio, bData)
                                bResult = True
                            End If
                            Exit Try
                        End If

                    End If

                    _DataSource = bComprobanteBal.GetReportDataSource(m_ComprobanteInfo, m_Seriesinfo)

                    ' With no data source or an empty one, no file is produced, but the method
                    ' still returns True.
                    If _DataSource IsNot Nothing AndAlso _
                       _DataSource.Tables.Count > 0 Then

                        Dim PrintTemplate As CLS_PrintTemplateInfo = bComprobanteBal.GetComprobantePrintRule(m_ComprobanteInfo, _
                                                                                                            m_Seriesinfo, _
                                                                                                            _DataSource)
                        Dim RPTFILE As String = ""
                        ' A print-rule template found for this invoice, series and data wins.
                        ' Otherwise the invoice's default published RPT is used. Either name is
                        ' appended directly to the configured temp directory.
                        If PrintTemplate IsNot Nothing Then
                            Dim btemplate As New CLS_PrintTemplateBAL
                            RPTFILE = MOD_General.gSystemConfig.TempDirectory & btemplate.LookForRPTPublished(PrintTemplate)
                        Else
                            RPTFILE = MOD_General.gSystemConfig.TempDirectory & bComprobanteBal.LookForRPTPublished(m_ComprobanteInfo)
                        End If

                        ' Only issued invoices are saved back when values are missing, and this
                        ' happens before rendering. The save passes DateTime.MinValue as its date
                        ' argument.
                        If bComprobanteBal.FaltanValoresEnComprobante(m_ComprobanteInfo) AndAlso CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas Then
                            bComprobanteBal.Save(m_ComprobanteInfo, DateTime.MinValue)
                        End If

                        ' The order matters: the RPT must be loaded before data is bound, and QR
                        ' code parameters can only be set on the loaded report.
                        report.Load(RPTFILE)
                        report.SetDataSource(_DataSource)
                        Dim bFunc As New CLS_ComprobanteBAL
                        bFunc.LoadQRCodeParameters(report, m_ComprobanteInfo)


                        oDisOpts12 = New DiskFileDestinationOptions()
                        oDisOpts12.DiskFileName = directorio
                        report.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                        report.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                        report.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions()
                        ' The export format is set twice, and this later PortableDocFormat
                        ' assignment is the one Export uses.
                        report.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                        report.ExportOptions.DestinationOptions = oDisOpts12
                        report.Export()
                        oDisOpts12 = Nothing
                        Dim oModu As New CLS_QRCodeBAL

                        oModu.ConnectionString = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
                    End If
                End If
                bResult = True
            End If
        Catch ex As Exception
        Finally
            ' Close and Dispose run on every exit path, including Exit Try and exceptions,
            ' releasing the report engine's file handles.
            If report IsNot Nothing Then
                report.Close()
                report.Dispose()
            End If
        End Try
        Return bResult
    End Function


#Region " Envío de Correo "

    ''' <summary>
    ''' Sends the pending-invoice mail for every configured project, with no multi-company group
    ''' filter.
    ''' </summary>
    Public Function SendPendingCFDByMail() As Boolean
        Return SendPendingCFDByMail(Nothing)
    End Function

    ''' <summary>
    ''' Envía un correo con las facturas pendientes por validar.
    ''' </summary>
    ''' <returns>Indica si el caso de actualización se resolvió correctamente.</returns>
    Public Function SendPendingCFDByMail(ByVal MultiCompanyGroup As String) As Boolean
        ' Stays False unless the mail is sent. True is returned directly after sending, so False
        ' with no exception means no pending invoices were found or the Excel file was not
        ' produced.
        Dim bResult As Boolean

        ' Every failure in this block is rethrown by the outermost Catch with a
        ' "SendPendingCFDByMail: " prefix, so callers see messages such as "SendPendingCFDByMail:
        ' No se encuentra configurado un correo de salida (F5).".
        Try

            Dim m_EstuderConfigurationInfo As CLS_EstuderConfigurationInfo
            m_EstuderConfigurationInfo = New CLS_ClientConfiguration().GetConfig()

            If m_EstuderConfigurationInfo Is Nothing Then
                Throw New Exception("No se ha podido cargar la configuración del sistema (F5).")
            End If

            ' Server, login, password and port are all required; SSL is passed on as it is
            ' configured.
            If String.IsNullOrWhiteSpace(m_EstuderConfigurationInfo.SmtpServer) _
            OrElse String.IsNullOrWhiteSpace(m_EstuderConfigurationInfo.SmtpLogin) _
            OrElse String.IsNullOrWhiteSpace(m_EstuderConfigurationInfo.SmtpPass) _
            OrElse String.IsNullOrWhiteSpace(m_EstuderConfigurationInfo.SmtpPort) Then

                Throw New Exception("No se encuentra configurado un correo de salida (F5).")

            End If

            If String.IsNullOrWhiteSpace(m_EstuderConfigurationInfo.AdministratorEmail) Then

                Throw New Exception("No se encuentra configurado un correo de usuario administrador (F5).")

            End If

            Dim MailUsers As String() = m_EstuderConfigurationInfo.AdministratorEmail.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
            Dim MailReceivers As New List(Of String)
            'Proceso de validación de destinatarios.
            If MailUsers IsNot Nothing AndAlso MailUsers.Length > 0 Then
                For Each tMail As String In MailUsers
                    If Not CLS_Email.IsValidEmailAddress(tMail) Then Continue For
                    MailReceivers.Add(tMail)
                Next
            End If

            If MailReceivers.Count <= 0 Then
                Throw New Exception("No se encuentra configurado un correo de usuario administrador válido (F5).")
            End If

            'Carga de configuración de proyectos.
            Dim m_CpConfig As CLS_MultiCompanyConfigInfo = CLS_MultiCompanyConfigInfo.LoadConfig()
            If m_CpConfig Is Nothing Then m_CpConfig = New CLS_MultiCompanyConfigInfo
            If m_CpConfig.ProjectsConfigList Is Nothing Then m_CpConfig.ProjectsConfigList = New List(Of CLS_MultiCompanyConfigInfo.ProjectConfigInfo)
            Dim ProjectsConfigList As List(Of CLS_MultiCompanyConfigInfo.ProjectConfigInfo)
            ' A non-blank group restricts the projects to that multi-company group; otherwise
            ' every configured project is used.
            If Not String.IsNullOrWhiteSpace(MultiCompanyGroup) Then
                ProjectsConfigList = m_CpConfig.GetProyectsConfigList(MultiCompanyGroup)
            Else
                ProjectsConfigList = m_CpConfig.GetProyectsConfigList()
            End If

            'Si no hay configuración se agrega el proyecto(Base) para el env´ío del correo.
            Dim WithMC As Boolean = True
            ' With no multi-company projects, a single entry is built from the company RFC and the
            ' global project code. CInt throws if that code is not numeric.
            If ProjectsConfigList Is Nothing OrElse ProjectsConfigList.Count <= 0 Then

                Dim m_CompaniaInfo As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()
                If m_CompaniaInfo Is Nothing Then
                    Throw New Exception("No se encuentra configurado los datos de la compañia.")
                End If
                If ProjectsConfigList Is Nothing Then ProjectsConfigList = New List(Of CLS_MultiCompanyConfigInfo.ProjectConfigInfo)

                ProjectsConfigList.Add(New CLS_MultiCompanyConfigInfo.ProjectConfigInfo() With {.RFC = m_CompaniaInfo.Rfc,
                                                                                                .ProjectId = CInt(LORVAVEX.PROCNASA.[GLOBAL].CONFIG.ProjectCode)})
                ' WithMC False makes the loop below use this class's own ConnectionString instead
                ' of looking up a per-project one.
                WithMC = False

            End If

            Dim DsPending As DataSet
            DsPending = New DataSet()
            Dim CnnString As String
            CnnString = ConnectionString

            If ProjectsConfigList IsNot Nothing AndAlso
               ProjectsConfigList.Count > 0 Then

                ' Each project is handled in its own Try, so a failing database or missing
                ' connection string is only logged and the remaining projects still run.
                For Each cfg As CLS_MultiCompanyConfigInfo.ProjectConfigInfo In ProjectsConfigList

                    Try
                        'Se consigue la cadena de conexión para le empresa.
                        CnnString = If(WithMC = True, MOD_Funciones.GetProjectConnectionString(cfg.ProjectId), ConnectionString)
                        If String.IsNullOrWhiteSpace(CnnString) Then
                            Throw New Exception(String.Format("No se encontró la cadena de conexión del proyecto: {0}", cfg.ProjectId))
                        End If

                        Dim ComprobanteRecibidoBAL As New CLS_ReceivedComprobanteBAL()
                        ComprobanteRecibidoBAL.ConnectionString = CnnString
                        Using DtPending As DataTable = ComprobanteRecibidoBAL.GetPendingCFD()
                            If DtPending IsNot Nothing AndAlso DtPending.Rows.Count > 0 Then
                                ' Tables are named by RFC. When two projects share an RFC,
                                ' Tables.Add throws on the duplicate name, and that project's rows
                                ' are logged and left out.
                                DtPending.TableName = cfg.RFC
                                DsPending.Tables.Add(DtPending)
                            End If
                        End Using

                    Catch ex As Exception

                        'NO sale del ciclo de proyectos, pues puede ser que la empresa no tenga archivos pendientes.
                        LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.AppendToLogFile(String.Format("{0}.SendPendingCFDByMail({1}): {2}", Application.ProductName, cfg.RFC, ex.Message))

                    End Try

                Next

            End If

            Dim TMPFile As String = Nothing
            Try

                If DsPending IsNot Nothing AndAlso DsPending.Tables.Count > 0 Then

                    ' The spreadsheet goes into an eFactTMP folder under the process's current
                    ' directory. The folder is created when missing.
                    TMPFile = Path.Combine(Environment.CurrentDirectory, "eFactTMP")
                    If Not Directory.Exists(TMPFile) Then Directory.CreateDirectory(TMPFile)
                    ' A timestamp down to milliseconds keeps runs from overwriting each other's
                    ' files.
                    TMPFile = Path.Combine(TMPFile, String.Format("CFDPENDIENTES_{0}.xls", Now.ToString("yyyyMMddHHmmssfff")))
                    CLS_Excel.Save2ExcelFile(DsPending, Path.GetDirectoryName(TMPFile), Path.GetFileNameWithoutExtension(TMPFile))

                End If

            Catch ex As Exception

                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.AppendToLogFile(String.Format("{0}.SendPendingCFDByMail: Error al obtener los comprobantes pendientes: {1}", Application.ProductName, ex.Message))

            Finally

                ' The DataSet is released once the spreadsheet is written, whether or not writing
                ' succeeded.
                If DsPending IsNot Nothing Then
                    DsPending.Dispose()
                    DsPending = Nothing
                End If

            End Try

            Try

                ' TMPFile stays Nothing when no project returned pending rows, so no mail is sent
                ' in that case.
                If TMPFile IsNot Nothing Then

                    Dim bsbody As String = "Estimado(a) administrador(a)," & vbCrLf
                    bsbody &= "Se le notifica que tiene facturas pendientes dentro del proceso de validación." & vbCrLf

                    Dim AttachedFiles As List(Of String) = Nothing
                    ' The attachment and its sentence are added only if the file really exists at
                    ' the expected path; otherwise the mail goes out with the notice alone.
                    If Path.HasExtension(TMPFile) AndAlso File.Exists(TMPFile) Then

                        AttachedFiles = New List(Of String)
                        AttachedFiles.Add(TMPFile)
                        bsbody &= "Así mismo se le adjunta un archivo de Excel con la información necesaria para que tome acción sobre esto."

                    End If
                    With m_EstuderConfigurationInfo
                        ' The SMTP login doubles as the sender address, and the subject carries
                        ' the application's product name.
                        CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, String.Format("{0} - Recepción de Facturas.", Application.ProductName), _
                                               MailReceivers, "Facturas pendientes", bsbody, False, False, AttachedFiles, .SmtpSSL)
                    End With

                    ' The Finally below runs before this return completes, so the temporary
                    ' spreadsheet is deleted after sending.
                    Return True

                End If

            Catch ex As Exception

                ' After the outer Catch wraps it, callers see "SendPendingCFDByMail: Error en el
                ' envío de correo: ...".
                Throw New Exception(String.Format("Error en el envío de correo: {0}", ex.Message))

            Finally

                Try
                    ' File.Exists returns False for a Nothing path, so this cleanup is harmless
                    ' when no file was made. Deletion errors are ignored so that they cannot hide
                    ' the send result.
                    If File.Exists(TMPFile) Then File.Delete(TMPFile)
                Catch ex As Exception

                End Try

            End Try
        Catch ex As Exception

            Throw New Exception(String.Format("SendPendingCFDByMail: {0}", ex.Message))

        End Try

        Return bResult

    End Function

#End Region

    ''' <summary>
    ''' Reads the internal-validation switch. A missing configuration or any load error counts as
    ''' disabled.
    ''' </summary>
    Public Function IsEnabledValInternaNH() As Boolean
        Try
            Dim cfgINFO As CLS_TorlaTia_Info.GeneralConfig = CLS_TorlaTia_Info.LoadConfig()
            If cfgINFO IsNot Nothing Then Return cfgINFO.EnableValInterna

        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Reads the switch that lets ValInternaNH rewrite the supplier-facing ResultMessage and run
    ''' the FTP PDF checks. Errors count as disabled.
    ''' </summary>
    Public Function IsEnabledAdjustSupplierResponse() As Boolean
        Try
            Dim cfgINFO As CLS_TorlaTia_Info.GeneralConfig = CLS_TorlaTia_Info.LoadConfig()
            If cfgINFO IsNot Nothing Then Return cfgINFO.AdjustMessajes

        Catch ex As Exception
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Reads the PDF image-text search switch, with the same fallback to False on errors.
    ''' </summary>
    Public Function IsEnabledPdfSearchTextInImages() As Boolean
        Try
            Dim cfgINFO As CLS_TorlaTia_Info.GeneralConfig = CLS_TorlaTia_Info.LoadConfig()
            If cfgINFO IsNot Nothing Then Return cfgINFO.PdfSearchTextInImages

        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Deletes the XML and PDF copies kept under an FTP folder per issuer. For InputPath
    ''' C:\In\A1.xml and RfcEmisor RFC1, it removes C:\In\FTP\RFC1\A1.XML and C:\In\FTP\RFC1\A1.PDF.
    ''' </summary>
    Public Sub DeleteFtpFiles(ByVal InputPath As String, ByVal RfcEmisor As String)
        Try
            Dim XMLPath As String = String.Format("{0}.XML", Path.Combine(Path.GetDirectoryName(InputPath), "FTP", RfcEmisor, Path.GetFileNameWithoutExtension(InputPath)))
            If File.Exists(XMLPath) Then File.Delete(XMLPath)
        Catch ex As Exception
        End Try
        ' Each deletion has its own Try, so a failure on the XML does not stop the PDF deletion.
        Try
            Dim PDFPath As String = String.Format("{0}.PDF", Path.Combine(Path.GetDirectoryName(InputPath), "FTP", RfcEmisor, Path.GetFileNameWithoutExtension(InputPath)))
            If File.Exists(PDFPath) Then File.Delete(PDFPath)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checks one imported invoice row and rewrites its ResultMessage column in place for the
    ''' supplier. The row is passed ByRef. Every exit, whether by GoTo or by an exception, goes
    ''' through the Finally block, so the message is adjusted on all paths.
    ''' </summary>
    Public Function ValInternaNH(ByRef CfdRow As DataRow) As Boolean
        Dim bResult As Boolean
        Dim EnableValInterna As Boolean = False
        ' ValidarMM starts True and ValidarFI False. Nothing in the method changes either value.
        Dim ValidarMM As Boolean = True
        Dim ValidarFI As Boolean = False
        Dim MM_FI As Boolean = False
        Dim IsValidMM As Boolean = True
        Dim IsValidFI As Boolean = True
        Dim ValidarFiles As Boolean = True
        Dim OcurrioErrorFiles As Boolean = False

        Try
            If IsEnabledAdjustSupplierResponse() Then
                Dim InputPath As String = Path.GetDirectoryName(CfdRow("CfdFileName").ToString)
                ' The readability check runs only when the supplier-response switch and FTP are
                ' both on. The PDF must share the XML's folder and base name.
                If ActivarFTP Then
                    If Not String.IsNullOrWhiteSpace(InputPath) Then
                        Dim InputName As String = Path.GetFileNameWithoutExtension(CfdRow("CfdFileName"))
                        Dim localPDFfile As String = String.Format("{0}.pdf", Path.Combine(InputPath, InputName))
                        ValidarFiles = File.Exists(localPDFfile)
                        If ValidarFiles Then
                            Try
                                ' A second PDF reader is tried if the first one throws. The files
                                ' count as damaged only when both readers fail.
                                Try
                                    LORVAVEX.PDFREADER.PdfReader.GetPdfText(localPDFfile)
                                Catch
                                    CLS_PdfReader.GetPdfText(localPDFfile)
                                End Try
                            Catch ex As Exception
                                OcurrioErrorFiles = True
                            End Try
                            If OcurrioErrorFiles Then
                                ' Jumping out of the Try still runs the Finally block, which
                                ' records FILES_ERROR and removes the FTP copies.
                                GoTo FinAllReview
                            End If
                        Else
                            'No Existe el PDF
                            ValidarFiles = False
                            GoTo FinAllReview
                        End If
                    End If
                End If
            End If
            If ValidarMM OrElse ValidarFI Then
                EnableValInterna = IsEnabledValInternaNH()
            End If
            'Validacion del XML
            If CBool(CfdRow("IsValid")) = True Then
                If EnableValInterna Then
                    If ValidarMM OrElse ValidarFI Then
                        ' LoadComprobante2 returns Object, so tipoDeComprobante is resolved
                        ' late-bound at run time.
                        Dim cfd As Object = LoadComprobante2(CfdRow("CFDXMLString").ToString, CfdRow("Version").ToString)
                        If cfd IsNot Nothing Then
                            If cfd.tipoDeComprobante = 0 OrElse cfd.tipoDeComprobante = 1 Then 'Factura o NC
                                'Buscar PDF
                                Dim Folder As String = Path.GetDirectoryName(CfdRow("CfdFileName").ToString)
                                Dim Name As String = Path.GetFileNameWithoutExtension(CfdRow("CfdFileName").ToString)
                                Dim PDF As String = String.Format("{0}.pdf", Path.Combine(Folder, Name))
                                ' Without a PDF next to the XML, the business rules are skipped
                                ' without raising an error.
                                If File.Exists(PDF) Then
                                    'Validar Registro de Proveedores
                                    Dim suppPro As New CLS_SupplierBAL
                                    Dim Supp As New CLS_SupplierInfo With {.RFC = CfdRow("EmisorRFC").ToString}
                                    Dim Suppliers As List(Of CLS_SupplierInfo) = suppPro.FindBy(Supp)
                                    If Suppliers IsNot Nothing AndAlso Suppliers.Count > 0 Then
                                        Supp = Suppliers(0)
                                    Else
                                        ' This message does not contain FILES_ERROR, so the Catch
                                        ' below rethrows it with a "ValInternaNH: " prefix, after
                                        ' the Finally block has already rewritten the row.
                                        Throw New Exception(String.Format("Proveedor <{0}> No registrado en el sistema de validación. No es posible validar las reglas de negocio.", Supp.RFC))
                                    End If

                                    If ValidarMM AndAlso Supp.ValInterna.Contains("MM") Then
                                        'Buscar Regla de NO_ORDEN
                                        Dim ValInterna As List(Of String) = PdfGetAccountNumbers(PDF)
                                        ' The MM rule passes when the PDF yields at least one
                                        ' account number. Its outcome is recorded against the
                                        ' row's NUM_DOC.
                                        IsValidMM = ValInterna.Count > 0
                                        MM_FI = True
                                        Me.ValInterna(If(IsValidMM, "MM_VALIDO", "MM_NO_VALIDO"), CfdRow("NUM_DOC"))
                                    End If
                                    If ValidarFI AndAlso Supp.ValInterna.Contains("FI") Then
                                        'Buscar Regla de Empresa
                                        Dim CompaniaBasic As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()
                                        If CompaniaBasic IsNot Nothing AndAlso
                                           Not String.IsNullOrWhiteSpace(CompaniaBasic.RazonSocial) Then
                                            IsValidFI = PdfContainRazonSocial(PDF, CfdRow(CompaniaBasic.RazonSocial.Trim()).ToString())
                                            Me.ValInterna(If(IsValidFI, "FI_VALIDO", "FI_NO_VALIDO"), CfdRow("NUM_DOC"))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            GoTo FinAllReview
        Catch ex As Exception
            ' Only exceptions whose message contains FILES_ERROR are treated as damaged files and
            ' swallowed; every other exception propagates.
            OcurrioErrorFiles = ex.Message.Contains("FILES_ERROR")
            If Not OcurrioErrorFiles Then
                Throw New Exception(String.Format("ValInternaNH: {0}", ex.Message))
            Else
                GoTo FinAllReview
            End If
        Finally
            Dim FileMesageError As String = String.Empty
            If OcurrioErrorFiles Then
                FileMesageError = "FILES_ERROR"
            End If
            ' The missing-PDF case is checked second, so PDF_NOT_EXISTS overrides FILES_ERROR when
            ' both apply.
            If Not ValidarFiles Then
                FileMesageError = "PDF_NOT_EXISTS"
            End If
            If OcurrioErrorFiles OrElse Not ValidarFiles Then
                DeleteFtpFiles(CfdRow("CfdFileName"), CfdRow("EmisorRFC"))
            End If
            ' The fiscal outcome is taken from the text already in ResultMessage, and only when
            ' that text is non-blank and the files were usable.
            If (Not String.IsNullOrWhiteSpace(CfdRow("ResultMessage").ToString) AndAlso
                Not OcurrioErrorFiles) Then
                If ValidarFiles Then
                    Dim resultmessage As String = CfdRow("ResultMessage").ToString.Trim
                    If (Not String.IsNullOrWhiteSpace(CfdRow("IsValid").ToString) AndAlso
                        CBool(CfdRow("IsValid"))) Then
                        ' The SHA check comes second and overrides this. A message containing both
                        ' "CANCELADO EN SAT" and "SHA256" ends as VALIDO.
                        If resultmessage.Contains("CANCELADO EN SAT") Then
                            FileMesageError = "CANCELADO"
                        End If
                        Dim Reg As New System.Text.RegularExpressions.Regex("SHA\d+")
                        If Reg.IsMatch(resultmessage.Trim) Then
                            FileMesageError = "VALIDO"
                        End If
                    Else
                        FileMesageError = "NO_VALIDO"
                    End If
                End If
            End If
            ' Unknown or empty outcomes leave ResultMessage as it was, because the Select has no
            ' Case Else.
            If IsEnabledAdjustSupplierResponse() Then
                Select Case FileMesageError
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
            ' The purchase-order rule refines only a fiscally valid result, and only when the MM
            ' check actually ran. A failure also removes the FTP copies so that the supplier can
            ' resend.
            If EnableValInterna AndAlso
                FileMesageError = "VALIDO" Then
                'Validar Regla de Negocio
                If ValidarMM Then
                    If MM_FI Then
                        If IsValidMM Then
                            CfdRow("ResultMessage") = "Su factura ha sido recibida y está aceptada: " & _
                                         "cumple con validación fiscal y con regla de negocio: 10 dígitos de la orden de compra."
                        Else
                            CfdRow("ResultMessage") = "Su factura ha sido recibida pero está rechazada. Razón: No cumple con " & _
                                      "regla de negocio 10 dígitos de orden de compra. Favor de corregir y enviarla nuevamente."
                            DeleteFtpFiles(CfdRow("CfdFileName"), CfdRow("EmisorRFC"))
                        End If
                    End If
                End If
            End If
        End Try
' Every GoTo lands here once the Finally block has run.
FinAllReview:
        Return bResult
    End Function

    ''' <summary>
    ''' Convenience overload that forwards to the two-argument version with 0 as its second
    ''' argument.
    ''' </summary>
    Public Function PdfGetAccountNumbers(ByVal PdfPath As String) As List(Of String)
        Return PdfGetAccountNumbers(PdfPath, 0)
    End Function

End Class
End Namespace
