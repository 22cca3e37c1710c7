' Exposes business methods for vouchers, most of which pass straight through to the shared
' m_ComprobanteDAO field. GetReporteFacRec rebuilds the stored "received invoices" report
' definition: it takes the base query that the configuration selects, inserts the year/month or
' user/date-range filter clause, attaches matching question prompts and saves the report.
' GetListaUUIDsFact turns the non-payment rows of a table into a quoted UUID list. GetCfdiStatus
' queries the CFDI status SOAP service and parses the XML reply into a status object, retrying
' once with an integer total. The validation wrappers rethrow failures prefixed with their method
' name.
Imports System.IO
Imports CFDILIB = NASAKFDIv40
Imports CFDiLib33 = NASAKFDIv33
Imports Serializer = CFDlibSerializer
Imports SATCFDi = LORVAVEX.PROCNASA.BusinessLayer
Imports System.ServiceModel
Imports NTLOCAL = MinetraLogic
Imports System.Linq
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Windows.Forms

Imports LORVAVEX.MINETRA.CoreFoundation.BO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer

    Partial Public Class CLS_ComprobanteBAL

#Region "Digitalizador"
        ''' <summary>
        ''' TipoBusqueda 0 filters by year and month; 1 filters by user and a date range. The return
        ''' value is the saved report id converted to text, or Nothing when the report ends up with
        ''' no positive Id or an exception occurs.
        ''' </summary>
        Public Function GetReporteFacRec(TipoBusqueda As Integer) As String
            Try
                'Obtengo si es NET_Valida
                Dim configurationBAL As New CLS_GeneralConfigBAL
                Dim configurationInfo = configurationBAL.LoadGeneralConfiguracion

                Dim rptBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                Dim ReportName As String = "ValidaNET_FacturasRecibidas"
                Dim rptInfo = rptBAL.GetReport(ReportName)

                Dim ArrQuery() As String = {" AND(YEAR(CR.INVOICEDATE)=@ANIO AND MONTH(CR.INVOICEDATE)=@MES)",
                                            " and CR.InvoiceDate>=CONVERT(DATETIME,@FHAINI,103) and CR.InvoiceDate<=CONVERT(DATETIME,@FHAFIN,103) and CR.USUARIO = (CASE WHEN @USUARIO = 'Todos' THEN CR.USUARIO ELSE @Usuario END) ORDER BY CR.InvoiceDate"}

                Dim sqlActual As String = ""
                Dim sqlNew As String = ""
                Dim _sql As String = ""
                If rptInfo IsNot Nothing Then
                    ' The whole statement is uppercased and then both uppercased filter clauses
                    ' are removed, leaving the bare base query so it can be compared with the DAO
                    ' query.
                    sqlActual = rptInfo.SQLStatement.ToString().ToUpper().Replace(ArrQuery(0).ToString().ToUpper, "").Replace(ArrQuery(1).ToString().ToUpper, "")
                End If

                ' The configuration flag selects which base query the DAO supplies, so switching
                ' the flag replaces the stored query on the next call.
                If configurationInfo.IsDigitalizadorValidaNET Then
                    sqlNew = m_ComprobanteDAO.QueryDitalizador().ToUpper()
                Else
                    sqlNew = m_ComprobanteDAO.QueryNormal().ToUpper()
                End If

                ' The two texts differ only in surrounding whitespace when they match, so either
                ' way _sql ends up holding the current base query.
                If sqlActual.Trim() = sqlNew.Trim() Then
                    _sql = sqlActual
                Else
                    _sql = sqlNew
                End If

                ' String.Format puts the chosen clause into the base query's {0} placeholder. For
                ' a TipoBusqueda other than 0 or 1, sqlNew keeps the unformatted base query.
                If TipoBusqueda = 0 Then
                    sqlNew = String.Format(_sql.ToString(), ArrQuery(0).ToString().ToUpper())
                ElseIf TipoBusqueda = 1 Then
                    sqlNew = String.Format(_sql.ToString(), ArrQuery(1).ToString().ToUpper())
                End If

                ' A missing report, or one without a positive Id, is replaced by a fresh
                ' definition that Save will create.
                If rptInfo Is Nothing OrElse rptInfo.Id <= 0 Then
                    rptInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo()
                End If

                With rptInfo
                    .Name = ReportName
                    .Description = ReportName
                    .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Query
                    .SQLStatement = sqlNew
                    'answers
                    Dim answers As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
                    ' The first two question objects are reused by both search types: for 0 they
                    ' hold @ANIO and @MES with lookup help, and for 1 they hold @USUARIO and
                    ' @FHAINI.
                    Dim answeraño As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo()
                    Dim answermes As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo()
                    Dim AnswerFhaIni As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo()
                    Dim AnswerFhaFin As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo()
                    'answer a
                    With answeraño
                        If TipoBusqueda = 0 Then

                            .FilterName = "@ANIO"
                            .FilterPrompt = "AÑO"
                            .FieldType = "TEXTO"
                            .CompareOperator = "Igual a"
                            .HelpId = CoreFoundation.eBook.BusinessLayer.DefaultBooks.Country.GetOrCreateHelp()
                            .Obligatorio = True
                        ElseIf TipoBusqueda = 1 Then

                            .FilterName = "@USUARIO"
                            .FilterPrompt = "USUARIO"
                            .FieldType = "TEXTO"
                            .CompareOperator = "Igual a"
                            .Obligatorio = True
                        End If
                    End With
                    answers.Add(answeraño)
                    'answer b
                    With answermes
                        If TipoBusqueda = 0 Then

                            .FilterName = "@MES"
                            .FilterPrompt = "MES"
                            .FieldType = "TEXTO"
                            .CompareOperator = "Igual a"
                            .HelpId = CoreFoundation.eBook.BusinessLayer.DefaultBooks.State.GetOrCreateHelp()
                            .Obligatorio = True
                        ElseIf TipoBusqueda = 1 Then

                            .FilterName = "@FHAINI"
                            .FilterPrompt = "FECHA INICIAL"
                            .FieldType = "FECHA"
                            .CompareOperator = "Igual a"
                            .Obligatorio = True
                        End If
                    End With
                    answers.Add(answermes)
                    ' Only the date-range search needs a third question, the end date @FHAFIN.
                    If TipoBusqueda = 1 Then
                        With AnswerFhaFin

                            .FilterName = "@FHAFIN"
                            .FilterPrompt = "FECHA FIN"
                            .FieldType = "FECHA"
                            .CompareOperator = "Igual a"
                            .Obligatorio = True
                        End With
                        answers.Add(AnswerFhaFin)
                    End If
                    Dim id As Integer
                    ' Saving happens only when ActualizarPorChk is set; otherwise id stays 0.
                    If rptInfo.ActualizarPorChk Then
                        id = rptBAL.Save(rptInfo, answers)
                    End If

                    ' An existing report that was not saved returns "0" here, because id was never
                    ' assigned.
                    If rptInfo.Id > 0 Then
                        Return id
                    End If
                End With
            Catch ex As Exception
                ' Errors are shown to the user instead of being thrown, and the function then
                ' returns Nothing.
                MessageBox.Show($"GetReporteFacRec: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' Builds a comma-separated UUID list from every row whose FOLIOSERIES is not "PAG".
        ''' Example: UUIDs A and B give ''A'',''B'', and wrapping gives '''A'',''B'''. The doubled
        ''' quotes let the list sit inside a quoted SQL string. An empty table gives ''.
        ''' </summary>
        Public Function GetListaUUIDsFact(dt As DataTable) As String
            Try
                'separo si es factura o pago
                Dim dtPagos As New List(Of DataRow)
                Dim UUIDsFac As String = String.Empty
                For Each row As DataRow In dt.Rows
                    ' Payment rows are set aside and left out of the UUID list.
                    If row("FOLIOSERIES").ToString() = "PAG" Then
                        dtPagos.Add(row)
                    Else
                        'Es una factura
                        If UUIDsFac = String.Empty Then
                            UUIDsFac = $"''{row("UUID").ToString()}''"
                        Else
                            UUIDsFac += $",''{row("UUID").ToString()}''"
                        End If
                    End If
                Next
                UUIDsFac = $"'{UUIDsFac}'"
                Return UUIDsFac
            Catch ex As Exception
                MessageBox.Show($"{ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' Passes both search-parameter arrays to the DAO unchanged; MetodoBusqueda decides there
        ''' which one applies.
        ''' </summary>
        Public Function GetPagoFacturasPUE(ByVal MetodoBusqueda As Integer,
                                           ByVal dt As DataTable,
                                           ByVal dt2 As DataTable,
                                           ByVal Buq_AnioxMes() As String,
                                           ByVal Buq_User_Fechas() As String) As DataTable
            Return m_ComprobanteDAO.GetPagoFacturasPUE(MetodoBusqueda,
                                                       dt,
                                                       dt2,
                                                       Buq_AnioxMes,
                                                       Buq_User_Fechas)
        End Function
        Public Function RemoverSeriePago(ByVal dt As DataTable,
                                         ByVal dtPagos As DataTable) As DataTable
            Return m_ComprobanteDAO.RemoverSeriePago(dt,
                                                     dtPagos)
        End Function
        ''' <summary>
        ''' The lookup is by UUID within the given book.
        ''' </summary>
        Public Function GetComprobante2(ByVal UUID As String, ByVal BookId As Integer) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobante2(UUID, BookId)
        End Function
        Public Function GetComprobanteByNum_DocFecha(ByVal Num_Doc As String, ByVal FechaAlta As Date) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobanteByNum_DocFecha(Num_Doc, FechaAlta)
        End Function
        ''' <summary>
        ''' DAO failures are rethrown as a new exception carrying only the original message prefixed
        ''' with this method's name; the other validation wrappers below do the same.
        ''' </summary>
        Public Function FolioRepetidoMensual(ByVal FolioNumber As String, ByVal Fecha As Date) As Boolean
            Dim _ComprobanteRepetido As Boolean = False
            Try
                _ComprobanteRepetido = m_ComprobanteDAO.FolioRepetidoBMensual(FolioNumber, Fecha)
            Catch ex As Exception
                Throw New Exception($"FolioRepetidoMensual: {ex.Message}")
            End Try
            Return _ComprobanteRepetido
        End Function
        Public Function UniqueUUIDBMes(ByVal UUID As String, ByVal Fecha As Date) As Boolean
            Dim _ComprobanteRepetido As Boolean = False
            Try
                _ComprobanteRepetido = m_ComprobanteDAO.UniqueUUIDBMes(UUID, Fecha)
            Catch ex As Exception
                Throw New Exception($"UniqueUUIDBMes: {ex.Message}")
            End Try
            Return _ComprobanteRepetido
        End Function
        Public Function ValidFolioSerie(ByVal FolioSerie As String) As DataTable
            Dim dt As DataTable = Nothing
            Try
                dt = m_ComprobanteDAO.ValidFolioSerie(FolioSerie)
            Catch ex As Exception
                Throw New Exception($"ValidFolioSerie: {ex.Message}")
            End Try
            Return dt
        End Function
        ''' <summary>
        ''' Returns the DAO's integer result for the purchase order in the named book without any
        ''' wrapping.
        ''' </summary>
        Public Function ValidarOC(ByVal OrdenCompra As String, ByVal BookName As String) As Integer
            Return m_ComprobanteDAO.ValidarOC(OrdenCompra, BookName)
        End Function

#End Region
        Public Function UniqueUUIDSerie(ByVal UUID As String, ByVal TabEnc As String) As Boolean
            Dim _ComprobanteRepetido As Boolean = False
            Try
                _ComprobanteRepetido = m_ComprobanteDAO.UniqueUUIDSerie(UUID, TabEnc)
            Catch ex As Exception
                Throw New Exception($"UniqueUUIDSerie: {ex.Message}")
            End Try
            Return _ComprobanteRepetido
        End Function
        ''' <summary>
        ''' Shared, so it needs no DAO instance; the service URL comes from application settings.
        ''' </summary>
        Public Shared Function GetCfdiStatus(RfcEmisor As String, RfcReceptor As String, Total As Double, UUID As String) As CLS_CFDiStatusInfo
            Try
                Dim WsUrl As String = My.Settings.ConsultaCFDI_ConsultaCFDIService

                Dim WsService As New SATCFDi.CLS_WebService.SOAP(WsUrl)
                Dim Request As New SATCFDi.CLS_WebService.SOAP.WsRequestInfo With {
                .SoapAction = "http://tempuri.org/IConsultaCFDIService/Consulta",
                .MethodName = "Consulta",
                .Params = New Generic.Dictionary(Of String, String)
                }
                With Request.Params
                    ' The printed-expression parameter carries the issuer RFC (re), receiver RFC
                    ' (rr), total (tt) and UUID (id), wrapped in CDATA so the ampersands survive
                    ' inside the SOAP body. Total is formatted with the current culture.
                    .Add("expresionImpresa", $"<![CDATA[?re={RfcEmisor.Trim()}&rr={RfcReceptor.Trim()}&tt={Total}&id={UUID.Trim()}]]>")
                End With

                Dim Response = WsService.Invoke(Request)
                ' An empty reply is treated as "no status" and returns Nothing without an error.
                If Response Is Nothing OrElse String.IsNullOrWhiteSpace(Response.ResponseString) Then
                    Return Nothing
                End If
                If Response.ResponseExceptionInfo IsNot Nothing Then
                    ' Service faults become exceptions; the outer Catch adds the "GetCfdiStatus:"
                    ' prefix.
                    Throw New Exception($"{Response.ResponseExceptionInfo.Status}. {Response.ResponseExceptionInfo.Message}")
                End If

                Dim StatusTable As DataTable
                Dim CfdiStatus As CLS_CFDiStatusInfo

                CfdiStatus = Nothing
                'leer xml
                Using ds As New DataSet
                    Using sr As New StringReader(Response.ResponseString)
                        ' ReadXml infers tables from element names, so the reply's ConsultaResult
                        ' element becomes a table whose columns are its child fields.
                        ds.ReadXml(sr)
                    End Using
                    Dim _tableName As String = "ConsultaResult"
                    If ds IsNot Nothing AndAlso ds.Tables.Contains(_tableName) Then
                        StatusTable = ds.Tables(_tableName)
                        ' Only the first result row is read; each missing or DBNull cell becomes
                        ' an empty string.
                        If StatusTable.Rows.Count > 0 Then
                            CfdiStatus = New CLS_CFDiStatusInfo
                            With CfdiStatus
                                .RfcEmisor = RfcEmisor
                                .RfcReceptor = RfcReceptor
                                .Total = Total
                                .UUID = UUID
                                .CodigoEstatus = GetStringFromCell(StatusTable.Rows(0).Item("CodigoEstatus"))
                                .EsCancelable = GetStringFromCell(StatusTable.Rows(0).Item("EsCancelable"))
                                .Estado = GetStringFromCell(StatusTable.Rows(0).Item("Estado"))
                                .EstatusCancelacion = GetStringFromCell(StatusTable.Rows(0).Item("EstatusCancelacion"))
                            End With
                        End If
                    End If
                End Using
                If CfdiStatus Is Nothing OrElse String.IsNullOrEmpty(CfdiStatus.Estado) Then
                    ' When no state came back and the total has decimals, the query is retried
                    ' once with the total converted by CInt. Example: 1234.56 becomes 1235, and
                    ' 2.5 becomes 2 because of banker's rounding. The retried total is whole, so
                    ' the recursion stops after one level, and the returned object carries the
                    ' rounded total.
                    If Total <> CInt(Total) Then
                        Return GetCfdiStatus(RfcEmisor, RfcReceptor, CInt(Total), UUID)
                    End If
                    Return CfdiStatus
                End If
                ' When the service reports the expression as invalid but still returns a
                ' cancellation status, Estado is cleared so callers see no definite state.
                If CfdiStatus.CodigoEstatus.Contains("La expresión impresa proporcionada no es válida") Then
                    If Not String.IsNullOrEmpty(CfdiStatus.EstatusCancelacion) Then
                        CfdiStatus.Estado = ""
                    End If
                End If
                Return CfdiStatus
            Catch ex As Exception
                Throw New Exception($"GetCfdiStatus: {ex.Message}")
            End Try

        End Function
        ''' <summary>
        ''' Normalizes DataRow cells, mapping DBNull and Nothing to "" so string checks such as
        ''' IsNullOrEmpty and Contains work on the result.
        ''' </summary>
        Public Shared Function GetStringFromCell(cellData As Object) As String
            If IsDBNull(cellData) OrElse IsNothing(cellData) Then
                Return ""
            End If
            Return cellData.ToString()
        End Function
        ''' <summary>
        ''' Returns a DataSet, which may hold more than one table, for the client RFC in the given
        ''' eBook database.
        ''' </summary>
        Public Function GetComprobantesEmitidos33ConPagos(ByVal ClientRFC As String, ByVal EbookDataBase As String) As DataSet
            Return m_ComprobanteDAO.GetComprobantesEmitidos33ConPagos(ClientRFC, EbookDataBase)
        End Function
        ''' <summary>
        ''' Looks up related documents by RFC, UUID, folio number and series.
        ''' </summary>
        Public Function GetComprobantesDocumentRelation(ByVal RFC As String, ByVal UUID As String,
                                                     ByVal FolioNumber As Decimal, ByVal Serie As String) As DataSet

            Return m_ComprobanteDAO.GetComprobantesDocumentRelation(RFC, UUID, FolioNumber, Serie)

        End Function
        ''' <summary>
        ''' Single-table counterpart to the method above, for the same client and database.
        ''' </summary>
        Public Function GetComprobantesEmitidosCliente(ByVal ClientRFC As String, ByVal EbookDataBase As String) As DataTable
            Return m_ComprobanteDAO.GetComprobantesEmitidosCliente(ClientRFC, EbookDataBase)
        End Function
    End Class

End Namespace
