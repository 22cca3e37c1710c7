' Checks received invoices against their status at the SAT, turns an invoice into a PDF, emails
' administrators a spreadsheet of pending invoices, reads three on/off switches from the general
' configuration, and rewrites the supplier-facing result message of a received invoice row. SAT
' validation loads each record through CLS_ComprobanteBAL, reads the total out of its stored XML
' and asks EstatusAnteSAT for the status. It then saves the cancellation flags and reloads the
' record by UUID. ValInternaNH relies on IsEnabledAdjustSupplierResponse, IsEnabledValInternaNH,
' DeleteFtpFiles and PdfGetAccountNumbers to decide both the message and whether the FTP copies
' are removed.
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes.ValroNor

Namespace BusinessLayer.Interfaces

    Partial Public Class CLS_ImportCFDBAL

        ''' <summary>
        ''' Takes a comma-separated list of received-invoice ids and checks each against the SAT,
        ''' updating its cancellation flags. It returns True only when the list is non-empty and
        ''' every id is processed without an exception. Empty or null input returns False. Any
        ''' exception, such as a non-numeric id from a trailing comma, is swallowed and returns
        ''' False, leaving the remaining ids unprocessed.
        ''' </summary>
        Public Overloads Function ValidarContraElSATSinMsj(ByVal IdComprobantesRecibidos As String) As Boolean
            Dim Cancelados, Vigentes, NoEncontrados, NoVigentes, NoCancelados As Integer

            Cancelados = 0
            Vigentes = 0
            NoEncontrados = 0
            NoVigentes = 0
            NoCancelados = 0

            Try
                If Not String.IsNullOrEmpty(IdComprobantesRecibidos) Then
                    ' Each piece is converted with CInt, so every entry must be a whole number; an
                    ' empty piece throws and ends the run.
                    Dim vIDs As String() = IdComprobantesRecibidos.Split(",")

                    For i As Integer = 0 To vIDs.Length - 1
                        ' Lets the calling form process pending window messages between the
                        ' per-invoice SAT queries.
                        Application.DoEvents()

                        Dim IdComprobante As Integer = CInt(vIDs(i))

                        Dim m_ComprobanteBookId As Integer = (New CLS_Book).GetId("eFact_ReceivedCFD")
                        Dim m_ComprobanteInfo As CLS_ComprobanteInfo
                        Dim m_ComprobanteBAL As New CLS_ComprobanteBAL
                        m_ComprobanteInfo = New CLS_ComprobanteInfo
                        m_ComprobanteInfo.Id = IdComprobante
                        m_ComprobanteInfo.ComprobanteBookId = m_ComprobanteBookId
                        m_ComprobanteInfo = m_ComprobanteBAL.GetComprobanteRecibido(IdComprobante)
                        Dim Cancelado As Boolean = False

                        ' A missing record, or one with Id 0 or less, is skipped without touching
                        ' any counter.
                        If Not m_ComprobanteInfo Is Nothing AndAlso m_ComprobanteInfo.Id > 0 Then
                            ' Cancelado keeps the state before the SAT answer; NoVigentes counts
                            ' invoices that were already cancelled in the system.
                            Cancelado = m_ComprobanteInfo.IsCancelled
                            If m_ComprobanteInfo.IsCancelled Then NoVigentes += 1
                            ' Vigente starts True, so only an explicit CANCELADO answer marks the
                            ' invoice as cancelled.
                            Dim Vigente As Boolean = True
                            ' Stays True only for the two recognised SAT answers; it gates whether
                            ' the record is saved.
                            Dim ComparteRFCEmisor As Boolean = True
                            Dim mEstatus As String
                            Dim EstaCancelado As Boolean = False

                            ' Finds the lowercase total attribute first, otherwise the capitalised
                            ' one, then skips the 8 characters of the attribute prefix (space,
                            ' name, equals sign, quote) and takes 50 characters. Substring throws
                            ' if fewer than 50 characters follow, which ends the whole run.
                            Dim mSubstring As String = m_ComprobanteInfo.CFDXML.Substring(If(m_ComprobanteInfo.CFDXML.IndexOf(" total=""") = -1, m_ComprobanteInfo.CFDXML.IndexOf(" Total="""), m_ComprobanteInfo.CFDXML.IndexOf(" total=""")) + 8, 50)
                            ' Cuts at the closing quote; for Total="1160.00" the 50-character
                            ' slice starts with 1160.00" and this yields "1160.00".
                            Dim mSubstringTotal As String = mSubstring.Substring(0, mSubstring.IndexOf(""""))
                            ' Implicit String-to-Decimal conversion follows the current culture,
                            ' so the XML's dot decimal separator must match it.
                            Dim mTotal As Decimal = mSubstringTotal
                            ' The SAT query uses emisor RFC, receptor RFC, the parsed total and
                            ' the UUID; only the literal answers VIGENTE and CANCELADO are
                            ' recognised below.
                            mEstatus = m_ComprobanteBAL.EstatusAnteSAT(m_ComprobanteInfo.EmisorRFC.ToString, m_ComprobanteInfo.ReceptorRfc.ToString(), mTotal, m_ComprobanteInfo.UUID)

                            ' Any other answer, including an empty or error status, is set as
                            ' NO ENCONTRADO and ComparteRFCEmisor = False, so the record is counted
                            ' as not found and left unsaved.
                            If mEstatus = "VIGENTE" Or mEstatus = "CANCELADO" Then
                                If mEstatus = "VIGENTE" Then Vigente = True
                                If mEstatus = "CANCELADO" Then Vigente = False
                                m_ComprobanteInfo.EstatusSAT = mEstatus
                            Else
                                m_ComprobanteInfo.EstatusSAT = "NO ENCONTRADO"
                                ComparteRFCEmisor = False
                            End If

                            'En caso de que estuviera Cancelado en el sistema pero vigente en el SAT, se regresa a vigente
                            If ComparteRFCEmisor Then
                                If Not Vigente Then
                                    Cancelados += 1
                                    ' The dates are stamped only on the first cancellation, so
                                    ' repeated validations keep the original timestamps.
                                    If Not m_ComprobanteInfo.isCancelledSAT Then m_ComprobanteInfo.CancelledOnSAT = Date.Now
                                    If Not m_ComprobanteInfo.IsCancelled Then m_ComprobanteInfo.CancelledOn = Date.Now
                                    m_ComprobanteInfo.IsCancelled = True
                                    m_ComprobanteInfo.isCancelledSAT = True
                                Else
                                    ' A VIGENTE answer clears both flags even if the system had
                                    ' the invoice cancelled; the earlier cancellation dates are
                                    ' left as they are.
                                    m_ComprobanteInfo.IsCancelled = False
                                    m_ComprobanteInfo.isCancelledSAT = False
                                End If


                                Dim ResultadoSetComprobante As Integer = 0
                                ' A result greater than 0 is taken as a successful save; the
                                ' record is then reloaded by UUID from the eFact_ReceivedCFD book
                                ' to read back the stored state.
                                ResultadoSetComprobante = m_ComprobanteBAL.SetComprobanteVigente(m_ComprobanteInfo)
                                If ResultadoSetComprobante > 0 Then
                                    m_ComprobanteInfo = m_ComprobanteBAL.GetComprobante(m_ComprobanteInfo.UUID, "eFact_ReceivedCFD")
                                    EstaCancelado = m_ComprobanteInfo.IsCancelled
                                    If Cancelado <> EstaCancelado Then
                                    End If
                                    ' Runs only after a successful save, and on the reloaded
                                    ' record rather than the in-memory copy.
                                    Dim EstatusResultadoDeModificacion As Integer = m_ComprobanteBAL.SetEstatusDeComprobanteRespectoAZalrevik(m_ComprobanteInfo)
                                End If

                            Else
                                ' Counts SAT answers other than VIGENTE or CANCELADO; these
                                ' records are not saved.
                                NoEncontrados += 1
                            End If
                        End If
                    Next

                    ' Summary text built from the counters: SAT cancellations, invoices already
                    ' cancelled in the system before the check, and invoices the SAT did not find.
                    Dim StrMsgsgBox As String = "El proceso de validación ha finalizado, se encontraron: " & vbCrLf
                    StrMsgsgBox &= Cancelados.ToString & " comprobantes cancelados en SAT." & vbCrLf
                    StrMsgsgBox &= NoVigentes.ToString & " comprobantes cancelados en el Sistema." & vbCrLf
                    StrMsgsgBox &= NoEncontrados.ToString & " comprobantes NO encontrados en el SAT." & vbCrLf
                    StrMsgsgBox &= "Los comprobantes han sido actualizados en base a la información del SAT, de la siguiente manera: " & vbCrLf
                    StrMsgsgBox &= Cancelados.ToString & " comprobantes cancelados en SAT." & vbCrLf
                    StrMsgsgBox &= Cancelados.ToString & " comprobantes cancelados en el Sistema." & vbCrLf
                    ' Reached only when all ids completed; the early exits and the Catch fall
                    ' through and return the Boolean default, False.
                    Return True
                End If
            Catch ex As Exception

            Finally

            End Try

        End Function

        ''' <summary>
        ''' Writes the invoice as a PDF to the file path given in directorio, which is used as a
        ''' full file name both for a stored attachment and for the report export. It returns False
        ''' for a Nothing invoice, a swallowed exception, or a stored attachment name whose data is
        ''' Nothing. It returns True for a copied attachment or a finished export. It also returns
        ''' True without writing anything for version CBB or when the report data source has no
        ''' tables.
        ''' </summary>
        Public Overloads Function GenericPDF(ByVal m_ComprobanteInfo As CLS_ComprobanteInfo, ByVal CfdDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal directorio As String) As Boolean
            Dim m_ReportDocument As ReportDocument = Nothing
            Try
                If Not m_ComprobanteInfo Is Nothing Then
                    m_ReportDocument = New ReportDocument
                    Dim m_DiskFileDestinationOptions As DiskFileDestinationOptions = Nothing
                    Dim m_SerieInfo As CLS_SerieInfo
                    Dim CfdBAL As New CLS_ComprobanteBAL

                    ' CBB invoices skip series lookup and rendering entirely and go straight to
                    ' the True result.
                    If m_ComprobanteInfo.Version <> "CBB" Then
                        Dim mSerieBAL As New CLS_SerieBAL
                        m_SerieInfo = New CLS_SerieInfo
                        'Recuperando la serie
                        If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas Then
                            ' Issued invoices use their own folio series; received invoices always
                            ' use the fixed "Recibidas" series.
                            m_SerieInfo = mSerieBAL.GetSeriesBySerie(m_ComprobanteInfo.FolioSeries)
                        Else
                            m_SerieInfo = mSerieBAL.GetSeriesBySerie("Recibidas")
                        End If

                        Dim mCFD As DataSet

                        If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas Then
                            Dim fieldBAL As New CLS_FileFieldAttachmentBAL

                            ' The stored attachment is keyed by OperationBookId, "E", OperationId
                            ' and the "PDFFile" field; when it exists it is copied as-is and no
                            ' report is rendered.
                            If Not String.IsNullOrEmpty(fieldBAL.GetFileName(m_ComprobanteInfo.OperationBookId, "E", m_ComprobanteInfo.OperationId, "PDFFile")) Then
                                Dim PDFFromDB As Byte() = fieldBAL.GetFileData(m_ComprobanteInfo.OperationBookId, "E", m_ComprobanteInfo.OperationId, "PDFFile")

                                ' If a file name is registered but its bytes come back Nothing,
                                ' the function exits with False instead of rendering a report.
                                If PDFFromDB IsNot Nothing Then
                                    CLS_FileAccess.WriteFile(directorio, PDFFromDB)
                                    Return True
                                End If
                                Exit Function
                            End If

                        End If


                        ' The dataset drives both the template choice and the report data; with no
                        ' tables, nothing is exported.
                        mCFD = CfdBAL.GetReportDataSource(m_ComprobanteInfo, m_SerieInfo)

                        If mCFD IsNot Nothing AndAlso mCFD.Tables.Count > 0 Then
                            ' A matching print template selects the published report; without one
                            ' the invoice's own report is used. Both names are joined to
                            ' TempDirectory by plain concatenation, so that folder value must end
                            ' with a path separator.
                            Dim m_PrintInfo As CLS_PrintTemplateInfo = CfdBAL.GetComprobantePrintRule(m_ComprobanteInfo, m_SerieInfo, mCFD)
                            Dim ReportFileName As String = ""
                            If Not m_PrintInfo Is Nothing Then
                                Dim BpBAL As New CLS_PrintTemplateBAL
                                ReportFileName = gSystemConfig.TempDirectory + BpBAL.LookForRPTPublished(m_PrintInfo)
                            Else
                                ReportFileName = gSystemConfig.TempDirectory + CfdBAL.LookForRPTPublished(m_ComprobanteInfo)
                            End If

                            Dim ReportFolder As String = ""

                            ' Only issued invoices with missing values are saved before printing,
                            ' passing Date.MinValue; received invoices are never saved here.
                            If CfdBAL.FaltanValoresEnComprobante(m_ComprobanteInfo) Then
                                If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas Then
                                    CfdBAL.Save(m_ComprobanteInfo, Date.MinValue)
                                End If
                            End If
                            ' The report file must be loaded before its data source is set and
                            ' before the QR parameters are filled.
                            m_ReportDocument.Load(ReportFileName)
                            m_ReportDocument.SetDataSource(mCFD)
                            Dim mCfdBal As New CLS_ComprobanteBAL()
                            mCfdBal.LoadQRCodeParameters(m_ReportDocument, m_ComprobanteInfo)
                            m_DiskFileDestinationOptions = New DiskFileDestinationOptions()
                            m_DiskFileDestinationOptions.DiskFileName = directorio
                            m_ReportDocument.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                            ' The format is assigned twice; the later PortableDocFormat assignment
                            ' is the one in effect when Export runs.
                            m_ReportDocument.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                            m_ReportDocument.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions
                            m_ReportDocument.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                            m_ReportDocument.ExportOptions.DestinationOptions = m_DiskFileDestinationOptions
                            ' Export writes to DiskFileName, which is the directorio path itself.
                            m_ReportDocument.Export()
                            m_DiskFileDestinationOptions = Nothing
                            Dim mQrBal As New CLS_QRCodeBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                        End If
                    End If

                    Return True
                End If
            Catch ex As Exception

            Finally
                ' Runs on every exit, including the early Return and Exit Function, so the report
                ' engine resources are always released.
                If m_ReportDocument IsNot Nothing Then
                    m_ReportDocument.Close()
                    m_ReportDocument.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Uses Nothing as the group, which makes the overload below use the full project list
        ''' rather than one group.
        ''' </summary>
        Public Function SendPendingCFDByMail() As Boolean
            Return SendPendingCFDByMail(Nothing)
        End Function
        ''' <summary>
        ''' Collects pending received invoices from every configured project into one spreadsheet
        ''' and emails it to the administrators. It returns True only when a spreadsheet path was
        ''' built and the email call finished. When no project has pending rows, it returns the
        ''' default False without sending anything. Configuration and mail failures are rethrown
        ''' with a "SendPendingCFDByMail:" prefix.
        ''' </summary>
        Public Function SendPendingCFDByMail(ByVal MultiCompanyGroup As String) As Boolean
            Try
                Dim estuderBAL As New CLS_ClientConfiguration()
                Dim estuderInfo As CLS_EstuderConfigurationInfo = estuderBAL.GetConfig()

                If estuderInfo Is Nothing Then Throw New Exception("No se ha podido cargar la configuración del sistema (F5).")
                ' Throws when any of server, login or password is blank, or when the port is
                ' blank; the SSL setting is not checked.
                If Not (Not String.IsNullOrWhiteSpace(estuderInfo.SmtpServer) AndAlso Not String.IsNullOrWhiteSpace(estuderInfo.SmtpLogin) AndAlso Not String.IsNullOrWhiteSpace(estuderInfo.SmtpPass)) OrElse String.IsNullOrWhiteSpace(estuderInfo.SmtpPort) Then Throw New Exception("No se encuentra configurado un correo de salida (F5).")
                If String.IsNullOrWhiteSpace(estuderInfo.AdministratorEmail) Then Throw New Exception("No se encuentra configurado un correo de usuario administrador (F5).")

                Dim administratorsEmail As String() = estuderInfo.AdministratorEmail.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                Dim toAdministratorsEmail As New List(Of String)

                If administratorsEmail IsNot Nothing AndAlso administratorsEmail.Length > 0 Then
                    For Each administratorEmail As String In administratorsEmail
                        If CLS_Email.IsValidEmailAddress(administratorEmail) Then
                            toAdministratorsEmail.Add(administratorEmail)
                        End If
                    Next
                End If

                ' At least one valid address must remain or the whole send is aborted.
                If Not (toAdministratorsEmail.Count > 0) Then Throw New Exception("No se encuentra configurado un correo de usuario administrador válido (F5).")

                Dim m_MultiCompanyConfig As CLS_MultiCompanyConfigInfo = Nothing
                Dim m_ProjectsList As List(Of CLS_MultiCompanyConfigInfo.ProjectConfigInfo) = Nothing
                Dim isMultiCompanyConfig As Boolean = True

                ' A missing configuration or project list is replaced with empty objects so the
                ' lookup below can run without null checks.
                m_MultiCompanyConfig = CLS_MultiCompanyConfigInfo.LoadConfig()

                If m_MultiCompanyConfig Is Nothing Then
                    m_MultiCompanyConfig = New CLS_MultiCompanyConfigInfo()
                End If

                If m_MultiCompanyConfig.ProjectsConfigList Is Nothing Then
                    m_MultiCompanyConfig.ProjectsConfigList = New List(Of CLS_MultiCompanyConfigInfo.ProjectConfigInfo)
                End If

                If Not String.IsNullOrWhiteSpace(MultiCompanyGroup) Then
                    m_ProjectsList = m_MultiCompanyConfig.GetProyectsConfigList(MultiCompanyGroup)
                Else
                    m_ProjectsList = m_MultiCompanyConfig.GetProyectsConfigList
                End If

                isMultiCompanyConfig = True

                ' With no multi-company projects, falls back to one entry built from the company
                ' RFC and CONFIG.ProjectCode. It marks the run as single-company so the class's
                ' own ConnectionString is used below.
                If m_ProjectsList Is Nothing OrElse m_ProjectsList.Count <= 0 Then
                    Dim compañia As CLS_CompaniaInfo = (New CLS_CompaniaBAL).GetCompaniaInfo

                    If compañia Is Nothing Then Throw New Exception("No se encuentra configurado los datos de la compañia.")

                    If m_ProjectsList Is Nothing Then m_ProjectsList = New List(Of CLS_MultiCompanyConfigInfo.ProjectConfigInfo)
                    m_ProjectsList.Add(New CLS_MultiCompanyConfigInfo.ProjectConfigInfo() With {.RFC = compañia.Rfc, .ProjectId = CInt(CONFIG.ProjectCode)})
                    isMultiCompanyConfig = False
                End If

                Dim dsCFDPendientes As New DataSet()

                If m_ProjectsList IsNot Nothing AndAlso m_ProjectsList.Count > 0 Then
                    For Each ConfigItem As CLS_MultiCompanyConfigInfo.ProjectConfigInfo In m_ProjectsList
                        ' Each project has its own Try, so a failing project is logged and the
                        ' loop moves on to the next one.
                        Try
                            Dim ConexionStr As String = If(isMultiCompanyConfig, MOD_Funciones.GetProjectConnectionString(ConfigItem.ProjectId), ConnectionString)

                            If String.IsNullOrWhiteSpace(ConexionStr) Then Throw New Exception(String.Format("No se encontró la cadena de conexión del proyecto: {0}", ConfigItem.ProjectId))

                            Dim DAL As New CLS_ReceivedComprobanteBAL With {
                                .ConnectionString = ConexionStr
                            }

                            Using dt As DataTable = DAL.GetPendingCFD
                                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                                    ' Each table is named after the project's RFC; DataSet rejects
                                    ' a duplicate table name, so a second project with the same
                                    ' RFC throws here and is only logged.
                                    dt.TableName = ConfigItem.RFC
                                    dsCFDPendientes.Tables.Add(dt)
                                End If
                            End Using
                        Catch ex As Exception
                            CLS_EventLog.AppendToLogFile(String.Format("ValidaNET.SendPendingCFDByMail({0}): {1}", ConfigItem.RFC, ex.Message))
                        End Try
                    Next
                End If

                Dim sFilePath As String = Nothing

                Try
                    If dsCFDPendientes IsNot Nothing AndAlso dsCFDPendientes.Tables.Count > 0 Then
                        ' The spreadsheet goes into an eFactTMP folder under the current working
                        ' directory, created on first use.
                        sFilePath = System.IO.Path.Combine(Environment.CurrentDirectory, "eFactTMP")
                        If Not IO.Directory.Exists(sFilePath) Then
                            System.IO.Directory.CreateDirectory(sFilePath)
                        End If

                        ' The yyyyMMddHHmmssfff stamp, down to milliseconds, keeps names of
                        ' successive runs apart.
                        sFilePath = IO.Path.Combine(sFilePath, String.Format("CFDPENDIENTES_{0}.xls", (Now.ToString("yyyyMMddHHmmssfff"))))
                        CLS_Excel.Save2ExcelFile(dsCFDPendientes, IO.Path.GetDirectoryName(sFilePath), IO.Path.GetFileNameWithoutExtension(sFilePath))
                    End If
                Catch ex As Exception
                    ' A spreadsheet failure is only logged; sFilePath is already set, so the email
                    ' is still attempted, just without the attachment.
                    CLS_EventLog.AppendToLogFile(String.Format("ValidaNET.SendPendingCFDByMail: Error al obtener los comprobantes pendientes: {0}", ex.Message))
                Finally
                    ' The dataset is released whether or not the spreadsheet was written.
                    If dsCFDPendientes IsNot Nothing Then
                        dsCFDPendientes.Dispose()
                        dsCFDPendientes = Nothing
                    End If
                End Try

                Try
                    ' sFilePath is still Nothing only when no project returned pending rows, in
                    ' which case no mail is sent.
                    If sFilePath IsNot Nothing Then
                        Dim sMessage As String = "Estimado(a) administrador(a)," & vbCrLf
                        sMessage &= "Se le notifica que tiene facturas pendientes dentro del proceso de validación." & vbCrLf

                        Dim Attachments As List(Of String) = Nothing

                        ' The attachment and its extra sentence are added only if the spreadsheet
                        ' file actually exists.
                        If IO.Path.HasExtension(sFilePath) AndAlso IO.File.Exists(sFilePath) Then
                            Attachments = New List(Of String)
                            Attachments.Add(sFilePath)
                            sMessage &= "Así mismo se le adjunta un archivo de Excel con la información necesaria para que tome acción sobre esto."
                        End If

                        With estuderInfo
                            ' The SMTP login doubles as the sender address, and all valid
                            ' administrator addresses are recipients.
                            CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, String.Format("{0} - Recepción de Facturas.", "ValidaNET"), toAdministratorsEmail, "Facturas pendientes", sMessage, False, False, Attachments, .SmtpSSL)
                        End With


                        Return True
                    End If
                Catch ex As Exception
                    ' The outer Catch wraps this again, so callers see "SendPendingCFDByMail:
                    ' Error en el envío de correo: …".
                    Throw New Exception(String.Format("Error en el envío de correo: {0}", ex.Message))
                Finally
                    Try
                        ' File.Exists returns False for Nothing, so this does nothing when no
                        ' spreadsheet was built; deletion errors are ignored.
                        If IO.File.Exists(sFilePath) Then
                            IO.File.Delete(sFilePath)
                        End If
                    Catch

                    End Try
                End Try

            Catch ex As Exception
                Throw New Exception(String.Format("SendPendingCFDByMail: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Reloads the general configuration on every call and returns its EnableValInterna flag. A
        ''' missing configuration or a load error yields False.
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
        ''' Same pattern as above, returning the AdjustMessajes flag; it decides whether
        ''' ValInternaNH rewrites supplier messages and checks the PDF.
        ''' </summary>
        Public Function IsEnabledAdjustSupplierResponse() As Boolean
            Try
                Dim pCfg As CLS_TorlaTia_Info.GeneralConfig = CLS_TorlaTia_Info.LoadConfig()

                If pCfg IsNot Nothing Then
                    Return pCfg.AdjustMessajes
                End If
            Catch
                'Se usa el valor por defecto que es False
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Same pattern, returning the PdfSearchTextInImages flag.
        ''' </summary>
        Public Function IsEnabledPdfSearchTextInImages() As Boolean
            Try
                Dim pCfg As CLS_TorlaTia_Info.GeneralConfig = CLS_TorlaTia_Info.LoadConfig()

                If pCfg IsNot Nothing Then
                    Return pCfg.PdfSearchTextInImages
                End If
            Catch
                'Se usa el valor por defecto que es False
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Removes the XML and PDF copies that sit under an FTP\RfcEmisor subfolder next to the
        ''' input file.
        ''' </summary>
        Public Sub DeleteFtpFiles(ByVal InputPath As String, ByVal RfcEmisor As String)
            Try
                ' For InputPath C:\in\A1.xml and RFC ABC this builds C:\in\FTP\ABC\A1.XML.
                Dim XmlPath As String = String.Format("{0}.XML", IO.Path.Combine(IO.Path.GetDirectoryName(InputPath), "FTP", RfcEmisor, IO.Path.GetFileNameWithoutExtension(InputPath)))
                'Clean the output folder
                If IO.File.Exists(XmlPath) Then
                    IO.File.Delete(XmlPath)
                End If
            Catch
            End Try

            Try
                ' Kept in its own Try so a failed XML deletion does not stop the PDF deletion.
                Dim PdfPath As String = String.Format("{0}.PDF", IO.Path.Combine(IO.Path.GetDirectoryName(InputPath), "FTP", RfcEmisor, IO.Path.GetFileNameWithoutExtension(InputPath)))
                'Clean the output folder
                If IO.File.Exists(PdfPath) Then
                    IO.File.Delete(PdfPath)
                End If
            Catch
            End Try

        End Sub

        ''' <summary>
        ''' Checks a received-invoice row and rewrites its ResultMessage in place. It reads the
        ''' CfdFileName, IsValid, CFDXMLString, Version, EmisorRFC, NUM_DOC and ResultMessage
        ''' columns. File checks run in the Try; the Finally always computes a reason code, removes
        ''' the FTP copies on file problems and sets the supplier message. It runs even after the
        ''' early Exit Function calls.
        ''' </summary>
        Public Function ValInternaNH(ByRef CfdRow As DataRow) As Boolean
            Dim ValidaNHEnabled As Boolean = False
            ' With these starting values only the MM business rule can run; the FI branch needs
            ' EnabledFI to be True.
            Dim EnabledMM As Boolean = True
            Dim EnabledFI As Boolean = False

            Dim HasClientRuleMM As Boolean = False
            Dim HasClientRuleFI As Boolean = False
            Dim IsValidMM As Boolean = True
            Dim IsValidFI As Boolean = True
            Dim FilesError As Boolean = False
            ' Starts True so rows that skip the PDF check are not treated as missing a PDF.
            Dim PDFExists As Boolean = True
            Try
                ' The PDF is checked only when message adjustment is on, ActivarFTP is set and the
                ' file name has a folder; the PDF must share the XML's name in that folder.
                If IsEnabledAdjustSupplierResponse() Then
                    Dim pdfDir As String = System.IO.Path.GetDirectoryName(CfdRow.Item("CfdFileName").ToString)

                    If ActivarFTP AndAlso Not String.IsNullOrWhiteSpace(pdfDir) Then
                        Dim xmlName As String = IO.Path.GetFileNameWithoutExtension(CfdRow.Item("CfdFileName"))
                        Dim pdfPath As String = String.Format("{0}.pdf", IO.Path.Combine(pdfDir, xmlName))

                        PDFExists = IO.File.Exists(pdfPath)

                        If PDFExists Then
                            Try
                                ' The text is read only to prove the PDF opens; the second reader
                                ' is tried when the first throws, and FilesError is set only if
                                ' both fail.
                                Try
                                    LORVAVEX.PDFREADER.PdfReader.GetPdfText(pdfPath)
                                Catch
                                    CLS_PdfReader.GetPdfText(pdfPath)
                                End Try
                            Catch ex As Exception
                                FilesError = True
                            End Try

                            ' Exit Function still runs the Finally, which turns FilesError into
                            ' the FILES_ERROR reason and deletes the FTP copies.
                            If FilesError Then Exit Function
                        Else
                            PDFExists = False
                            Exit Function
                        End If
                    End If
                End If

                If EnabledMM = True OrElse EnabledFI = True Then
                    ' The internal-validation switch is read only when one of the rules is on;
                    ' otherwise it stays False and no business-rule message is written.
                    ValidaNHEnabled = IsEnabledValInternaNH()
                End If

                ' CBool throws for a DBNull or non-Boolean IsValid; that exception is rethrown
                ' from the Catch with the ValInternaNH prefix.
                If CBool(CfdRow.Item("IsValid")) Then
                    If ValidaNHEnabled AndAlso (EnabledMM = True OrElse EnabledFI = True) Then
                        Dim xLoadedCfd = LoadComprobante2(CfdRow.Item("CFDXMLString"), CfdRow.Item("Version"))
                        ' Only comprobantes whose tipoDeComprobante is 0 or 1 go on to the
                        ' supplier rules.
                        If xLoadedCfd IsNot Nothing AndAlso (xLoadedCfd.tipoDeComprobante = 0 OrElse xLoadedCfd.tipoDeComprobante = 1) Then
                            Dim xpath As String = IO.Path.GetDirectoryName(CfdRow.Item("CfdFileName"))
                            Dim xfilename As String = IO.Path.GetFileNameWithoutExtension(CfdRow.Item("CfdFileName"))
                            Dim xpdfpath As String = String.Format("{0}.pdf", IO.Path.Combine(xpath, xfilename))

                            If IO.File.Exists(xpdfpath) Then
                                Dim boProveedorBal As New CLS_SupplierBAL
                                Dim gpFiltro As New CLS_SupplierInfo With {
                                    .RFC = CfdRow("EmisorRFC").ToString
                                }

                                ' The first supplier matching the emisor RFC is used; an unknown
                                ' supplier throws, and that message is rethrown by the Catch.
                                Dim varProveedor As List(Of CLS_SupplierInfo) = boProveedorBal.FindBy(gpFiltro)

                                If varProveedor IsNot Nothing AndAlso varProveedor.Count > 0 Then
                                    gpFiltro = varProveedor(0)
                                Else
                                    Throw New Exception(String.Format("Proveedor <{0}> No registrado en el sistema de validación. No es posible validar las reglas de negocio.", gpFiltro.RFC))
                                End If

                                If EnabledMM = True Then
                                    ' A plain substring test, so a ValInterna value such as
                                    ' "MM,FI" turns on both rules.
                                    If gpFiltro.ValInterna.Contains("MM") Then
                                        ' The MM rule passes when at least one account number is
                                        ' found in the PDF; the outcome is recorded against the
                                        ' row's NUM_DOC.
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
                ' Only exceptions whose message contains FILES_ERROR are absorbed; any other is
                ' rethrown after the Finally has run.
                FilesError = ex.Message.Contains("FILES_ERROR")

                If Not FilesError Then
                    Throw New Exception(String.Format("ValInternaNH: {0}", ex.Message))
                End If
            Finally
                ' Reason precedence: PDF_NOT_EXISTS overrides FILES_ERROR. The SAT message is
                ' classified only when neither applies, and a SHA followed by digits wins over
                ' CANCELADO EN SAT when both appear.
                Dim ReasonCod As String = String.Empty
                If FilesError Then
                    ReasonCod = "FILES_ERROR"
                End If

                If Not PDFExists Then
                    ReasonCod = "PDF_NOT_EXISTS"
                End If

                ' Rejected files are removed from the FTP folder so the supplier's submission is
                ' not kept.
                If FilesError OrElse Not PDFExists Then
                    Me.DeleteFtpFiles(CfdRow.Item("CfdFileName"), CfdRow.Item("EmisorRFC"))
                End If

                ' With an empty ResultMessage, no fiscal reason is set and the original message
                ' stays.
                If (Not String.IsNullOrWhiteSpace(CfdRow.Item("ResultMessage").ToString()) AndAlso Not FilesError AndAlso PDFExists) Then
                    Dim SATMessage As String = CfdRow.Item("ResultMessage").ToString().Trim

                    ' A blank or False IsValid gives NO_VALIDO; a valid row matching neither
                    ' pattern leaves the reason empty and the message unchanged.
                    If Not String.IsNullOrWhiteSpace(CfdRow.Item("IsValid").ToString()) AndAlso CBool(CfdRow.Item("IsValid")) = True Then
                        If SATMessage.Contains("CANCELADO EN SAT") Then
                            ReasonCod = "CANCELADO"
                        End If

                        Dim pattern As Regex = New Regex("SHA\d+")

                        If pattern.IsMatch(SATMessage.Trim) Then
                            ReasonCod = "VALIDO"
                        End If
                    Else
                        ReasonCod = "NO_VALIDO"
                    End If

                End If

                ' Reason codes not listed here, including an empty one, leave ResultMessage as it
                ' was.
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

                ' Applied after the fiscal message, so a failed MM rule replaces a VALIDO message
                ' with a rejection and also deletes the FTP copies.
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
        ''' Delegates to the two-argument overload, passing 0 as its second argument.
        ''' </summary>
        Public Function PdfGetAccountNumbers(ByVal PdfPath As String) As List(Of String)
            Return PdfGetAccountNumbers(PdfPath, 0)
        End Function

    End Class
End Namespace
