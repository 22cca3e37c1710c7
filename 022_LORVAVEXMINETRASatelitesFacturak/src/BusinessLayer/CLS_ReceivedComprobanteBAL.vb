' Business-layer operations for received invoices: one-time setup routines, PDF generation, saving
' and lookup of received records, and a daily email report. The setup routines (VerifySerieRECPAG,
' VerifySeriePAG, VerifyReceivedCFDRows, CreateRecividasDatosExtraView, VerificaCicloDeFirmas,
' VerifyMailTemplate, Addcolumns) mostly look up a catalog item by a fixed key or name and create
' it only when it is absent, so they can be called repeatedly. Instance work goes through one
' CLS_ReceivedComprobanteDAO created in the constructor, whose connection string the
' ConnectionString property keeps in step. GetComprobantePDF needs TempPath set first; it fills a
' Crystal Reports document, exports it to a temporary PDF and returns the bytes. The shared
' reporting path runs SendReceivedReport, then GetMultiCompanyReceivedData (one table per
' configured project), then generarExcel, and mails the workbook.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.MOD_General
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports CrystalDecisions.CrystalReports.Engine
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports System.Text
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports System.Drawing.Imaging
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Drawing

Namespace BusinessLayer


    ''' <summary>
    ''' Holds the constants that name the received-invoice book, series, views, templates and
    ''' signature-cycle keys, plus the methods that create those items and serve received documents;
    ''' most members are instance methods sharing ReceivedComprobanteDAL, while the reporting
    ''' members are Shared and use no instance state.
    ''' </summary>
    Public Class CLS_ReceivedComprobanteBAL

        ''' <summary>
        ''' Book that received records live in; SaveComprobanteCBB attaches files to it,
        ''' VerificaCicloDeFirmas requires it to exist before doing anything, and Addcolumns alters
        ''' its header table.
        ''' </summary>
        Public Const BookName As String = "eFact_ReceivedCFD"
        ''' <summary>
        ''' Series name for ordinary received invoices; the setup methods turn it into the book name
        ''' "eFact_SRecibidas09" through the pattern "eFact_S{0}09".
        ''' </summary>
        Public Const DefaultSerie As String = "Recibidas"
        ''' <summary>
        ''' Series used by VerifySerieRECPAG; the "eFact_S{0}09" pattern turns it into
        ''' "eFact_SRECPAG09", the same text as BookNamePagos below.
        ''' </summary>
        Public Const RECPAGSerie As String = "RECPAG"
        ''' <summary>
        ''' Series saved by VerifySeriePAG; its book name through the same pattern is
        ''' "eFact_SPAG09".
        ''' </summary>
        Public Const PAGSerie As String = "PAG"
        ''' <summary>
        ''' Used by CreateRecividasDatosExtraView both as the new view's description and as the key
        ''' for finding an existing template of that name.
        ''' </summary>
        Public Const DefaultViewName As String = "eFact_RecibidasView"
        Public Const DefaultViewName1 As String = "eFact_RECPAGView" '18082010 Parametrizar el nombre de la vista.
        Public Const BookNamePagos As String = "eFact_SRECPAG09"
        'Constantes del módulo de importación de xml
        Public Const ImportResultSupplierTemplate As String = "ResultSupplierEmail"
        ''' <summary>
        ''' Name of the email template VerifyReceivedCFDRows creates for the administrator summary;
        ''' the supplier template name is on the line above.
        ''' </summary>
        Public Const ImportResultAdminTemplate As String = "ResultAdminEmail"
        ''' <summary>
        ''' Name under which VerifyReceivedCFDRows looks up, and if needed creates, the SQL report
        ''' over the DBIMPORTCFDXML table.
        ''' </summary>
        Public Const ImportReport As String = "ReporteDeImportacion"

        ''' <summary>
        ''' Created once in the constructor and used by the instance lookups; several methods below
        ''' instead build their own CLS_ReceivedComprobanteDAO, and those do not get this object's
        ''' ConnectionString.
        ''' </summary>
        Private ReceivedComprobanteDAL As CLS_ReceivedComprobanteDAO

#Region "Link al Ciclo de firmas"
        ''' <summary>
        ''' Key of the signature cycle that VerificaCicloDeFirmas fetches and saves; the group, user
        ''' and subset keys below are looked up the same way, so a second run edits the records it
        ''' finds instead of starting from blank objects.
        ''' </summary>
        Public Const ClaveCicloDeFirmas As String = "FacturasRecibidas"
        ''' <summary>
        ''' Keys of the three signer groups, saved with OrdenJerarquico 1, 2 and 3 respectively.
        ''' </summary>
        Public Const ClaveGrupoFirmante1 As String = "GrupoFBajo"
        Public Const ClaveGrupoFirmante2 As String = "GrupoFMedio"
        Public Const ClaveGrupoFirmante3 As String = "GrupoFAlto"
        ''' <summary>
        ''' Lookup keys for the two signer users; they match the IdUsuario values 2 and 1 set in
        ''' VerificaCicloDeFirmas, and no user is attached to the third group.
        ''' </summary>
        Public Const ClaveUsuarioFirmante1 As String = "2"
        Public Const ClaveUsuarioFirmante2 As String = "1"
        ''' <summary>
        ''' Keys of the signed-document subsets; VerificaCicloDeFirmas saves the Generales, Firmadas
        ''' and PorFirmar ones, each backed by a report built for the cycle.
        ''' </summary>
        Public Const ClaveSubConjuntoFirmasFacturasRecibidas As String = "FirmasFacturasRecibidas"
        Public Const ClaveSubConjuntoFirmasFacturasRecibidasGenerales As String = "FirmasFacturasGenerales"
        Public Const ClaveSubConjuntoFirmasFacturasRecibidasFirmadas As String = "FirmasFacturasFirmadas"
        Public Const ClaveSubConjuntoFirmasFacturasRecibidasPorFirmar As String = "FirmasFacturasPorFirmar"
#End Region


        ''' <summary>
        ''' Fallback copy of the connection string, read only when ReceivedComprobanteDAL is
        ''' Nothing; because the constructor always creates the DAO, the getter in practice returns
        ''' the DAO's value.
        ''' </summary>
        Private m_ConnectionString As String
        ''' <summary>
        ''' Setting this writes both the local field and the DAO, and the PDF methods pass the value
        ''' on to the CLS_SerieBAL and CLS_ComprobanteBAL they create, so it must be set before
        ''' those calls.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                If ReceivedComprobanteDAL IsNot Nothing Then
                    Return ReceivedComprobanteDAL.ConnectionString
                Else
                    Return m_ConnectionString
                End If
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
                If ReceivedComprobanteDAL IsNot Nothing Then
                    ReceivedComprobanteDAL.ConnectionString = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Folder where GetComprobantePDF writes and then deletes its temporary PDF; an empty or
        ''' unset value makes both overloads throw before any database access.
        ''' </summary>
        Private m_TempPath As String
        Public Property TempPath() As String
            Get
                Return m_TempPath
            End Get
            Set(ByVal value As String)
                m_TempPath = value
            End Set
        End Property

        ''' <summary>
        ''' Creates the DAO up front so that ConnectionString assignments made after construction
        ''' reach it.
        ''' </summary>
        Public Sub New()
            ReceivedComprobanteDAL = New CLS_ReceivedComprobanteDAO()
        End Sub
        '15.08.12 Nuevo catalogo para el caso de importación de Recibidos XML Para poder dar de alta todas las series 
        'separadamente para cada uno de ellos como lo demanda el PAC
        Public Function VerifySerieRECPAG() As Boolean
            ' Ensures the RECPAG series and its book exist: it picks an operation type from the
            ' received-direction catalog, builds a series with fixed approval data and one folio
            ' block, then either saves the series (creating the book) or, when the book already
            ' exists, only runs CheckFields on it; any error is logged and rethrown.
            Try
                ' 31.05.2011 ¿Hay otras facturas recibidas importadas por otras vias? En la BI CFDRCV no sucede. ¿Se haran por otras vias?
                ' Por el momento solo se consideran las tres vias indicadas.
                ' Verificar primero que existen las series asociadas.


                Dim TipoDeComprobanteInfo As New CLS_TipoComprobanteInfo()
                ' The catalog query is filtered only by direction, so the list holds every
                ' received-direction document type in whatever order FindBy returns them.
                TipoDeComprobanteInfo.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                Dim TipoDeComprobanteDAL As New CLS_TipoComprobanteDAO

                Dim ListaTipoComprobantes As List(Of CLS_TipoComprobanteInfo) 'Para poder grabar Serie Comprobante Recibidos

                ListaTipoComprobantes = TipoDeComprobanteDAL.FindBy(TipoDeComprobanteInfo)

                ' An empty or missing catalog skips all creation, yet the method still returns
                ' True.
                If ListaTipoComprobantes IsNot Nothing AndAlso ListaTipoComprobantes.Count > 0 Then

                    ' Takes the third entry of the list (index 2), so the series' operation type
                    ' depends on FindBy's ordering; a list of fewer than three entries makes this
                    ' index throw, and the error surfaces through the Catch below.
                    Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = ListaTipoComprobantes(2) '2 para RECPAG
                    Dim SerieInfo As New CLS_SerieInfo
                    '30.05.2011 NOTA: Arreglo Temporal, realmente no debe quedar fijo. Revisar posteriormente
                    'para usar el Rfc asociado a una de las razones sociales dadas de alta.
                    '.Imp VerifySerieEmitidos solo estaba creando las series para la primer razón social
                    '.Imp Verificar los datos de esta serie.
                    SerieInfo.Rfc = ""
                    SerieInfo.Serie = CLS_ReceivedComprobanteBAL.RECPAGSerie
                    ' Approval number, key and folio range are fixed values, with folios running
                    ' from 1 to 100000 and the approval year taken from the current clock year.
                    SerieInfo.ApprovalNumber = 1234
                    SerieInfo.ApprovalYear = Now.Year
                    SerieInfo.FirstFolio = 1
                    SerieInfo.LastFolio = 100000
                    SerieInfo.SerialKey = "ABCD"
                    '03.09.2019
                    SerieInfo.Active = False
                    'Fin 03.09.2019
                    SerieInfo.OperationType = TipoComprobanteInfo.Id
                    ' Marks documents of this series for stamping with the flag value "S", the
                    ' same as the PAG series.
                    SerieInfo.TimbraFactura = "S"

                    ' The folio block copies the series' approval data and range, so the one block
                    ' covers the whole series range 1 to 100000.
                    Dim FoliosInfo As New CLS_FoliosInfo

                    With FoliosInfo
                        .ApprovalNumber = SerieInfo.ApprovalNumber
                        .ApprovalYear = SerieInfo.ApprovalYear
                        .FirstFolio = SerieInfo.FirstFolio
                        .LastFolio = SerieInfo.LastFolio
                        .SerialKey = "ABCD"

                    End With
                    SerieInfo.Folios.Add(FoliosInfo)

                    ' With Serie = "RECPAG" this yields "eFact_SRECPAG09"; the series save and
                    ' GetId both rely on this naming to find the book.
                    Dim BookName = String.Format("eFact_S{0}09", SerieInfo.Serie)
                    ' GetId returning zero or less is read as "book not found"; a positive id
                    ' sends the code to the CheckFields branch instead of saving the series again.
                    Dim BookId As Integer = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetId(BookName)

                    If BookId <= 0 Then
                        Dim SerieBAL As New CLS_SerieBAL()
                        ' The True argument asks the save to create the book as well, unlike
                        ' VerifyReceivedCFDRows, which lets the caller decide.
                        SerieBAL.Save(SerieInfo, True)
                    Else
                        Dim ReceivedDAO As New CLS_OperacionDAO
                        ReceivedDAO.CheckFields(BookName)
                    End If

                End If
                Return True
            Catch ex As Exception
                ' Only the message text is carried into the new exception, so callers see the
                ' method name prefix but not the original exception object.
                Dim MsgException As String = String.Format("CLS_ReceivedComprobanteBAL.VerifySerieRECPAG: {0}", ex.Message)
                Console.WriteLine(MsgException)
                Throw New Exception(MsgException)
            End Try
        End Function
        'Function para guardar la serie de Pagos
        Public Function VerifySeriePAG() As Boolean
            ' Same steps as VerifySerieRECPAG, but for the PAG series: the catalog is filtered by
            ' the issued direction and the series is saved as active.
            Try
                Dim TipoDeComprobanteInfo As New CLS_TipoComprobanteInfo()
                TipoDeComprobanteInfo.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                Dim TipoDeComprobanteDAL As New CLS_TipoComprobanteDAO

                Dim ListaTipoComprobantes As List(Of CLS_TipoComprobanteInfo) 'Para poder grabar Serie Comprobante Recibidos

                ListaTipoComprobantes = TipoDeComprobanteDAL.FindBy(TipoDeComprobanteInfo)

                If ListaTipoComprobantes IsNot Nothing AndAlso ListaTipoComprobantes.Count > 0 Then

                    ' Takes the sixth entry (index 5) of the issued-direction list, so the
                    ' operation type again depends on FindBy's ordering and needs at least six
                    ' entries.
                    Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = ListaTipoComprobantes(5) '5 para PAGO
                    Dim SerieInfo As New CLS_SerieInfo
                    '30.05.2011 NOTA: Arreglo Temporal, realmente no debe quedar fijo. Revisar posteriormente
                    'para usar el Rfc asociado a una de las razones sociales dadas de alta.
                    '.Imp VerifySerieEmitidos solo estaba creando las series para la primer razón social
                    '.Imp Verificar los datos de esta serie.
                    SerieInfo.Rfc = ""
                    SerieInfo.Serie = CLS_ReceivedComprobanteBAL.PAGSerie
                    SerieInfo.ApprovalNumber = 1234
                    SerieInfo.ApprovalYear = Now.Year
                    SerieInfo.FirstFolio = 1
                    SerieInfo.LastFolio = 100000
                    SerieInfo.SerialKey = "ABCD"
                    ' Unlike the RECPAG and Recibidas series, this one is saved active.
                    SerieInfo.Active = True
                    SerieInfo.OperationType = TipoComprobanteInfo.Id
                    SerieInfo.TimbraFactura = "S"

                    Dim FoliosInfo As New CLS_FoliosInfo

                    With FoliosInfo
                        .ApprovalNumber = SerieInfo.ApprovalNumber
                        .ApprovalYear = SerieInfo.ApprovalYear
                        .FirstFolio = SerieInfo.FirstFolio
                        .LastFolio = SerieInfo.LastFolio
                        .SerialKey = "ABCD"

                    End With
                    SerieInfo.Folios.Add(FoliosInfo)

                    ' Resolves to "eFact_SPAG09"; if that book exists only CheckFields runs,
                    ' otherwise the series is saved with book creation.
                    Dim BookName = String.Format("eFact_S{0}09", SerieInfo.Serie)
                    Dim BookId As Integer = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetId(BookName)

                    If BookId <= 0 Then
                        Dim SerieBAL As New CLS_SerieBAL()
                        SerieBAL.Save(SerieInfo, True)
                    Else
                        Dim ReceivedDAO As New CLS_OperacionDAO
                        ReceivedDAO.CheckFields(BookName)
                    End If

                End If
            Catch ex As Exception
                Dim MsgException As String = String.Format("CLS_ReceivedComprobanteBAL.VerifySerieRECPAG: {0}", ex.Message)
                Console.WriteLine(MsgException)
                Throw New Exception(MsgException)
            End Try
        End Function
        ''' <summary>
        ''' Prepares everything the received-invoice import needs: the Recibidas series and book,
        ''' the supplier and administrator result email templates, the import table, and the import
        ''' report; each item is created only if absent, and any failure is logged and rethrown with
        ''' the method name prefixed.
        ''' </summary>
        Public Function VerifyReceivedCFDRows(Optional CreateBook As Boolean = False) As Boolean
            Try
                Dim TipoDeComprobanteInfo As New CLS_TipoComprobanteInfo()
                TipoDeComprobanteInfo.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                Dim TipoDeComprobanteDAL As New CLS_TipoComprobanteDAO
                Dim ListaTipoComprobantes As List(Of CLS_TipoComprobanteInfo)
                ' As in the other series methods, the catalog is filtered only by the received
                ' direction; here the first entry (index 0) supplies the operation type.
                ListaTipoComprobantes = TipoDeComprobanteDAL.FindBy(TipoDeComprobanteInfo)
                If ListaTipoComprobantes IsNot Nothing AndAlso ListaTipoComprobantes.Count > 0 Then
                    '20.08.2010 Solo se toma la primer serie en la lista. Hay que bloquear la C
                    'para que no sea editable.
                    TipoDeComprobanteInfo = ListaTipoComprobantes(0)
                    Dim SerieInfo As New CLS_SerieInfo
                    '30.05.2011 NOTA: Arreglo Temporal, realmente no debe quedar fijo. Revisar posteriormente
                    'para usar el Rfc asociado a una de las razones sociales dadas de alta.
                    '.Imp VerifySerieEmitidos solo estaba creando las series para la primer razón social
                    '.Imp Verificar los datos de esta serie.
                    SerieInfo.Rfc = ""
                    SerieInfo.Serie = CLS_ReceivedComprobanteBAL.DefaultSerie
                    SerieInfo.ApprovalNumber = 1234
                    SerieInfo.ApprovalYear = Now.Year
                    SerieInfo.FirstFolio = 1
                    ' This series allows folios 1 to 1000000, ten times the range of the RECPAG
                    ' and PAG series.
                    SerieInfo.LastFolio = 1000000
                    SerieInfo.SerialKey = "ABCD"
                    '03.09.2019
                    SerieInfo.Active = False
                    'Fin 03.09.2019
                    SerieInfo.OperationType = TipoDeComprobanteInfo.Id

                    Dim FoliosInfo As New CLS_FoliosInfo
                    With FoliosInfo
                        .ApprovalNumber = SerieInfo.ApprovalNumber
                        .ApprovalYear = SerieInfo.ApprovalYear
                        .FirstFolio = SerieInfo.FirstFolio
                        .LastFolio = SerieInfo.LastFolio
                        .SerialKey = "ABCD"

                    End With
                    SerieInfo.Folios.Add(FoliosInfo)

                    Dim BookName = String.Format("eFact_S{0}09", SerieInfo.Serie)
                    ' For Serie = "Recibidas" the lookup name is "eFact_SRecibidas09";
                    ' CreateRecividasDatosExtraView later reads that same book, so this method has
                    ' to have run first.
                    Dim BookId As Integer = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetId(BookName)

                    If BookId <= 0 Then
                        Dim SerieBAL As New CLS_SerieBAL()
                        ' CreateBook is passed straight through, so with the default False only
                        ' the series is saved when the book is missing.
                        SerieBAL.Save(SerieInfo, CreateBook)
                    Else
                        Dim ReceivedDAO As New CLS_OperacionDAO
                        ' When the book already exists its fields are checked instead; the series
                        ' itself is not saved again in this branch.
                        ReceivedDAO.CheckFields(BookName)
                    End If

                End If
                'if the email template for supplier does not exists, create it.
                Dim eTemplate As New CLS_EmailTemplate()
                ' A template counts as missing when the lookup returns Nothing or one whose Id is
                ' zero or less; an existing template is never overwritten, so edits made to it
                ' later are kept.
                Dim eTemplateInfo As CLS_EmailTemplateInfo = eTemplate.GetEmailTemplate(CLS_ReceivedComprobanteBAL.ImportResultSupplierTemplate)
                If eTemplateInfo Is Nothing OrElse eTemplateInfo.Id <= 0 Then
                    eTemplateInfo = New CLS_EmailTemplateInfo()
                    With eTemplateInfo
                        .Subject = "Respuesta a la validación de documentos"
                        .Name = CLS_ReceivedComprobanteBAL.ImportResultSupplierTemplate
                        .EmailSender = "validador@correo.example"
                        .DisplayName = "Validador de Facturak"
                        Dim Body As New StringBuilder()

                        Body.AppendLine("<table cellspacing=""0"" cellpadding=""0"" border=""0"" align=""center"" style=""border-right: 1px solid #0B3567; border-left: 1px solid #0B3567;"">")
                        Body.AppendLine("<tr>")
                        Body.AppendLine("<td>")
                        Body.AppendLine("<p style=""font-family: Arial, Helvetica, sans-serif; font-size: small"">")
                        Body.AppendLine("Estimado proveedor: <br><br>&nbsp;&nbsp;&nbsp;Sus CFDI´s han sido recibidas y se ha obtenido el siguiente resultado:<br><br>&nbsp;")

                        Body.AppendLine("</p>")
                        Body.AppendLine("</td>")
                        Body.AppendLine("</tr>")
                        Body.AppendLine("<tr>")
                        Body.AppendLine("<td style=""font-family: Arial, Helvetica, sans-serif; font-size: small"">")
                        ' The placeholder text is identical to EmailVariables.ResultTable, which
                        ' is the name under which the result table is expected in the body.
                        Body.AppendLine("{@ResultTable}")
                        Body.AppendLine("</td>")
                        Body.AppendLine("</tr>")
                        Body.AppendLine("</table>")
                        .Body = Body.ToString
                    End With
                    eTemplate.Save(eTemplateInfo)
                End If


                ' Same create-if-missing check for the administrator template, reusing the same
                ' CLS_EmailTemplate instance.
                eTemplateInfo = eTemplate.GetEmailTemplate(CLS_ReceivedComprobanteBAL.ImportResultAdminTemplate)
                If eTemplateInfo Is Nothing OrElse eTemplateInfo.Id <= 0 Then
                    eTemplateInfo = New CLS_EmailTemplateInfo()
                    With eTemplateInfo
                        ' The subject embeds the short date of the day the template is first
                        ' created; because the template is only built when missing, that date
                        ' stays fixed in the stored subject.
                        .Subject = String.Format("Resumen de la importación {0}", Now.ToShortDateString)
                        .Name = CLS_ReceivedComprobanteBAL.ImportResultAdminTemplate
                        .EmailSender = "validador@correo.example"
                        .DisplayName = "Validador de Facturak"
                        Dim Body As New StringBuilder()

                        Body.AppendLine("<table cellspacing=""0"" cellpadding=""0"" border=""0"" align=""center"" style=""border-right: 1px solid #0B3567; border-left: 1px solid #0B3567;"">")
                        Body.AppendLine("<tr>")
                        Body.AppendLine("<td>")
                        Body.AppendLine("<p style=""font-family: Arial, Helvetica, sans-serif; font-size: small"">")
                        Body.AppendLine("Estimado administrador: <br><br>&nbsp;&nbsp;&nbsp;Se completó el proceso de importación de sus CFDI´s y se ha obtenido el siguiente resultado:<br><br>&nbsp;")
                        Body.AppendLine("</p>")
                        Body.AppendLine("</td>")
                        Body.AppendLine("</tr>")
                        Body.AppendLine("<tr>")
                        Body.AppendLine("<td style=""font-family: Arial, Helvetica, sans-serif; font-size: small"">")
                        Body.AppendLine("{@ResultTable}")
                        Body.AppendLine("</td>")
                        Body.AppendLine("</tr>")
                        Body.AppendLine("</table>")
                        .Body = Body.ToString
                    End With
                    eTemplate.Save(eTemplateInfo)
                End If
                'Valida la existencia de la tabla temporal para el reporte.
                Call CLS_ImportCFDBAL.CreateImportCFDXMLTable()
                'Obtiene el rpt para el reporte de recibidos.
                Dim ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                ' The report counts as missing only when the lookup returns Nothing or its Id is
                ' exactly 0.
                Dim ReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = ReportBAL.GetReport(CLS_ReceivedComprobanteBAL.ImportReport)
                If ReportInfo Is Nothing OrElse ReportInfo.Id = 0 Then
                    '--Crear el objeto del reporte
                    ReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo()
                    With ReportInfo
                        .Name = CLS_ReceivedComprobanteBAL.ImportReport
                        .Description = "Reporte de las importaciones realizadas."
                        .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL_Native
                        ' Each dateadd(dd, datediff(dd, 0, x), 0) cuts a datetime back to midnight
                        ' of its day, so rows are compared by calendar day and both ends are
                        ' inclusive: a row created at 23:59 on the final day still matches.
                        .SQLStatement = "SELECT * FROM DBIMPORTCFDXML WHERE dateadd(dd, datediff(dd, 0, CREATIONDATE), 0) BETWEEN dateadd(dd, datediff(dd, 0, @INITIALDATE), 0) AND dateadd(dd, datediff(dd, 0, @FINALDATE), 0)"

                        Dim Filters As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
                        Dim Filter As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo()
                        ' Each filter's FilterName matches a parameter in the SQL text
                        ' (@INITIALDATE, @FINALDATE); the prompts and date field type are what the
                        ' user is asked for when running the report.
                        Filter.CompareOperator = ">="
                        Filter.FilterPrompt = "Fecha Inicial"
                        Filter.FilterName = "@INITIALDATE"
                        Filter.FieldType = "FECHA"
                        Filters.Add(Filter)
                        Filter = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo()
                        Filter.CompareOperator = "<="
                        Filter.FilterPrompt = "Fecha Final"
                        Filter.FilterName = "@FINALDATE"
                        Filter.FieldType = "FECHA"
                        Filters.Add(Filter)
                        '--Guardarlo.
                        ReportBAL.Save(ReportInfo, Filters)
                    End With
                End If
                ' Reached after all four setup steps; any exception along the way skips it and
                ' becomes the rethrown exception below.
                Return True
            Catch ex As Exception

                Dim MsgException As String = String.Format("CLS_ReceivedComprobanteBAL.VerifyReceivedCFDRows: {0}", ex.Message)
                Console.WriteLine(MsgException)
                Throw New Exception(MsgException)
            End Try
        End Function
        ''' <summary>
        ''' Builds or updates a view over the Recibidas book's template: it copies the template's
        ''' fields, reuses the id of an existing template named DefaultViewName, locks the identity
        ''' fields, leaves Propina editable with default "0", and reports whether Save returned a
        ''' non-zero value.
        ''' </summary>
        Public Function CreateRecividasDatosExtraView() As Boolean
            Try
                'Constantes----------------
                Dim DefaultSerie As String = String.Format("eFact_S{0}09", CLS_ReceivedComprobanteBAL.DefaultSerie)
                'Inicializar los objetos.
                '------------------------
                Dim NuevaVista As New CoreFoundation.eBook.BusinessLayer.CLS_View()
                Dim Libro As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                'Obtener los valores de la plantilla.
                Dim LibroInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = Libro.GetBook(DefaultSerie)
                Dim TemplateInfo As New CoreFoundation.eBook.BusinessLayer.CLS_Template(LibroInfo.TemplateId)

                ' Looked up by the view name; an Id above zero means a template of that name
                ' already exists, and its Id is then copied onto the view so the saved view
                ' carries it.
                Dim NuevaVistaTemplate1 As New CoreFoundation.eBook.BusinessLayer.CLS_Template(DefaultViewName)

                'Obtiene la información de la plantilla para preparar la vista.
                With NuevaVista
                    .Description = DefaultViewName
                    ' The view starts from the book template's own field collection, and the
                    ' GetField calls below take their field objects from that collection.
                    .Fields = TemplateInfo.Fields
                    .BookId = LibroInfo.Id
                    .ParentTemplate = LibroInfo.TemplateId
                    If NuevaVistaTemplate1 IsNot Nothing And NuevaVistaTemplate1.Id > 0 Then
                        .Id = NuevaVistaTemplate1.Id
                    End If
                    '23.12.2010 SE MODIFICO PARA DAR DE AlTA EL CAMPO PB AGREGANDO
                    'ESTA VISTA.
                    Dim RFC0 As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = .Fields.GetField("RFC", "E"c)
                    Dim RazonSocial As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = .Fields.GetField("RazonSocial", "E"c)
                    Dim FolioSerie As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = .Fields.GetField("FolioSerie", "E"c)
                    Dim FolioNumber As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = .Fields.GetField("FolioNumber", "E"c)
                    Dim Uuid As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = .Fields.GetField("UUID", "E"c)
                    Dim Propina As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = .Fields.GetField("Propina", "E"c)
                    ' RFC, business name, folio series, folio number and UUID are made read-only
                    ' in the view, while Propina stays editable and defaults to "0".
                    RFC0.Read_Only = True
                    RazonSocial.Read_Only = True
                    FolioSerie.Read_Only = True
                    FolioNumber.Read_Only = True
                    Uuid.Read_Only = True
                    Propina.Read_Only = False
                    Propina.DefaultValue = "0"

                End With
                'Guardar la vista para la plantilla que le corresponde.
                Return NuevaVista.Save() <> 0
            Catch ex As Exception

                ' Unlike most methods in this class, the original exception is kept as the inner
                ' exception.
                Dim MsgException As String = String.Format("CLS_ReceivedComprobanteBAL.CreateRecividasDatosExtraView: {0}", ex.Message)
                Throw New Exception(MsgException, ex)
            End Try
        End Function

        ''' <summary>
        ''' Renders a received invoice found by UUID, issuer RFC, series and folio into PDF bytes;
        ''' returns Nothing when no invoice matches, and throws when TempPath is unset or no
        ''' published rpt exists.
        ''' </summary>
        Public Function GetComprobantePDF(ByVal UUID As String, ByVal EmisorRFC As String, ByVal Serie As String, ByVal Folio As String) As Byte()
            Dim FileContent As Byte() = Nothing
            If String.IsNullOrEmpty(TempPath) Then
                Throw New Exception("No ha especificado el directorio temporal a utilizar en esta función.")
            End If
            ' The four keys go to the DAO as given; a Nothing result skips all report work and the
            ' method returns Nothing.
            Dim ComprobanteInfo As CLS_ComprobanteInfo = ReceivedComprobanteDAL.GetComprobante(UUID, EmisorRFC, Serie, Folio)
            If ComprobanteInfo IsNot Nothing Then
                Dim SerieBAL As New CLS_SerieBAL With {.ConnectionString = Me.ConnectionString}
                Dim SerieInfo As CLS_SerieInfo = SerieBAL.GetSerie(ComprobanteInfo.SerieId)
                Dim ComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}
                ' The report data set is built from the invoice together with its series, which is
                ' looked up by the invoice's SerieId.
                Dim dsReporte As DataSet = ComprobanteBAL.GetReportDataSource(ComprobanteInfo, SerieInfo)
                'Obtener el rpt en base al comprobante
                'Ejecutar la función de generación del PDF
                If Not Directory.Exists(TempPath) Then
                    Directory.CreateDirectory(TempPath)
                End If
                ' LookForRPTPublished returns a file name chosen for this invoice; an empty result
                ' leads to the exception at the end of this block.
                Dim RPTName As String = ComprobanteBAL.LookForRPTPublished(ComprobanteInfo)
                If Not String.IsNullOrEmpty(RPTName) Then
                    RPTName = Path.Combine(gSystemConfig.TempDirectory, RPTName)
                    Dim ReportDocument As New ReportDocument()
                    ReportDocument.Load(RPTName)
                    ' The data source is set before LoadQRCodeParameters, which adds the QR
                    ' parameters for this invoice to the loaded report.
                    ReportDocument.SetDataSource(dsReporte)
                    ComprobanteBAL.LoadQRCodeParameters(ReportDocument, ComprobanteInfo)
                    Dim DiskFileDestinationOptions1 As New CrystalDecisions.Shared.DiskFileDestinationOptions()
                    ' The file name is "PDF" plus the current time to the second, e.g. PDF
                    ' followed by yyyyMMddHHmmss and ".pdf".
                    Dim strExportFile As String = Path.Combine(TempPath, String.Format("PDF{0}.pdf", Format(Now, "yyyyMMddHHmmss")))
                    DiskFileDestinationOptions1.DiskFileName = strExportFile
                    ReportDocument.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                    ' Destination type, format options, format type and destination must all be
                    ' set before Export, which writes the PDF to strExportFile.
                    ReportDocument.ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions()
                    ReportDocument.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                    ReportDocument.ExportOptions.DestinationOptions = DiskFileDestinationOptions1
                    ReportDocument.Export()
                    DiskFileDestinationOptions1 = Nothing
                    'Obtención del archivo PDF.
                    FileContent = CLS_FileAccess.GetFileAsByteArray(strExportFile)
                    ReportDocument.Close()
                    ReportDocument.Dispose()
                    File.Delete(strExportFile)
                Else
                    Throw New Exception("No encontré un rpt publicado para las facturas recibidas.")
                End If
            End If
            Return FileContent
        End Function
        ''' <summary>
        ''' Same PDF pipeline as the overload above, but the invoice is located by its numeric
        ''' record id; an unknown id returns Nothing.
        ''' </summary>
        Public Function GetComprobantePDF(ByVal ComprobanteId As Integer) As Byte()
            Dim FileContent As Byte() = Nothing
            If String.IsNullOrEmpty(TempPath) Then
                Throw New Exception("No ha especificado el directorio temporal a utilizar en esta función.")
            End If
            ' This lookup goes through the instance DAO, so it uses this object's
            ' ConnectionString.
            Dim ComprobanteInfo As CLS_ComprobanteInfo = ReceivedComprobanteDAL.GetComprobante(ComprobanteId)
            If ComprobanteInfo IsNot Nothing Then
                Dim SerieBAL As New CLS_SerieBAL With {.ConnectionString = Me.ConnectionString}
                Dim SerieInfo As CLS_SerieInfo = SerieBAL.GetSerie(ComprobanteInfo.SerieId)
                Dim ComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}
                Dim dsReporte As DataSet = ComprobanteBAL.GetReportDataSource(ComprobanteInfo, SerieInfo)
                'Obtener el rpt en base al comprobante
                'Ejecutar la función de generación del PDF
                If Not Directory.Exists(TempPath) Then
                    Directory.CreateDirectory(TempPath)
                End If
                ' Same rpt resolution as above: the name comes from the invoice, the folder from
                ' gSystemConfig.TempDirectory.
                Dim RPTName As String = ComprobanteBAL.LookForRPTPublished(ComprobanteInfo)
                If Not String.IsNullOrEmpty(RPTName) Then
                    RPTName = Path.Combine(gSystemConfig.TempDirectory, RPTName)
                    Dim ReportDocument As New ReportDocument()
                    ReportDocument.Load(RPTName)
                    ReportDocument.SetDataSource(dsReporte)
                    ComprobanteBAL.LoadQRCodeParameters(ReportDocument, ComprobanteInfo)
                    Dim DiskFileDestinationOptions1 As New CrystalDecisions.Shared.DiskFileDestinationOptions()
                    ' Same second-resolution file name scheme as the other overload, inside
                    ' TempPath.
                    Dim strExportFile As String = Path.Combine(TempPath, String.Format("PDF{0}.pdf", Format(Now, "yyyyMMddHHmmss")))
                    DiskFileDestinationOptions1.DiskFileName = strExportFile
                    ReportDocument.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                    ReportDocument.ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions()
                    ReportDocument.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                    ReportDocument.ExportOptions.DestinationOptions = DiskFileDestinationOptions1
                    ReportDocument.Export()
                    DiskFileDestinationOptions1 = Nothing
                    'Obtención del archivo PDF.
                    FileContent = CLS_FileAccess.GetFileAsByteArray(strExportFile)
                    ReportDocument.Close()
                    ReportDocument.Dispose()
                    File.Delete(strExportFile)
                Else
                    Throw New Exception("No encontré un rpt publicado para las facturas recibidas.")
                End If
            End If
            Return FileContent
        End Function

        ''' <summary>
        ''' Stores a received invoice with Version forced to "CBB": if a matching record already
        ''' exists it returns -100 without inserting; otherwise it inserts, uploads the SAT report
        ''' text as an attachment when present, and returns the new id (zero or less when the insert
        ''' gave none).
        ''' </summary>
        Public Function SaveComprobanteCBB(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            Try
                Dim ReceivedComprobanteDAO As New CLS_ReceivedComprobanteDAO()
                Dim OperacionInfo As New CLS_OperacionInfo()
                ' Version is overwritten before the existence check, so the check and the insert
                ' both see "CBB" whatever the caller passed.
                ComprobanteInfo.Version = "CBB"
                If Not ExisteComprobanteCBB(ComprobanteInfo) Then 'Si no existe
                    ' A new DAO is used here instead of the instance field, so this insert does
                    ' not receive this object's ConnectionString.
                    Dim IdComprobante As Integer = ReceivedComprobanteDAO.InsertCBB(ComprobanteInfo)
                    Dim r As Boolean
                    If IdComprobante > 0 Then
                        Dim LibroDAO As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                        Dim AttachmentBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
                        ' The attachment is uploaded only when the insert produced an id above
                        ' zero and the SAT report is not blank after trimming.
                        If Not String.IsNullOrEmpty(ComprobanteInfo.SatReport.Trim) Then
                            ' The attachment goes to the BookName book, section "E", record
                            ' IdComprobante, field "SATReport", recorded under the current user's
                            ' initials.
                            r = AttachmentBAL.UploadFile(LibroDAO.GetId(BookName), "E", IdComprobante, "SATReport", gUsuario.Iniciales, ComprobanteInfo.SatReport)
                        End If
                    End If
                    Return IdComprobante
                Else
                    ' -100 is the sentinel callers receive for an already existing record,
                    ' distinct from any id the insert returns.
                    Return (-100)
                End If

            Catch ex As Exception
                Dim sMensaje As String = String.Format("CLS_ImportCFDBAL.InportComprobanteCBB: {0}", ex.Message)
                Throw New Exception(sMensaje)
            End Try
        End Function

        ''' <summary>
        ''' True when the DAO's CBB lookup finds any record matching the given invoice, False when
        ''' it returns Nothing; errors are rethrown.
        ''' </summary>
        Private Function ExisteComprobanteCBB(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
            Try
                Dim ReceivedComprobanteDAO As New CLS_ReceivedComprobanteDAO()

                Dim BComprobante As CLS_ComprobanteInfo = ReceivedComprobanteDAO.GetComprobanteCBB(ComprobanteInfo)
                If Not BComprobante Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        '20.06.2011 Crea los elementos informativos para el ciclo de firmas para el Prefijo FR
        Public Function VerificaCicloDeFirmas() As Boolean
            ' Recupera el identificador del libro.
            Dim BookDAO As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book

            ' Everything below depends on the received-invoice book; when GetId gives zero or less
            ' nothing is created and the method still returns True.
            Dim BookId As Integer = BookDAO.GetId(CLS_ReceivedComprobanteBAL.BookName)
            If BookId > 0 Then

                ' Recupera la información previamente capturada para el ciclo de firmas.
                Dim CicloDAO As CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_CicloDeFirmasBAL = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_CicloDeFirmasBAL()
                ' Fetched by key first; an existing cycle is modified and saved, a missing one is
                ' replaced by a new object.
                Dim CicloInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo = CicloDAO.GetEntityObject(CLS_ReceivedComprobanteBAL.ClaveCicloDeFirmas)

                If CicloInfo Is Nothing Then CicloInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo

                With CicloInfo
                    .BookId = BookId
                    .Clave = CLS_ReceivedComprobanteBAL.ClaveCicloDeFirmas
                    .Descripcion = "Ciclo de firmas base para las facturas recibidas."
                    .Nombre = "Facturas Recibidas"
                    ' The cycle type is set to digital signature, and no sequence is set.
                    .TipodeCiclo = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.eTipoDeCiclo.FirmaDigital
                    '.Imp No debe tener numero de secuencia, dado que NO ES UN FLUJO, son firmas INDISTINTAS.
                End With

                ' The id Save returns links the groups and subsets created below, so the cycle
                ' must be saved before any of them.
                Dim IdCiclo As Integer = CicloDAO.Save(CicloInfo)

                ' Grupo de firmantes

                Dim GrupoDAO As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_GruposFirmantesBAL()
                ' Each of the three groups is fetched by its key, tied to IdCiclo, given its rank
                ' 1, 2 or 3, and saved; the returned ids feed the user records.
                Dim GrupoInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_GruposFirmantesInfo = GrupoDAO.GetEntityObject(CLS_ReceivedComprobanteBAL.ClaveGrupoFirmante1)
                Dim GrupoId1 As Integer
                If GrupoInfo Is Nothing Then GrupoInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_GruposFirmantesInfo
                With GrupoInfo
                    .CicloId = IdCiclo
                    .Clave = CLS_ReceivedComprobanteBAL.ClaveGrupoFirmante1
                    .Descripcion = "Grupo Bajo"
                    .Nombre = "Grupo Bajo"
                    '.Imp no debe tener numero de secuencia, dado que NO ES UN FLUJO, son firmas INDISTINTAS.
                    .OrdenJerarquico = 1
                End With
                ' GrupoId1 becomes the group of the first signer user.
                GrupoId1 = GrupoDAO.Save(GrupoInfo)

                Dim GrupoInfo2 As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_GruposFirmantesInfo = GrupoDAO.GetEntityObject(CLS_ReceivedComprobanteBAL.ClaveGrupoFirmante2)
                Dim GrupoId2 As Integer
                If GrupoInfo2 Is Nothing Then GrupoInfo2 = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_GruposFirmantesInfo
                With GrupoInfo2
                    .CicloId = IdCiclo
                    .Clave = CLS_ReceivedComprobanteBAL.ClaveGrupoFirmante2
                    .Descripcion = "Grupo Medio"
                    .Nombre = "Grupo Medio"
                    '.Imp no debe tener numero de secuencia, dado que NO ES UN FLUJO, son firmas INDISTINTAS.
                    .OrdenJerarquico = 2
                End With
                ' GrupoId2 becomes the group of the second signer user.
                GrupoId2 = GrupoDAO.Save(GrupoInfo2)


                Dim GrupoInfo3 As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_GruposFirmantesInfo = GrupoDAO.GetEntityObject(CLS_ReceivedComprobanteBAL.ClaveGrupoFirmante3)
                Dim GrupoId3 As Integer
                If GrupoInfo3 Is Nothing Then GrupoInfo3 = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_GruposFirmantesInfo
                With GrupoInfo3
                    .CicloId = IdCiclo
                    .Clave = CLS_ReceivedComprobanteBAL.ClaveGrupoFirmante3
                    .Descripcion = "Grupo Alto"
                    .Nombre = "Grupo Alto"
                    '.Imp no debe tener numero de secuencia, dado que NO ES UN FLUJO, son firmas INDISTINTAS.
                    .OrdenJerarquico = 3
                End With
                ' GrupoId3 is not used afterwards; no signer user is attached to this group here.
                GrupoId3 = GrupoDAO.Save(GrupoInfo3)

                Dim UsuarioFirmanteDAO As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_UsuariosFirmantesBAL()
                ' The key "2" matches the IdUsuario 2 set below, and this user is placed in the
                ' first group.
                Dim FirmanteInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_UsuariosFirmantesInfo = UsuarioFirmanteDAO.GetEntityObject(CLS_ReceivedComprobanteBAL.ClaveUsuarioFirmante1)
                If FirmanteInfo Is Nothing Then FirmanteInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_UsuariosFirmantesInfo()
                With FirmanteInfo
                    .IdGrupo = GrupoId1
                    .IdUsuario = 2
                    .Iniciales = "DEMO"
                    .Nombre = "DEMO"
                End With
                Dim UsuarioFirmanteId1 As Integer = UsuarioFirmanteDAO.Save(FirmanteInfo)


                ' The second user, key "1" and IdUsuario 1, goes to the second group.
                Dim FirmanteInfo2 As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_UsuariosFirmantesInfo = UsuarioFirmanteDAO.GetEntityObject(CLS_ReceivedComprobanteBAL.ClaveUsuarioFirmante2)
                If FirmanteInfo2 Is Nothing Then FirmanteInfo2 = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_UsuariosFirmantesInfo()
                With FirmanteInfo2
                    .IdGrupo = GrupoId2
                    .IdUsuario = 1
                    .Iniciales = "LORVAVEX"
                    .Nombre = "LORVAVEX"
                End With
                Dim UsuarioFirmanteId2 As Integer = UsuarioFirmanteDAO.Save(FirmanteInfo2)

                ' Recupera el conjunto de firmas faltantes, ya sea por el estado de las mismas o bien por el tipo de facturas (recibidas o emitidas).
                ' Sólo este conjunto es el que estamos recuperando del ciclo de firmas en este procedimiento.


                Dim SubSetDAO As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet()
                ' Each of the three subsets is fetched by its code, pointed at a report built for
                ' IdCiclo, set read-only with email, Excel and preview buttons, and saved; its id
                ' then keys its action buttons.
                Dim SubSetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = SubSetDAO.GetSubSetConfiguration(CLS_ReceivedComprobanteBAL.ClaveSubConjuntoFirmasFacturasRecibidasGenerales)
                Dim SubSetId As Integer
                If SubSetInfo Is Nothing Then SubSetInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo()

                Dim ReporteBAL As CLS_BasicReportsBAL = New CLS_BasicReportsBAL()

                ' The report is built for the cycle id and its id becomes the subset's SourceId,
                ' with SourceType set to Report.
                Dim ReporteId As Integer = ReporteBAL.ReporteBaseFirmasDeFacturasRecibidasGenerales(IdCiclo)

                With SubSetInfo
                    ' All edit, insert and delete permissions are switched off and ReadOnly is
                    ' set, so these subsets only list signatures.
                    .AllowDelete = False
                    .AllowEdit = False
                    .AllowEditOnGrid = False
                    .AllowNew = False
                    .IdCicloDeFirmas = IdCiclo
                    .Code = CLS_ReceivedComprobanteBAL.ClaveSubConjuntoFirmasFacturasRecibidasGenerales
                    .DisplayEmailButton = True
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    .ReadOnly = True
                    .SourceId = ReporteId
                    .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
                    .Title = "Firmas Generales de las facturas"
                End With

                ' SubSetId keys the three action buttons created next for this subset.
                SubSetId = SubSetDAO.Save(SubSetInfo)
                ' Agrega los ActionButtons.

                Dim eActionButtonDO As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button()
                Dim eActionButtonInfo As CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo

                ' A button is identified by program, section, subset id and description; FindBy
                ' with this object decides whether it already exists.
                eActionButtonInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo() With {
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.eFacturasRecibidas.ToString(),
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.ConjuntoDocumentos.ToString(),
                    .IdConfiguracion = SubSetId, .Description = "Ver XML"}

                Dim eActionButtonCollection As List(Of CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo) = eActionButtonDO.FindBy(eActionButtonInfo)

                ' Only when no matching button exists are the executable, parameters, type and
                ' prompt filled in and the button saved; an existing button is left untouched.
                If eActionButtonCollection Is Nothing OrElse eActionButtonCollection.Count <= 0 Then
                    eActionButtonInfo.ExeFullPath = "eFacturas.exe"
                    ' The three buttons differ in the middle word of the parameter string (VFR,
                    ' MFR, EXPORTPDF) and, for the PDF one, in the last token; the &-prefixed
                    ' tokens are stored as given.
                    eActionButtonInfo.ExeParameters = "&USR &PASS VFR &FOLIONUMBER"
                    eActionButtonInfo.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.SYSTEMEXE
                    eActionButtonInfo.Prompt = "Ver XML"
                    Dim ButtonId As Integer = eActionButtonDO.Save(eActionButtonInfo)
                    ' The icon upload sits in its own Try with an empty Catch, so a failure here
                    ' leaves the button saved without an icon and setup carries on.
                    Try
                        Dim TempPath = Path.Combine(Environment.CurrentDirectory, "eFacturasTMP")
                        If Not Directory.Exists(TempPath) Then
                            Directory.CreateDirectory(TempPath)
                        End If
                        ' Temporary icon names use "DocVer" for the Ver XML button and "DocViz"
                        ' for the other two, followed by the time to the second, in the
                        ' eFacturasTMP folder under the current directory.
                        Dim TempFileName As String = Path.Combine(TempPath, String.Format("DocVer{0}.png", DateTime.Now.ToString("yyyyMMddHHmmss")))
                        ' The embedded resource image is converted to PNG bytes, written to the
                        ' temporary file, uploaded as the button icon, and the file is then
                        ' deleted.
                        CLS_FileAccess.WriteFile(TempFileName, CLS_Image.ConvertImageToByteArray(My.Resources.ExportXML, ImageFormat.Png))
                        eActionButtonDO.UploadIconImageFile(ButtonId, TempFileName, gUsuario.Iniciales)
                        File.Delete(TempFileName)
                    Catch ex As Exception

                    End Try
                End If

                ' Second button for the first subset, checked and created the same way, with the
                ' Bitacora image as its icon.
                eActionButtonInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo() With {
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.eFacturasRecibidas.ToString(),
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.ConjuntoDocumentos.ToString(),
                    .IdConfiguracion = SubSetId, .Description = "Visualizar XML"}
                eActionButtonCollection = eActionButtonDO.FindBy(eActionButtonInfo)
                If eActionButtonCollection Is Nothing OrElse eActionButtonCollection.Count <= 0 Then
                    eActionButtonInfo.ExeFullPath = "eFacturas.exe"
                    eActionButtonInfo.ExeParameters = "&USR &PASS MFR &FOLIONUMBER"
                    eActionButtonInfo.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.SYSTEMEXE
                    eActionButtonInfo.Prompt = "Visualizar XML"
                    Dim ButtonId As Integer = eActionButtonDO.Save(eActionButtonInfo)
                    Try
                        Dim TempPath = Path.Combine(Environment.CurrentDirectory, "eFacturasTMP")
                        If Not Directory.Exists(TempPath) Then
                            Directory.CreateDirectory(TempPath)
                        End If
                        Dim TempFileName As String = Path.Combine(TempPath, String.Format("DocViz{0}.png", DateTime.Now.ToString("yyyyMMddHHmmss")))
                        CLS_FileAccess.WriteFile(TempFileName, CLS_Image.ConvertImageToByteArray(My.Resources.Bitacora, ImageFormat.Png))
                        eActionButtonDO.UploadIconImageFile(ButtonId, TempFileName, gUsuario.Iniciales)
                        File.Delete(TempFileName)
                    Catch ex As Exception

                    End Try
                End If


                ' Third button for the first subset, with the PDF image as its icon.
                eActionButtonInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo() With {
                       .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.eFacturasRecibidas.ToString(),
                       .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.ConjuntoDocumentos.ToString(),
                       .IdConfiguracion = SubSetId, .Description = "Exportar PDF"}
                eActionButtonCollection = eActionButtonDO.FindBy(eActionButtonInfo)
                If eActionButtonCollection Is Nothing OrElse eActionButtonCollection.Count <= 0 Then
                    eActionButtonInfo.ExeFullPath = "eFacturas.exe"
                    eActionButtonInfo.ExeParameters = "&USR &PASS EXPORTPDF &NUM_DOC"
                    eActionButtonInfo.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.SYSTEMEXE
                    eActionButtonInfo.Prompt = "Exportar PDF"
                    Dim ButtonId As Integer = eActionButtonDO.Save(eActionButtonInfo)
                    Try
                        Dim TempPath = Path.Combine(Environment.CurrentDirectory, "eFacturasTMP")
                        If Not Directory.Exists(TempPath) Then
                            Directory.CreateDirectory(TempPath)
                        End If
                        Dim TempFileName As String = Path.Combine(TempPath, String.Format("DocViz{0}.png", DateTime.Now.ToString("yyyyMMddHHmmss")))
                        CLS_FileAccess.WriteFile(TempFileName, CLS_Image.ConvertImageToByteArray(My.Resources.PDF, ImageFormat.Png))
                        eActionButtonDO.UploadIconImageFile(ButtonId, TempFileName, gUsuario.Iniciales)
                        File.Delete(TempFileName)
                    Catch ex As Exception

                    End Try
                End If

                ' Recupera el conjunto de firmas faltantes, ya sea por el estado de las mismas o bien por el tipo de facturas (recibidas o emitidas).
                ' Sólo este conjunto es el que estamos recuperando del ciclo de firmas en este procedimiento.

                Dim SubSetInfo2 As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = SubSetDAO.GetSubSetConfiguration(CLS_ReceivedComprobanteBAL.ClaveSubConjuntoFirmasFacturasRecibidasFirmadas)
                ' Second subset, the signed-documents list, built like the first one but from its
                ' own report.
                Dim SubSetId2 As Integer
                If SubSetInfo2 Is Nothing Then SubSetInfo2 = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo()

                ' Same ReporteBAL instance, this time building the report of completed signatures
                ' for the cycle.
                Dim ReporteId2 As Integer = ReporteBAL.ReporteBaseFirmasDeFacturasRecibidasFirmadas(IdCiclo)

                With SubSetInfo2
                    .AllowDelete = False
                    .AllowEdit = False
                    .AllowEditOnGrid = False
                    .AllowNew = False
                    .IdCicloDeFirmas = IdCiclo
                    .Code = CLS_ReceivedComprobanteBAL.ClaveSubConjuntoFirmasFacturasRecibidasFirmadas
                    .DisplayEmailButton = True
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    .ReadOnly = True
                    .SourceId = ReporteId2
                    .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
                    .Title = "Firmas realizadas de las facturas"
                End With

                ' SubSetId2 keys the next three buttons, which repeat the first subset's buttons.
                SubSetId2 = SubSetDAO.Save(SubSetInfo2)

                ' Agrega los ActionButtons.

                Dim eActionButtonInfo2 As CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo

                ' The description and subset id together make this lookup distinct from the first
                ' subset's Ver XML button.
                eActionButtonInfo2 = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo() With {
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.eFacturasRecibidas.ToString(),
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.ConjuntoDocumentos.ToString(),
                    .IdConfiguracion = SubSetId2, .Description = "Ver XML"}
                eActionButtonCollection = eActionButtonDO.FindBy(eActionButtonInfo2)
                ' Por seguridad, verifica la existencia previa del action button.
                If eActionButtonCollection Is Nothing OrElse eActionButtonCollection.Count <= 0 Then

                    eActionButtonInfo2.ExeFullPath = "eFacturas.exe"
                    eActionButtonInfo2.ExeParameters = "&USR &PASS VFR &FOLIONUMBER"
                    eActionButtonInfo2.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.SYSTEMEXE
                    eActionButtonInfo2.Prompt = "Ver XML"
                    Dim ButtonId As Integer = eActionButtonDO.Save(eActionButtonInfo2)
                    Try
                        Dim TempPath = Path.Combine(Environment.CurrentDirectory, "eFacturasTMP")
                        If Not Directory.Exists(TempPath) Then
                            Directory.CreateDirectory(TempPath)
                        End If
                        Dim TempFileName As String = Path.Combine(TempPath, String.Format("DocVer{0}.png", DateTime.Now.ToString("yyyyMMddHHmmss")))
                        CLS_FileAccess.WriteFile(TempFileName, CLS_Image.ConvertImageToByteArray(My.Resources.ExportXML, ImageFormat.Png))
                        eActionButtonDO.UploadIconImageFile(ButtonId, TempFileName, gUsuario.Iniciales)
                        File.Delete(TempFileName)
                    Catch ex As Exception

                    End Try
                End If

                ' Visualizar XML button for the second subset.
                eActionButtonInfo2 = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo() With {
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.eFacturasRecibidas.ToString(),
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.ConjuntoDocumentos.ToString(),
                    .IdConfiguracion = SubSetId2, .Description = "Visualizar XML"}
                eActionButtonCollection = eActionButtonDO.FindBy(eActionButtonInfo2)
                If eActionButtonCollection Is Nothing OrElse eActionButtonCollection.Count <= 0 Then
                    eActionButtonInfo2.ExeFullPath = "eFacturas.exe"
                    eActionButtonInfo2.ExeParameters = "&USR &PASS MFR &FOLIONUMBER"
                    eActionButtonInfo2.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.SYSTEMEXE
                    eActionButtonInfo2.Prompt = "Visualizar XML"
                    Dim ButtonId As Integer = eActionButtonDO.Save(eActionButtonInfo2)
                    Try
                        Dim TempPath = Path.Combine(Environment.CurrentDirectory, "eFacturasTMP")
                        If Not Directory.Exists(TempPath) Then
                            Directory.CreateDirectory(TempPath)
                        End If
                        Dim TempFileName As String = Path.Combine(TempPath, String.Format("DocViz{0}.png", DateTime.Now.ToString("yyyyMMddHHmmss")))
                        CLS_FileAccess.WriteFile(TempFileName, CLS_Image.ConvertImageToByteArray(My.Resources.Bitacora, ImageFormat.Png))
                        eActionButtonDO.UploadIconImageFile(ButtonId, TempFileName, gUsuario.Iniciales)
                        File.Delete(TempFileName)
                    Catch ex As Exception

                    End Try
                End If


                ' Exportar PDF button for the second subset.
                eActionButtonInfo2 = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo() With {
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.eFacturasRecibidas.ToString(),
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.ConjuntoDocumentos.ToString(),
                    .IdConfiguracion = SubSetId2, .Description = "Exportar PDF"}
                eActionButtonCollection = eActionButtonDO.FindBy(eActionButtonInfo2)
                If eActionButtonCollection Is Nothing OrElse eActionButtonCollection.Count <= 0 Then
                    eActionButtonInfo2.ExeFullPath = "eFacturas.exe"
                    eActionButtonInfo2.ExeParameters = "&USR &PASS EXPORTPDF &NUM_DOC"
                    eActionButtonInfo2.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.SYSTEMEXE
                    eActionButtonInfo2.Prompt = "Exportar PDF"
                    Dim ButtonId As Integer = eActionButtonDO.Save(eActionButtonInfo2)
                    Try
                        Dim TempPath = Path.Combine(Environment.CurrentDirectory, "eFacturasTMP")
                        If Not Directory.Exists(TempPath) Then
                            Directory.CreateDirectory(TempPath)
                        End If
                        Dim TempFileName As String = Path.Combine(TempPath, String.Format("DocViz{0}.png", DateTime.Now.ToString("yyyyMMddHHmmss")))
                        CLS_FileAccess.WriteFile(TempFileName, CLS_Image.ConvertImageToByteArray(My.Resources.PDF, ImageFormat.Png))
                        eActionButtonDO.UploadIconImageFile(ButtonId, TempFileName, gUsuario.Iniciales)
                        File.Delete(TempFileName)
                    Catch ex As Exception

                    End Try
                End If


                ' Third subset, the pending-signatures list, built the same way.
                Dim SubSetInfo3 As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = SubSetDAO.GetSubSetConfiguration(CLS_ReceivedComprobanteBAL.ClaveSubConjuntoFirmasFacturasRecibidasPorFirmar)
                Dim SubSetId3 As Integer
                If SubSetInfo3 Is Nothing Then SubSetInfo3 = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

                ' Report of signatures still to be made, again tied to IdCiclo.
                Dim ReporteId3 As Integer = ReporteBAL.ReporteBaseFirmasDeFacturasRecibidasPorRealizar(IdCiclo)

                With SubSetInfo3
                    .AllowDelete = False
                    .AllowEdit = False
                    .AllowEditOnGrid = False
                    .AllowNew = False
                    .IdCicloDeFirmas = IdCiclo
                    .Code = CLS_ReceivedComprobanteBAL.ClaveSubConjuntoFirmasFacturasRecibidasPorFirmar
                    .DisplayEmailButton = True
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    .ReadOnly = True
                    .SourceId = ReporteId3
                    .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
                    .Title = "Firmas por realizar de las facturas"
                End With
                ' SubSetId3 keys the last three buttons.
                SubSetId3 = SubSetDAO.Save(SubSetInfo3)


                ' Ver XML button for the third subset.
                Dim eActionButtonInfo3 As New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo() With {
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.eFacturasRecibidas.ToString(),
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.ConjuntoDocumentos.ToString(),
                    .IdConfiguracion = SubSetId3, .Description = "Ver XML"}

                eActionButtonCollection = eActionButtonDO.FindBy(eActionButtonInfo3)
                If eActionButtonCollection Is Nothing OrElse eActionButtonCollection.Count <= 0 Then
                    eActionButtonInfo3.ExeFullPath = "eFacturas.exe"
                    eActionButtonInfo3.ExeParameters = "&USR &PASS VFR &FOLIONUMBER"
                    eActionButtonInfo3.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.SYSTEMEXE
                    eActionButtonInfo3.Prompt = "Ver XML"
                    Dim ButtonId As Integer = eActionButtonDO.Save(eActionButtonInfo3)
                    Try
                        Dim TempPath = Path.Combine(Environment.CurrentDirectory, "eFacturasTMP")
                        If Not Directory.Exists(TempPath) Then
                            Directory.CreateDirectory(TempPath)
                        End If
                        Dim TempFileName As String = Path.Combine(TempPath, String.Format("DocVer{0}.png", DateTime.Now.ToString("yyyyMMddHHmmss")))
                        CLS_FileAccess.WriteFile(TempFileName, CLS_Image.ConvertImageToByteArray(My.Resources.ExportXML, ImageFormat.Png))
                        eActionButtonDO.UploadIconImageFile(ButtonId, TempFileName, gUsuario.Iniciales)
                        File.Delete(TempFileName)
                    Catch ex As Exception

                    End Try
                End If

                ' Visualizar XML button for the third subset.
                eActionButtonInfo3 = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo() With {
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.eFacturasRecibidas.ToString(),
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.ConjuntoDocumentos.ToString(),
                    .IdConfiguracion = SubSetId3, .Description = "Visualizar XML"}

                eActionButtonCollection = eActionButtonDO.FindBy(eActionButtonInfo3)
                If eActionButtonCollection Is Nothing OrElse eActionButtonCollection.Count <= 0 Then
                    eActionButtonInfo3.ExeFullPath = "eFacturas.exe"
                    eActionButtonInfo3.ExeParameters = "&USR &PASS MFR &FOLIONUMBER"
                    eActionButtonInfo3.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.SYSTEMEXE
                    eActionButtonInfo3.Prompt = "Visualizar XML"
                    Dim ButtonId As Integer = eActionButtonDO.Save(eActionButtonInfo3)
                    Try
                        Dim TempPath = Path.Combine(Environment.CurrentDirectory, "eFacturasTMP")
                        If Not Directory.Exists(TempPath) Then
                            Directory.CreateDirectory(TempPath)
                        End If
                        Dim TempFileName As String = Path.Combine(TempPath, String.Format("DocViz{0}.png", DateTime.Now.ToString("yyyyMMddHHmmss")))
                        CLS_FileAccess.WriteFile(TempFileName, CLS_Image.ConvertImageToByteArray(My.Resources.Bitacora, ImageFormat.Png))
                        eActionButtonDO.UploadIconImageFile(ButtonId, TempFileName, gUsuario.Iniciales)
                        File.Delete(TempFileName)
                    Catch ex As Exception

                    End Try
                End If

                ' Exportar PDF button for the third subset, held in a separate variable but
                ' handled like the others.
                Dim eActionButtonInfo4 As CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo() With {
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.eFacturasRecibidas.ToString(),
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.ConjuntoDocumentos.ToString(),
                    .IdConfiguracion = SubSetId3, .Description = "Exportar PDF"}
                eActionButtonCollection = eActionButtonDO.FindBy(eActionButtonInfo4)
                If eActionButtonCollection Is Nothing OrElse eActionButtonCollection.Count <= 0 Then
                    eActionButtonInfo4.ExeFullPath = "eFacturas.exe"
                    eActionButtonInfo4.ExeParameters = "&USR &PASS EXPORTPDF &NUM_DOC"
                    eActionButtonInfo4.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.SYSTEMEXE
                    eActionButtonInfo4.Prompt = "Exportar PDF"
                    Dim ButtonId As Integer = eActionButtonDO.Save(eActionButtonInfo4)
                    Try
                        Dim TempPath = Path.Combine(Environment.CurrentDirectory, "eFacturasTMP")
                        If Not Directory.Exists(TempPath) Then
                            Directory.CreateDirectory(TempPath)
                        End If
                        Dim TempFileName As String = Path.Combine(TempPath, String.Format("DocViz{0}.png", DateTime.Now.ToString("yyyyMMddHHmmss")))
                        CLS_FileAccess.WriteFile(TempFileName, CLS_Image.ConvertImageToByteArray(My.Resources.PDF, ImageFormat.Png))
                        eActionButtonDO.UploadIconImageFile(ButtonId, TempFileName, gUsuario.Iniciales)
                        File.Delete(TempFileName)
                    Catch ex As Exception

                    End Try
                End If
            End If

            ' Returned whether or not the book existed; errors from the saves propagate, while
            ' icon upload errors have been absorbed above.
            Return True
        End Function

        'Función que actualiza el valor de la referencia en el registro.
        Public Function UpdateReferencia(ByVal uuid As String, ByVal docsap As String, ByVal referencia As String) As Boolean
            ' A fresh DAO does the update, so this object's ConnectionString is not passed to it;
            ' the result is returned unchanged.
            Dim RecibidosDAO As New CLS_ReceivedComprobanteDAO()
            Return (RecibidosDAO.UpdateReferencia(uuid, docsap, referencia))
        End Function

        ''' <summary>
        ''' Adds ten columns to the received book's header table in one SQL batch, each guarded by
        ''' COL_LENGTH so only missing columns are added and repeated runs change nothing; any
        ''' exception is swallowed and the method returns False.
        ''' </summary>
        Public Function Addcolumns() As Boolean
            Try
                Dim SqlString As New StringBuilder()
                Dim MaestraDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                ' The header table name comes from the book catalog and is concatenated directly
                ' into each statement below.
                Dim BookHeaderTable As String = MaestraDAL.GetHeaderTableName(BookName)
                With SqlString
                    .AppendLine("IF COL_LENGTH('" & BookHeaderTable & "','DocSAP') IS NULL BEGIN")
                    ' Eight columns are nvarchar(250); Mensaje and Observaciones further down are
                    ' nvarchar(max).
                    .AppendLine("ALTER TABLE " & BookHeaderTable & " ADD DocSAP nvarchar(250)")
                    .AppendLine("END")

                    .AppendLine("IF COL_LENGTH('" & BookHeaderTable & "','MonSap') IS NULL BEGIN")
                    .AppendLine("ALTER TABLE " & BookHeaderTable & " ADD MonSap nvarchar(250)")
                    .AppendLine("END")

                    .AppendLine("IF COL_LENGTH('" & BookHeaderTable & "','ImporteSap') IS NULL BEGIN")
                    .AppendLine("ALTER TABLE " & BookHeaderTable & " ADD ImporteSap nvarchar(250)")
                    .AppendLine("END")

                    .AppendLine("IF COL_LENGTH('" & BookHeaderTable & "','FhaInicialXML') IS NULL BEGIN")
                    .AppendLine("ALTER TABLE " & BookHeaderTable & " ADD FhaInicialXML nvarchar(250)")
                    .AppendLine("END")

                    .AppendLine("IF COL_LENGTH('" & BookHeaderTable & "','EstatusIniSat') IS NULL BEGIN")
                    .AppendLine("ALTER TABLE " & BookHeaderTable & " ADD EstatusIniSat nvarchar(250)")
                    .AppendLine("END")

                    .AppendLine("IF COL_LENGTH('" & BookHeaderTable & "','Referencia') IS NULL BEGIN")
                    .AppendLine("ALTER TABLE " & BookHeaderTable & " ADD Referencia nvarchar(250)")
                    .AppendLine("END")

                    .AppendLine("IF COL_LENGTH('" & BookHeaderTable & "','FechaActualizacionSAT') IS NULL BEGIN")
                    .AppendLine("ALTER TABLE " & BookHeaderTable & " ADD FechaActualizacionSAT nvarchar(250)")
                    .AppendLine("END")

                    .AppendLine("IF COL_LENGTH('" & BookHeaderTable & "','EstatusSAT') IS NULL BEGIN")
                    .AppendLine("ALTER TABLE " & BookHeaderTable & " ADD EstatusSAT nvarchar(250)")
                    .AppendLine("END")


                    .AppendLine("IF COL_LENGTH('" & BookHeaderTable & "','Mensaje') IS NULL BEGIN")
                    .AppendLine("ALTER TABLE " & BookHeaderTable & " ADD Mensaje nvarchar(max)")
                    .AppendLine("END")

                    .AppendLine("IF COL_LENGTH('" & BookHeaderTable & "','Observaciones') IS NULL BEGIN")
                    .AppendLine("ALTER TABLE " & BookHeaderTable & " ADD Observaciones nvarchar(max)")
                    .AppendLine("END")

                End With
                ' The whole batch runs in one call on this object's ConnectionString, and the
                ' result is True whenever the returned count is not zero.
                Return (SqlHelper.ExecuteNonQuery(SqlString.ToString, ConnectionString) <> 0)
            Catch ex As Exception

            End Try
            ' Reached only when the Try failed, since the Try returns on its own.
            Return (False)
        End Function

        Public Function GetComprobante(ByVal UUID As String) As CLS_ComprobanteInfo
            Try
                ' Pass-through to the DAO; errors are rethrown with the method name prefixed and
                ' only the message kept.
                Return ReceivedComprobanteDAL.GetComprobante(UUID)
            Catch ex As Exception
                Throw New Exception(String.Format("GetComprobante: {0}", ex.Message))
            End Try
        End Function

        Public Function GetXml(ByVal UUID As String) As String
            Try
                ' Returns the stored XML text for the UUID as the DAO gives it.
                Return ReceivedComprobanteDAL.GetXml(UUID)
            Catch ex As Exception
                Throw New Exception(String.Format("GetXml: {0}", ex.Message))
            End Try
        End Function

        Public Function GetXmlAcuseCancelado(ByVal UUID As String) As String
            Try
                ' Returns the DAO's stored cancellation acknowledgment XML for the UUID.
                Return ReceivedComprobanteDAL.GetXmlAcuseCancelado(UUID)
            Catch ex As Exception
                Throw New Exception(String.Format("GetXmlAcuseCancelado: {0}", ex.Message))
            End Try
        End Function

        Public Function ExisteComprobante(ByVal UUID As String) As Boolean
            Try
                ' Existence test by UUID, answered by the DAO.
                Return ReceivedComprobanteDAL.ExisteComprobante(UUID)
            Catch ex As Exception
                Throw New Exception(String.Format("ExisteComprobante: {0}", ex.Message))
            End Try
        End Function


        Public Function ExisteListaComprobante(ByVal UUIDList As List(Of String)) As Boolean
            Try
                ' The whole list is handed to the DAO in one call, and a single Boolean comes back
                ' for it.
                Return ReceivedComprobanteDAL.ExisteListaComprobante(UUIDList)
            Catch ex As Exception
                Throw New Exception(String.Format("ExisteListaComprobante: {0}", ex.Message))
            End Try
        End Function

        Public Function GetPendingCFD() As DataTable
            Try
                ' Returns the DAO's table of pending records as given.
                Return ReceivedComprobanteDAL.GetPendingCFD()
            Catch ex As Exception
                Throw New Exception(String.Format("GetPendingCFD: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Creates the two email templates used by SendReceivedReport, "RecibidosImportados" and
        ''' "RecibidosConError", when the lookup returns Nothing; errors are appended to
        ''' Email_Log.txt in the working directory instead of being thrown.
        ''' </summary>
        Public Shared Sub VerifyMailTemplate()
            Try
                Dim TemplateDAO As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate()
                '---------------------------------- IMPORTADOS ----------------------------------
                Dim TemplateInfo As CLS_EmailTemplateInfo = TemplateDAO.GetEmailTemplate("RecibidosImportados")
                ' Only Nothing counts as missing here, unlike VerifyReceivedCFDRows, which also
                ' treats an Id of zero or less as missing.
                If TemplateInfo Is Nothing Then
                    TemplateInfo = New CLS_EmailTemplateInfo()
                    With TemplateInfo
                        .Name = "RecibidosImportados"
                        .EmailSender = "reportes@correo.example"
                        .DisplayName = "ValidaNet"
                        .Subject = "Reporte consolidado de recepción y validación."
                        ' The body ends in blank lines; SendReceivedReport may append a "no data"
                        ' note after them.
                        .Body = "<font>A quien corresponda:</font><br><br><font>Relación de documentos recibidos de todas las sociedades en ValidaNet.</font><br><br><br>"
                    End With
                    TemplateDAO.Save(TemplateInfo)
                End If

                '---------------------------------- CON ERRORES ----------------------------------
                TemplateInfo = TemplateDAO.GetEmailTemplate("RecibidosConError")
                If TemplateInfo Is Nothing Then
                    TemplateInfo = New CLS_EmailTemplateInfo()
                    With TemplateInfo
                        .Name = "RecibidosConError"
                        .EmailSender = "reportes@correo.example"
                        .DisplayName = "ValidaNet"
                        .Subject = "Reporte consolidado de recepción y validación por incidencias en validación."
                        .Body = "<font>A quien corresponda:</font><br><br><font>Relación de documentos recibidos con ERRORES de todas las sociedades en ValidaNet.</font><br><br><br>"
                    End With
                    TemplateDAO.Save(TemplateInfo)
                End If

            Catch ex As Exception
                ' The log line starts with the current time and ends with the exception message;
                ' the exception is not rethrown, so callers never learn of the failure.
                File.AppendAllLines("Email_Log.txt", New String() {String.Format("{0} ChangeProjectAndGetData: {1}", Now.ToString, ex.Message)})
            End Try
        End Sub

        ''' <summary>
        ''' Emails a consolidated report for a date: it checks the SMTP and ValidaNet settings,
        ''' collects valid recipients, picks the template for the report type, attaches an Excel
        ''' workbook when data exists, sends the mail, and deletes the workbook; nothing is sent
        ''' when there are no valid recipients.
        ''' </summary>
        Public Shared Sub SendReceivedReport(_fecha As Date, tipoReporte As CLS_ReceivedComprobanteDAO.TipoReporteRecibidos)
            Try
                Dim companyConfigBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration()
                Dim companyConfig As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = companyConfigBAL.GetConfig()
                If companyConfig Is Nothing Then
                    ' A missing general configuration stops the report before any data is read.
                    Throw New Exception("No se encontró la configuración general de MINETRA (F5)")
                End If

                'valida correo
                If String.IsNullOrWhiteSpace(companyConfig.SmtpLogin) OrElse Not CLS_Email.IsValidEmailAddress(companyConfig.SmtpLogin) Then
                    Throw New Exception("No está configurado el correo de salida (F5), o no es un correo válido")
                End If

                ' Declared As Object, so LoadConfiguration is bound at run time and its result is
                ' converted to CLS_InterfaseBetaConfigInfo on assignment.
                Dim interfaceBAL As Object = New CLS_InterfaseBetaConfigBAL
                Dim facturakConfigInfo As CLS_InterfaseBetaConfigInfo = interfaceBAL.LoadConfiguration()
                If facturakConfigInfo Is Nothing Then
                    Throw New Exception("No está configurado ValidaNet.")
                End If

                Dim emailAddresses As New List(Of String)
                If Not String.IsNullOrWhiteSpace(facturakConfigInfo.EmailForResults) Then
                    ' Recipients are split on ";" with empty entries dropped, then blank or
                    ' invalid ones are skipped; for example "x;;y" gives two candidates, and if
                    ' none is valid emailAddresses stays empty and no mail goes out.
                    Dim emails() = facturakConfigInfo.EmailForResults.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each email In emails
                        If Not String.IsNullOrWhiteSpace(email) AndAlso CLS_Email.IsValidEmailAddress(email) Then
                            emailAddresses.Add(email)
                        End If
                    Next
                End If

                If emailAddresses.Count > 0 Then
                    Dim templateBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate()
                    ' Importados selects "RecibidosImportados"; every other report type selects
                    ' "RecibidosConError".
                    Dim templateInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo = templateBAL.GetEmailTemplate(If(tipoReporte = CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Importados, "RecibidosImportados", "RecibidosConError"))
                    If templateInfo Is Nothing Then
                        Throw New Exception($"No se encontró la plantilla de correo: {If(tipoReporte = CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Importados, "RecibidosImportados", "RecibidosConError")}")
                    End If

                    Dim _attachments As New List(Of String)
                    ' The file name is the current time to the millisecond plus ".xls", placed in
                    ' a Temp folder under the current directory.
                    Dim nombreArchivo = $"{DateTime.Now.ToString("yyyyMMddHHmmssfff")}.xls"
                    Dim _path = Path.Combine(Environment.CurrentDirectory, "Temp")
                    Dim tempFileXLS = Path.Combine(_path, nombreArchivo)
                    ' Nothing comes back when no multi-company configuration exists, and an empty
                    ' DataSet when no project had rows; both take the no-data branch below.
                    Dim ds As DataSet = GetMultiCompanyReceivedData(_fecha, tipoReporte)

                    If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                        If Not Directory.Exists(_path) Then : Directory.CreateDirectory(_path) : End If
                        ' generarExcel gets the folder and the base name without extension and
                        ' adds ".xls" itself, producing the same path as tempFileXLS.
                        Dim generado As Boolean = generarExcel(ds, _path, Path.GetFileNameWithoutExtension(nombreArchivo), tipoReporte)
                        ' The file is attached only if generarExcel reports success; otherwise the
                        ' mail goes out without an attachment.
                        If generado Then
                            _attachments.Add(tempFileXLS)
                        End If
                    Else
                        With templateInfo
                            ' The note is added only to the in-memory template, which is not
                            ' saved, so the stored template stays unchanged.
                            .Body &= "<font>No hay información para mostrar en la fecha indicada</font><br><br><br>"
                        End With
                    End If

                    ' The SMTP login doubles as the From address, with the template's display
                    ' name, subject and body; the attachment list may be empty.
                    Try
                        'Envía reporte
                        CLS_Email.SendEmailMessage(companyConfig.SmtpServer, companyConfig.SmtpPort,
                                                       companyConfig.SmtpLogin, companyConfig.SmtpPass,
                                                       companyConfig.SmtpLogin, templateInfo.DisplayName, emailAddresses,
                                                       templateInfo.Subject, templateInfo.Body, False, True, _attachments, companyConfig.SmtpSSL)

                    Finally
                        'Borra reporte
                        Try
                            ' The Finally runs whether or not sending succeeded, and any failure
                            ' while deleting is ignored so it cannot hide a send error.
                            If File.Exists(tempFileXLS) Then
                                File.Delete(tempFileXLS)
                            End If
                        Catch
                        End Try
                    End Try

                End If


            Catch ex As Exception
                ' Every failure above, including the configuration checks, reaches the caller as
                ' one exception prefixed with the method name.
                Throw New Exception($"SendReceivedReport: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Gathers received-invoice data for one date from every configured project into one
        ''' DataSet, one table per project that has rows, each named after the project's RFC;
        ''' returns Nothing when there is no configuration or no project.
        ''' </summary>
        Public Shared Function GetMultiCompanyReceivedData(Fecha As Date, tipoReporte As CLS_ReceivedComprobanteDAO.TipoReporteRecibidos) As DataSet
            Try
                Dim configInfo As CLS_MultiCompanyConfigInfo = CLS_MultiCompanyConfigInfo.LoadConfig()
                'Verifica config multiempresa
                If configInfo IsNot Nothing AndAlso configInfo.ProjectsConfigList.Count > 0 Then
                    Dim _dsExportar As New DataSet
                    For Each projectInfo As CLS_MultiCompanyConfigInfo.ProjectConfigInfo In configInfo.ProjectsConfigList
                        ' Each project is read through its own connection string, so the DAO query
                        ' runs once per project database.
                        Dim conPro As String = MOD_Funciones.GetProjectConnectionString(projectInfo.ProjectId)
                        Dim data As DataTable = CLS_ReceivedComprobanteDAO.GetReceivedData(Fecha, tipoReporte, conPro)
                        ' Projects with no rows add no table, so the DataSet can end up with zero
                        ' tables.
                        If data IsNot Nothing AndAlso data.Rows.Count > 0 Then

                            If tipoReporte = CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Errores Then
                                ' For the Errores report the Fecha column is dropped before
                                ' export, which shifts the remaining columns one letter left
                                ' compared with an Importados table.
                                data.Columns.Remove("Fecha")
                            End If
                            ' The RFC becomes the worksheet name in generarExcel; two projects
                            ' with the same RFC would make Tables.Add throw a
                            ' DuplicateNameException, which surfaces through the Catch.
                            data.TableName = projectInfo.RFC
                            _dsExportar.Tables.Add(data)
                        End If
                    Next
                    Return _dsExportar
                End If
                Return Nothing
            Catch ex As Exception
                Throw New Exception($"GetMultiCompanyReceivedData: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Writes each table of the DataSet to its own worksheet, applies bold headers and date and
        ''' currency formats, and saves the workbook as path plus fileName plus ".xls"; returns
        ''' False without writing when the DataSet, path or name is missing or the name is blank.
        ''' </summary>
        Private Shared Function generarExcel(dsXls As DataSet, path As String, fileName As String, tipoReporte As CLS_ReceivedComprobanteDAO.TipoReporteRecibidos) As Boolean
            Try
                'coloca endoso predefinido en TODOS y los datos del reporte
                If (Not dsXls Is Nothing) AndAlso (Not path Is Nothing) AndAlso (Not fileName Is Nothing) AndAlso fileName.Trim <> "" Then
                    ' A new workbook already holds one worksheet, which is why the loop only adds
                    ' sheets from the second table onward.
                    Dim workbook As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook(System.Globalization.CultureInfo.CurrentCulture)
                    Dim num As Integer = 0
                    ' Letters used to name the last header column; only A to Z are present, so a
                    ' table with more than 26 columns indexes past the end and throws.
                    Dim cols As Char() = "ABCDEFGHIJKLMNOPQRSTUVWXYZ".ToCharArray()

                    For Each dt As DataTable In dsXls.Tables
                        If num <> 0 Then
                            workbook.Worksheets.Add()
                        End If
                        ' num counts the sheets written so far and doubles as the index of the
                        ' sheet for the current table.
                        Dim sheet = workbook.Worksheets(num)
                        Dim cellini = sheet.Cells("A1")

                        ' Copies the table with its column names into row 1 and the data from row
                        ' 2 down.
                        cellini.CopyFromDataTable(dt, SpreadsheetGear.Data.SetDataFlags.None)
                        ' The header row is bolded up to the table's last column; with 8 columns,
                        ' cols(7) gives "H" and the range is "A1:H1".
                        cellini($"A1:{cols(dt.Columns.Count - 1).ToString}1").Font.Bold = True

                        'DD/MM/YYYY
                        cellini($"A2:{If(tipoReporte = CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Importados, "B", "A")}{dt.Rows.Count.ToString}").EntireColumn.NumberFormat = "DD/MM/YYYY"
                        ' Currency format goes on column H for Importados and G for Errores; as
                        ' with the date line above, EntireColumn formats the whole column, so the
                        ' row bound in the range text does not limit it.
                        cellini($"{If(tipoReporte = CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Importados, "H", "G")}2:{If(tipoReporte = CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Importados, "H", "G")}{dt.Rows.Count.ToString}").EntireColumn.NumberFormat = "$#,##0.#0"


                        ' Column widths are fitted after the data and formats are in place, so the
                        ' formatted values decide the widths.
                        sheet.UsedRange.Columns.AutoFit()
                        ' The sheet takes the table name, which GetMultiCompanyReceivedData set to
                        ' the project's RFC.
                        CType(sheet, SpreadsheetGear.ISheet).Name = dt.TableName
                        num += 1
                    Next
                    ' Funciones.mod_path_ prepares the folder part before the name and extension
                    ' are appended.
                    Dim file As String = Funciones.mod_path_(path) & fileName & ".xls"
                    ' Excel8 is the legacy binary .xls format, matching the extension used here
                    ' and in SendReceivedReport.
                    workbook.SaveAs(file, SpreadsheetGear.FileFormat.Excel8)
                    workbook.Close()
                    Return True
                Else
                    Return False
                End If


            Catch ex As Exception
                Console.WriteLine($"generarExcel: {ex.ToString}")
                ' The full exception text goes to the console, then the exception is thrown again
                ' for the caller.
                Throw ex
            End Try
        End Function

#Region "Email Templates"

        ''' <summary>
        ''' Placeholder texts expected in template bodies; ResultTable is the one written into both
        ''' import result templates by VerifyReceivedCFDRows.
        ''' </summary>
        Public Class EmailVariables
            Public Const ResultTable As String = "{@ResultTable}"
            Public Const CompanyName As String = "{@CompanyName}"
            Public Const SupplierRFC As String = "{@EmisorRFC}"
            Public Const SupplierName As String = "{@EmisorRazonSocial}"
            Public Const SupplierUserName As String = "{@UserName}"
            Public Const SupplierPassword As String = "{@Password}"
            Public Const FolioNumber As String = "{@FolioNumber}"
            Public Const FolioSerie As String = "{@FolioSerie}"
            Public Const TypeVoucher As String = "{@TypeVoucher}"
            Public Const ComplementoCP As String = "{@ComplementoCP}"
        End Class

        ''' <summary>
        ''' The same two names VerifyMailTemplate creates and SendReceivedReport selects by report
        ''' type, gathered here as constants.
        ''' </summary>
        Public Structure EmailTemplateNames
            Public Const RecibidosImportados As String = "RecibidosImportados"
            Public Const RecibidosConError As String = "RecibidosConError"
        End Structure

#End Region

    End Class

End Namespace
