' Provisions and serves the received-invoice side of the system. The setup methods create a
' series, its folios, book checks, email templates, an import report, a data view, a signature
' cycle with subsets and buttons, and extra header columns. Each one reads an entity by a fixed
' key and creates or overwrites it, so rerunning them is expected. The instance methods share one
' data-access object and the ConnectionString that is pushed into it, and they turn stored
' comprobantes into PDF bytes. The shared methods collect per-company received data, write it to a
' spreadsheet and email it, and they use no instance state.
Imports Estuder = LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Namespace BusinessLayer
''' <summary>
''' Instance members work through the ReceivedComprobanteDAL field and the TempPath and
''' ConnectionString properties. Shared members build their own configuration and connections, so
''' they can run without an instance. The constants below are the fixed keys that the setup methods
''' look up, so renaming one makes the next setup run create a second record instead of finding the
''' existing one.
''' </summary>
Public Class CLS_ReceivedComprobanteBAL

#Region "Propiedades"

    ''' <summary>
    ''' Nombre del libro para los comprobantes recibidos
    ''' </summary>
    ''' <remarks></remarks>
    Public Const BookName As String = "eFact_ReceivedCFD"

    ''' <summary>
    ''' Nombre de la serie por defecto para los comprobantes recibidos
    ''' </summary>
    ''' <remarks></remarks>
    Public Const DefaultSerie As String = "Recibidas"

    ''' <summary>
    ''' Nombre de la serie por defecto para el tipo de comprobante REC_PAGO.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const RECPAGSerie As String = "RECPAG"

    ''' <summary>
    ''' Nombre de la serie por defecto para el tipo de comprobante PAGO.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const PAGSerie As String = "PAG"

    ''' <summary>
    ''' Used by CreateRecividasDatosExtraView both as the key that finds an existing view and as the
    ''' Description of the view it saves, so both uses must keep the same text.
    ''' </summary>
    Public Const DefaultViewName As String = "eFact_RecibidasView"

    Public Const DefaultViewName1 As String = "eFact_RECPAGView"

    ''' <summary>
    ''' Nombre del libro para las facturas de tipo PAG
    ''' </summary>
    ''' <remarks></remarks>
    Public Const BookNamePagos As String = "eFact_SRECPAG09"

    ''' <summary>
    ''' Nombre de la plantilla de correo para notificaciones de resultado de importación a proveedores.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ImportResultSupplierTemplate As String = "ResultSupplierEmail"

    ''' <summary>
    ''' Nombre de la plantilla de correo para notificaciones de resultado de importación a usuario administrador.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ImportResultAdminTemplate As String = "ResultAdminEmail"

    ''' <summary>
    ''' Nombre del reporte que contendrá el resumen de las importaciones realizadas.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ImportReport As String = "ReporteDeImportacion"

    ''' <summary>
    ''' Created in the constructor and not replaced afterwards, so the ConnectionString getter
    ''' always reads from it on constructed instances. Only the two PDF overloads and the delegation
    ''' region go through this field. Other methods create their own CLS_ReceivedComprobanteDAO.
    ''' </summary>
    Dim ReceivedComprobanteDAL As DataLayer.CLS_ReceivedComprobanteDAO

    ''' <summary>
    ''' Clave del ciclo base de firmas.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ClaveCicloDeFirmas As String = "FacturasRecibidas"

    ''' <summary>
    ''' Clave del grupo de firmantes GRUPO BAJO.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ClaveGrupoFirmante1 As String = "GrupoFBajo"

    ''' <summary>
    ''' Clave del grupo de firmante GRUPO MEDIO.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ClaveGrupoFirmante2 As String = "GrupoFMedio"

    ''' <summary>
    ''' Clave del grupo de firmante GRUPO ALTO.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ClaveGrupoFirmante3 As String = "GrupoFAlto"

    ''' <summary>
    ''' Clave del usuario Firmante No. 1
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ClaveUsuarioFirmante1 = "2"

    ''' <summary>
    ''' Clave del usuario Firmante No. 2
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ClaveUsuarioFirmante2 = "1"

    ''' <summary>
    ''' Clave del SubConjunto de Firmas para Facturas Recibidas por Firmar.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ClaveSubConjuntoFirmasFacturasRecibidas As String = "FirmasFacturasRecibidas"

    ''' <summary>
    ''' Clave del subconjunto de firmas para los documentos genéricos.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ClaveSubConjuntoFirmasFacturasRecibidasGenerales As String = "FirmasFacturasGenerales"

    ''' <summary>
    ''' Clave del subConjunto de firmas para las facturas Recibidas firmadas.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ClaveSubConjuntoFirmasFacturasRecibidasFirmadas As String = "FirmasFacturasFirmadas"

    ''' <summary>
    ''' Clave del subconjunto de firmas para las facturas emitidas por firmar
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ClaveSubConjuntoFirmasFacturasRecibidasPorFirmar As String = "FirmasFacturasPorFirmar"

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
    ''' Template keys shared by VerifyMailTemplate, which creates the templates, and
    ''' SendReceivedReport, which looks them up by report type; a mismatch between the two makes
    ''' SendReceivedReport throw.
    ''' </summary>
    Public Structure EmailTemplateNames
        Public Const RecibidosImportados As String = "RecibidosImportados"
        Public Const RecibidosConError As String = "RecibidosConError"
    End Structure


#End Region


    ''' <summary>
    ''' Backing value for ConnectionString that is kept even while the DAO exists, so a value set
    ''' here survives if the getter ever falls back to it.
    ''' </summary>
    Private m_ConnectionString As String
    ''' <summary>
    ''' The setter writes both the backing field and the DAO, so later DAO calls use the new value.
    ''' The getter prefers the DAO's own value, so whatever the DAO holds wins over
    ''' m_ConnectionString. The PDF methods pass this value to CLS_SerieBAL and CLS_ComprobanteBAL,
    ''' so set it before calling them.
    ''' </summary>
    Property ConnectionString As String
        Get
            If ReceivedComprobanteDAL IsNot Nothing Then
                Return ReceivedComprobanteDAL.ConnectionString
            Else
                Return m_ConnectionString
            End If
        End Get
        Set(value As String)
            m_ConnectionString = value
            If ReceivedComprobanteDAL IsNot Nothing Then
                ReceivedComprobanteDAL.ConnectionString = value
            End If
        End Set
    End Property

    Private m_TempPath As String
    ''' <summary>
    ''' Working directory for PDF export. Both GetComprobantePDF overloads throw at once when it is
    ''' Nothing or empty, create the directory if it is missing, and write and delete their
    ''' temporary PDF inside it.
    ''' </summary>
    Public Property TempPath() As String
        Get
            Return m_TempPath
        End Get
        Set(value As String)
            m_TempPath = value
        End Set
    End Property

#Region "Constructores"

    ''' <summary>
    ''' Creating the DAO here is what makes the ConnectionString property delegate to it from the
    ''' start.
    ''' </summary>
    Sub New()
        ReceivedComprobanteDAL = New DataLayer.CLS_ReceivedComprobanteDAO()
    End Sub

#End Region

#Region "Funciones Publicas"

    ''' <summary>
    ''' Ensures the RECPAG payment series exists for received invoices. If its book is not found,
    ''' the method builds a series with one folio range and saves it. If the book is found, it only
    ''' runs CheckFields on that book. The series is saved as inactive and tied to the third
    ''' received-invoice comprobante type. It returns True when it completes, and any failure is
    ''' logged to the console and rethrown with the method name as prefix.
    ''' </summary>
    Public Function VerifySerieRECPAG() As Boolean
        Try
            Dim TipoComprobanteDao As New DataLayer.CLS_TipoComprobanteDAO()
            Dim TipoComprobanteBuscadoInfo As New CLS_TipoComprobanteInfo
            ' Filters comprobante types by received direction; the position used below depends on
            ' the order FindBy returns for this filter.
            TipoComprobanteBuscadoInfo.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas

            Dim TipoComprobanteListado As List(Of CLS_TipoComprobanteInfo) = TipoComprobanteDao.FindBy(TipoComprobanteBuscadoInfo)

            If TipoComprobanteListado IsNot Nothing AndAlso TipoComprobanteListado.Count > 0 Then
                ' Depends on position: FindBy must return at least three entries, or Item(2)
                ' throws and the Catch rewraps the error. An empty or Nothing list skips the whole
                ' series step and the method still returns True.
                TipoComprobanteBuscadoInfo = TipoComprobanteListado.Item(2) 'el tercer valor de la lista es "PAGO" Para las Facturas Recibidas.

                Dim NewSerieInfo As New CLS_SerieInfo

                NewSerieInfo.Rfc = ""
                ' The series covers folios 1 through 100000 under approval year Now.Year, so the
                ' saved year depends on the clock when setup first runs.
                NewSerieInfo.Serie = RECPAGSerie
                NewSerieInfo.ApprovalNumber = 1234
                NewSerieInfo.ApprovalYear = Now.Year
                NewSerieInfo.FirstFolio = 1
                NewSerieInfo.LastFolio = 100000
                NewSerieInfo.SerialKey = "ABCD"
                NewSerieInfo.Active = False 'Para que no lo tome la validación de Timbrar
                ' OperationType links the series to the comprobante type chosen by position above.
                NewSerieInfo.OperationType = TipoComprobanteBuscadoInfo.Id
                NewSerieInfo.TimbraFactura = "S"

                ' The single folio range copies the series' approval number, year and bounds, so
                ' the series and its folio record agree. Changing one set without the other leaves
                ' them out of step.
                Dim NewFolioInfo As New CLS_FoliosInfo
                NewFolioInfo.ApprovalNumber = NewSerieInfo.ApprovalNumber
                NewFolioInfo.ApprovalYear = NewSerieInfo.ApprovalYear
                NewFolioInfo.FirstFolio = NewSerieInfo.FirstFolio
                NewFolioInfo.LastFolio = NewSerieInfo.LastFolio
                NewFolioInfo.SerialKey = "ABCD"

                NewSerieInfo.Folios.Add(NewFolioInfo)

                ' Builds the book name from the series. With Serie "RECPAG" it yields
                ' "eFact_SRECPAG09", the same text as the BookNamePagos constant, which this local
                ' hides inside the method.
                Dim BookNamePagos As String = String.Format("eFact_S{0}09", NewSerieInfo.Serie)
                ' A book id of zero or below counts as missing and leads to saving the series,
                ' passing True as Save's second argument. An existing book instead gets
                ' CheckFields, so the series is not saved again on later runs.
                If New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetId(BookNamePagos) <= 0 Then
                    Dim oSerieBAL As New CLS_SerieBAL
                    oSerieBAL.Save(NewSerieInfo, True)
                Else
                    Dim oDao As New CLS_OperacionDAO
                    oDao.CheckFields(BookNamePagos)
                End If
            End If

            Return True
        Catch ex As Exception
            ' The message keeps only ex.Message behind the method-name prefix; it is printed and
            ' then rethrown as a new Exception.
            Dim msg As String = String.Format("CLS_ReceivedComprobanteBAL.VerifySerieRECPAG: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Same flow as VerifySerieRECPAG, but for issued invoices with Serie "PAG". That gives the
    ''' book name "eFact_SPAG09" and saves the series as Active = True. It has no Return statement
    ''' on the success path.
    ''' </summary>
    Public Function VerifySeriePAG() As Boolean
        Try
            Dim TipoComprobanteDao As New DataLayer.CLS_TipoComprobanteDAO()
            Dim TipoComprobanteBuscadoInfo As New CLS_TipoComprobanteInfo
            TipoComprobanteBuscadoInfo.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas

            Dim TipoComprobanteListado As List(Of CLS_TipoComprobanteInfo) = TipoComprobanteDao.FindBy(TipoComprobanteBuscadoInfo)

            If TipoComprobanteListado IsNot Nothing AndAlso TipoComprobanteListado.Count > 0 Then
                ' Position-based again: the issued-direction list needs at least six entries for
                ' Item(5); fewer makes it throw into the Catch below.
                TipoComprobanteBuscadoInfo = TipoComprobanteListado.Item(5) 'el sexto valor de la lista es "PAGO" Para las Facturas Emitidas.

                Dim NewSerieInfo As New CLS_SerieInfo

                NewSerieInfo.Rfc = ""
                NewSerieInfo.Serie = PAGSerie
                NewSerieInfo.ApprovalNumber = 1234
                NewSerieInfo.ApprovalYear = Now.Year
                NewSerieInfo.FirstFolio = 1
                NewSerieInfo.LastFolio = 100000
                NewSerieInfo.SerialKey = "ABCD"
                ' Unlike the RECPAG and Recibidas series, this one is saved as active.
                NewSerieInfo.Active = True
                NewSerieInfo.OperationType = TipoComprobanteBuscadoInfo.Id
                NewSerieInfo.TimbraFactura = "S"

                Dim NewFolioInfo As New CLS_FoliosInfo
                NewFolioInfo.ApprovalNumber = NewSerieInfo.ApprovalNumber
                NewFolioInfo.ApprovalYear = NewSerieInfo.ApprovalYear
                NewFolioInfo.FirstFolio = NewSerieInfo.FirstFolio
                NewFolioInfo.LastFolio = NewSerieInfo.LastFolio
                NewFolioInfo.SerialKey = "ABCD"

                NewSerieInfo.Folios.Add(NewFolioInfo)

                Dim BookNamePagos As String = String.Format("eFact_S{0}09", NewSerieInfo.Serie)
                If New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetId(BookNamePagos) <= 0 Then
                    Dim oSerieBAL As New CLS_SerieBAL
                    oSerieBAL.Save(NewSerieInfo, True)
                Else
                    Dim oDao As New CLS_OperacionDAO
                    oDao.CheckFields(BookNamePagos)
                End If
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ReceivedComprobanteBAL.VerifySeriePAG: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Verifica la existencia, y sin no existe crea, la serie por defecto para
    ''' los comprobantes recibidos.
    ''' También crea las plantillas de mensajes de correo para importación.
    ''' </summary>
    ''' <param name="CreateBook">Indica si se debe crear el libro para recibidas.</param>
    ''' <returns>True o False dependiendo del resultado.</returns>
    ''' <remarks></remarks>
    Public Function VerifyReceivedCFDRows(Optional CreateBook As Boolean = False) As Boolean
        ' Runs four setup steps in order: the default "Recibidas" series or a book check, the
        ' supplier and admin result templates, the CreateImportCFDXMLTable call, and the import
        ' summary report. Each step creates its record only when the lookup finds none, so
        ' repeated calls leave existing records as they are. Any exception is printed and rethrown
        ' with the method-name prefix.
        Try
            Dim TipoComprobanteDao As New DataLayer.CLS_TipoComprobanteDAO()
            Dim TipoComprobanteBuscadoInfo As New CLS_TipoComprobanteInfo
            TipoComprobanteBuscadoInfo.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas

            Dim TipoComprobanteListado As List(Of CLS_TipoComprobanteInfo) = TipoComprobanteDao.FindBy(TipoComprobanteBuscadoInfo)

            If TipoComprobanteListado IsNot Nothing AndAlso TipoComprobanteListado.Count > 0 Then
                ' Uses the first received-direction type; an empty list skips only the series
                ' step, and the template and report steps still run.
                TipoComprobanteBuscadoInfo = TipoComprobanteListado.Item(0) 'el primer valor de la lista es "INGRESO" Para las Facturas Recibidas.

                Dim NewSerieInfo As New CLS_SerieInfo

                NewSerieInfo.Rfc = ""
                NewSerieInfo.Serie = DefaultSerie
                NewSerieInfo.ApprovalNumber = 1234
                NewSerieInfo.ApprovalYear = Now.Year
                NewSerieInfo.FirstFolio = 1
                ' This default series has ten times the folio span of the payment series, 1 to
                ' 1000000, and it is also saved inactive.
                NewSerieInfo.LastFolio = 1000000
                NewSerieInfo.SerialKey = "ABCD"
                NewSerieInfo.Active = False 'Para que no la tome la validación de Timbrar
                NewSerieInfo.OperationType = TipoComprobanteBuscadoInfo.Id

                Dim NewFolioInfo As New CLS_FoliosInfo
                NewFolioInfo.ApprovalNumber = NewSerieInfo.ApprovalNumber
                NewFolioInfo.ApprovalYear = NewSerieInfo.ApprovalYear
                NewFolioInfo.FirstFolio = NewSerieInfo.FirstFolio
                NewFolioInfo.LastFolio = NewSerieInfo.LastFolio
                NewFolioInfo.SerialKey = "ABCD"

                NewSerieInfo.Folios.Add(NewFolioInfo)

                ' With DefaultSerie this yields "eFact_SRecibidas09". This local hides the class
                ' constant BookName ("eFact_ReceivedCFD") for the rest of the method, so the two
                ' names do not refer to the same book.
                Dim BookName As String = String.Format("eFact_S{0}09", NewSerieInfo.Serie)
                If New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetId(BookName) <= 0 Then
                    Dim oSerieBAL As New CLS_SerieBAL
                    ' Passes the caller's CreateBook flag through. The default False hands Save
                    ' False instead of the True used by the payment-series methods.
                    oSerieBAL.Save(NewSerieInfo, CreateBook)
                Else
                    Dim oDao As New CLS_OperacionDAO
                    oDao.CheckFields(BookName)
                End If
            End If

            'Plantillas de correo para los resultados de importación.
            Dim templateBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate()
            ' Looks up by the constant name. A Nothing result or an Id of zero or below both mean
            ' the template must be created.
            Dim templateInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo = templateBAL.GetEmailTemplate(ImportResultSupplierTemplate)

            If templateInfo Is Nothing OrElse templateInfo.Id <= 0 Then
                Dim supplierTemplate As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                ' Subject is set outside the With block, but the effect is the same because the
                ' object is only saved after the block ends.
                supplierTemplate.Subject = "Respuesta a la validación de documentos"
                With supplierTemplate
                    .Name = ImportResultSupplierTemplate
                    .EmailSender = "validador@proveedor.example"
                    .DisplayName = "Validador de Facturak"

                    Dim supplierBody As New Text.StringBuilder()
                    supplierBody.AppendLine("<table cellspacing=""0"" cellpadding=""0"" border=""0"" align=""center"" style=""border-right: 1px solid #0B3567; border-left: 1px solid #0B3567;"">")
                    supplierBody.AppendLine("<tr>")
                    supplierBody.AppendLine("<td>")
                    supplierBody.AppendLine("<p style=""font-family: Arial, Helvetica, sans-serif; font-size: small"">")
                    supplierBody.AppendLine("Estimado proveedor: <br><br>&nbsp;&nbsp;&nbsp;Sus CFDI´s han sido recibidas y se ha obtenido el siguiente resultado:<br><br>&nbsp;")
                    supplierBody.AppendLine("</p>")
                    supplierBody.AppendLine("</td>")
                    supplierBody.AppendLine("</tr>")
                    supplierBody.AppendLine("<tr>")
                    supplierBody.AppendLine("<td style=""font-family: Arial, Helvetica, sans-serif; font-size: small"">")
                    ' The body holds only the ResultTable placeholder where results go; the
                    ' template has no other variable part.
                    supplierBody.AppendLine(EmailVariables.ResultTable)
                    supplierBody.AppendLine("</td>")
                    supplierBody.AppendLine("</tr>")
                    supplierBody.AppendLine("</table>")
                    .Body = supplierBody.ToString()
                End With
                templateBAL.Save(supplierTemplate)
            End If

            templateInfo = templateBAL.GetEmailTemplate(ImportResultAdminTemplate)

            If templateInfo Is Nothing OrElse templateInfo.Id <= 0 Then
                Dim adminTemplate As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                With adminTemplate
                    ' The date is fixed into the subject when the template is first created, not
                    ' each time a message is sent, so later messages keep that first date.
                    .Subject = String.Format("Resumen de la importación {0}", Now.ToShortDateString())
                    .Name = ImportResultAdminTemplate
                    .EmailSender = "validador@proveedor.example"
                    .DisplayName = "Validador de Facturak"

                    Dim adminBody As New Text.StringBuilder()
                    adminBody.AppendLine("<table cellspacing=""0"" cellpadding=""0"" border=""0"" align=""center"" style=""border-right: 1px solid #0B3567; border-left: 1px solid #0B3567;"">")
                    adminBody.AppendLine("<tr>")
                    adminBody.AppendLine("<td>")
                    adminBody.AppendLine("<p style=""font-family: Arial, Helvetica, sans-serif; font-size: small"">")
                    adminBody.AppendLine("Estimado administrador: <br><br>&nbsp;&nbsp;&nbsp;Se completó el proceso de importación de sus CFDI´s y se ha obtenido el siguiente resultado:<br><br>&nbsp;")
                    adminBody.AppendLine("</p>")
                    adminBody.AppendLine("</td>")
                    adminBody.AppendLine("</tr>")
                    adminBody.AppendLine("<tr>")
                    adminBody.AppendLine("<td style=""font-family: Arial, Helvetica, sans-serif; font-size: small"">")
                    adminBody.AppendLine(EmailVariables.ResultTable)
                    adminBody.AppendLine("</td>")
                    adminBody.AppendLine("</tr>")
                    adminBody.AppendLine("</table>")
                    .Body = adminBody.ToString()
                End With
                templateBAL.Save(adminTemplate)
            End If

            ' Called between template setup and report registration; the report defined below
            ' queries DBIMPORTCFDXML.
            BusinessLayer.Interfaces.CLS_ImportCFDBAL.CreateImportCFDXMLTable()

            'Reporte con el resumen de las importaciones.
            Dim reportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL()
            Dim reportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = reportBAL.GetReport(ImportReport)

            ' Only an Id of exactly zero or a Nothing result triggers creation here, while the
            ' template checks above also treat negative ids as missing.
            If reportInfo Is Nothing OrElse reportInfo.Id = 0 Then
                reportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo()
                reportInfo.Name = ImportReport
                reportInfo.Description = "Reporte de las importaciones realizadas."
                reportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
                ' dateadd(dd, datediff(dd, 0, x), 0) cuts a datetime down to midnight, so BETWEEN
                ' compares whole days on both sides. For example, a row created at 15:30 on the
                ' final day still matches, because both it and @FINALDATE become that day's
                ' midnight.
                reportInfo.SQLStatement = "SELECT * FROM DBIMPORTCFDXML WHERE dateadd(dd, datediff(dd, 0, CREATIONDATE), 0) BETWEEN dateadd(dd, datediff(dd, 0, @INITIALDATE), 0) AND dateadd(dd, datediff(dd, 0, @FINALDATE), 0)"

                Dim questions As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)

                Dim initialDateQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo()
                ' FilterName values must match the @INITIALDATE and @FINALDATE parameters in
                ' SQLStatement. Together with the >= and <= operators, the two prompts form the
                ' inclusive range.
                initialDateQuestion.CompareOperator = ">="
                initialDateQuestion.FilterPrompt = "Fecha Inicial"
                initialDateQuestion.FilterName = "@INITIALDATE"
                initialDateQuestion.FieldType = "FECHA"
                questions.Add(initialDateQuestion)

                Dim finalDateQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo()
                finalDateQuestion.CompareOperator = "<="
                finalDateQuestion.FilterPrompt = "Fecha Final"
                finalDateQuestion.FilterName = "@FINALDATE"
                finalDateQuestion.FieldType = "FECHA"
                questions.Add(finalDateQuestion)

                reportBAL.Save(reportInfo, questions)
            End If

            Return True
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ReceivedComprobanteBAL.VerifyReceivedCFDRows: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Función para crear la vista para los comprobantes recibidos.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateRecividasDatosExtraView() As Boolean
        ' Builds or updates the view named DefaultViewName over the Recibidas book. The view
        ' copies the book template's fields, locks five identifying fields and leaves Propina
        ' editable. Failures are rethrown with the original exception attached as InnerException.
        Try
            Dim BookName As String = String.Format("eFact_S{0}09", DefaultSerie)
            Dim view As CoreFoundation.eBook.BusinessLayer.CLS_Template = New CoreFoundation.eBook.BusinessLayer.CLS_View()
            ' Needs the book "eFact_SRecibidas09" to exist, so run VerifyReceivedCFDRows first; a
            ' missing book makes book.TemplateId fail here and the error is rewrapped.
            Dim book As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(BookName)
            Dim TemplateAux As New CoreFoundation.eBook.BusinessLayer.CLS_Template(book.TemplateId)
            Dim TempView As New CoreFoundation.eBook.BusinessLayer.CLS_Template(DefaultViewName)

            view.Description = DefaultViewName
            view.Fields = TemplateAux.Fields
            view.BookId = book.Id
            view.ParentTemplate = book.TemplateId

            ' Reusing the existing view's Id makes Save update that view, so repeated runs keep a
            ' single view.
            If TempView IsNot Nothing And TempView.Id > 0 Then
                view.Id = TempView.Id
            End If

            ' Each field is looked up by name with "E". If any GetField returns Nothing, the
            ' property assignments below throw and the Catch rewraps the error.
            Dim RFC As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = view.Fields.GetField("RFC", "E")
            Dim RazonSocial As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = view.Fields.GetField("RazonSocial", "E")
            Dim FolioSerie As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = view.Fields.GetField("FolioSerie", "E")
            Dim FolioNumber As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = view.Fields.GetField("FolioNumber", "E")
            Dim UUID As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = view.Fields.GetField("UUID", "E")
            Dim Propina As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = view.Fields.GetField("Propina", "E")

            RFC.Read_Only = True
            RazonSocial.Read_Only = True
            FolioSerie.Read_Only = True
            FolioNumber.Read_Only = True
            UUID.Read_Only = True
            Propina.Read_Only = False
            ' Propina stays editable and starts at "0" in the view.
            Propina.DefaultValue = "0"

            Return view.Save()
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_ReceivedComprobanteBAL.CreateRecividasDatosExtraView: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Muestra el formato impreso CFD para el usuario.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetComprobantePDF(ByVal UUID As String, ByVal EmisorRFC As String, ByVal Serie As String, ByVal Folio As String) As Byte()
        ' Returns the PDF bytes for a received comprobante found by UUID, issuer RFC, series and
        ' folio. It returns Nothing when the DAO finds no such comprobante. It throws when
        ' TempPath is empty or no published rpt exists.
        Dim retObj As Byte() = Nothing
        If String.IsNullOrEmpty(TempPath) Then Throw New Exception("No ha especificado el directorio temporal a utilizar en esta función.")

        Dim ListCFD As CLS_ComprobanteInfo = ReceivedComprobanteDAL.GetComprobante(UUID, EmisorRFC, Serie, Folio)

        If ListCFD IsNot Nothing Then
            ' Both helper objects get this instance's ConnectionString, so the series, report data
            ' and rpt lookup all use the same database as ReceivedComprobanteDAL.
            Dim SerieObject As CLS_SerieInfo = New CLS_SerieBAL() With {.ConnectionString = ConnectionString}.GetSerie(ListCFD.SerieId)
            Dim comprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = ConnectionString}
            Dim dsReport As DataSet = comprobanteBAL.GetReportDataSource(ListCFD, SerieObject)

            If Not IO.Directory.Exists(TempPath) Then IO.Directory.CreateDirectory(TempPath)

            ' An empty or Nothing file name means no published report layout, which leads to the
            ' exception below instead of a Nothing result.
            Dim rptFileName As String = comprobanteBAL.LookForRPTPublished(ListCFD)

            If Not String.IsNullOrEmpty(rptFileName) Then
                ' The rpt is read from gSystemConfig.TempDirectory. TempPath is used only for the
                ' exported PDF.
                rptFileName = IO.Path.Combine(gSystemConfig.TempDirectory, rptFileName)
                Dim crReport As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
                ' The Finally closes and disposes the report document even if loading, data
                ' binding or export fails.
                Try
                crReport.Load(rptFileName)
                crReport.SetDataSource(dsReport)
                ' Called after SetDataSource, once the report has its data, to set the QR
                ' parameters for this comprobante.
                comprobanteBAL.LoadQRCodeParameters(crReport, ListCFD)

                Dim crOptions As New CrystalDecisions.Shared.DiskFileDestinationOptions() 'DiskFileDestinationOptions
                ' The name is "PDF" plus a 14-digit timestamp down to the second, so two exports
                ' in the same second share one file name.
                Dim filename As String = IO.Path.Combine(TempPath, String.Format("PDF{0}.pdf", Format(Now, "yyyyMMddHHmmss")))
                crOptions.DiskFileName = filename
                crReport.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                crReport.ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions()
                crReport.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                crReport.ExportOptions.DestinationOptions = crOptions
                crReport.Export()
                crOptions = Nothing
                ' The PDF travels through disk: Export writes the file, its bytes are read into
                ' retObj, and the file is deleted.
                retObj = PROCNASA.BusinessLayer.CLS_FileAccess.GetFileAsByteArray(filename)
                IO.File.Delete(filename)
                Finally
                    crReport.Close()
                    crReport.Dispose()
                End Try
            Else
                ' Only reached when a comprobante was found but no rpt is published.
                Throw New Exception("No encontré un rpt publicado para las facturas recibidas.")
            End If
        End If

        Return retObj
    End Function

    ''' <summary>
    ''' Muestra el formato impreso CFD para el usuario.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetComprobantePDF(ByVal ComprobanteId As Integer) As Byte()
        ' Same export path as the overload above, except that the comprobante is found by its
        ' numeric id.
        Dim retObj As Byte() = Nothing
        If String.IsNullOrEmpty(TempPath) Then Throw New Exception("No ha especificado el directorio temporal a utilizar en esta función.")

        ' A Nothing result skips all export work, and the method returns Nothing.
        Dim ListCFD As CLS_ComprobanteInfo = ReceivedComprobanteDAL.GetComprobante(ComprobanteId)

        If ListCFD IsNot Nothing Then
            Dim SerieObject As CLS_SerieInfo = New CLS_SerieBAL() With {.ConnectionString = ConnectionString}.GetSerie(ListCFD.SerieId)
            Dim comprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = ConnectionString}
            Dim dsReport As DataSet = comprobanteBAL.GetReportDataSource(ListCFD, SerieObject)

            If Not IO.Directory.Exists(TempPath) Then IO.Directory.CreateDirectory(TempPath)

            Dim rptFileName As String = comprobanteBAL.LookForRPTPublished(ListCFD)

            If Not String.IsNullOrEmpty(rptFileName) Then
                rptFileName = IO.Path.Combine(gSystemConfig.TempDirectory, rptFileName)
                Dim crReport As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
                Try
                crReport.Load(rptFileName)
                crReport.SetDataSource(dsReport)
                comprobanteBAL.LoadQRCodeParameters(crReport, ListCFD)

                Dim crOptions As New CrystalDecisions.Shared.DiskFileDestinationOptions() 'DiskFileDestinationOptions
                Dim filename As String = IO.Path.Combine(TempPath, String.Format("PDF{0}.pdf", Format(Now, "yyyyMMddHHmmss")))
                crOptions.DiskFileName = filename
                crReport.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                crReport.ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions()
                crReport.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                crReport.ExportOptions.DestinationOptions = crOptions
                crReport.Export()
                crOptions = Nothing
                retObj = PROCNASA.BusinessLayer.CLS_FileAccess.GetFileAsByteArray(filename)
                IO.File.Delete(filename)
                Finally
                    crReport.Close()
                    crReport.Dispose()
                End Try
            Else
                Throw New Exception("No encontré un rpt publicado para las facturas recibidas.")
            End If
        End If

        Return retObj
    End Function

    ''' <summary>
    ''' Guarda la información importada de un archivo CBB recibido por WEB.
    ''' </summary>
    ''' <param name="ComprobanteInfo"></param>
    ''' <returns>Regresa un valor positivo co ComprobanteId si salió bien, una excepción en otro caso.</returns>
    ''' <remarks>Este proceso NO verifica el comprobante el SAT.</remarks>
    Public Function SaveComprobanteCBB(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        ' Stores a CBB comprobante unless one matching it already exists. A duplicate returns
        ' -100. Otherwise it returns whatever id InsertCBB gives, and the SAT report attachment is
        ' uploaded only when that id is positive and SatReport is not blank.
        Try
            Dim ComprobanteId As Integer
            ' This DAO is created here and does not receive the instance's ConnectionString.
            Dim receivedCFDDAL As New DataLayer.CLS_ReceivedComprobanteDAO

            Dim oImportCFDInfo As New CLS_OperacionInfo
            ' Writing Version changes the caller's object and happens before the duplicate check,
            ' so ExisteComprobanteCBB receives an object already marked "CBB".
            ComprobanteInfo.Version = "CBB"
            If Not ExisteComprobanteCBB(ComprobanteInfo) Then
                ComprobanteId = receivedCFDDAL.InsertCBB(ComprobanteInfo)
                ' A zero or negative id from InsertCBB skips the upload and is returned as is.
                If ComprobanteId > 0 Then
                    Dim book As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                    Dim fileFieldAttachmentInfo As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
                    ' A Nothing SatReport makes Trim throw, and the Catch rewraps it; an empty or
                    ' whitespace-only value just skips the upload.
                    If Not String.IsNullOrEmpty(ComprobanteInfo.SatReport.Trim()) Then
                        ' Attaches to the book named by the class constant BookName,
                        ' "eFact_ReceivedCFD", under the SATReport field, with the current user's
                        ' initials.
                        fileFieldAttachmentInfo.UploadFile(book.GetId(BookName), "E", ComprobanteId, "SATReport", PROCNASA.GLOBAL.gUsuario.Iniciales, ComprobanteInfo.SatReport)
                    End If
                End If
                Return ComprobanteId
            Else
                'Ya existe el comprobante que queremos importar.
                Return -100
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_ImportCFDBAL.InportComprobanteCBB: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' True when the DAO returns any comprobante for the given info, whatever its contents.
    ''' </summary>
    Private Function ExisteComprobanteCBB(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        Try
            Dim receivedCFDDAL As New DataLayer.CLS_ReceivedComprobanteDAO
            Dim Comprobante As CLS_ComprobanteInfo = receivedCFDDAL.GetComprobanteCBB(ComprobanteInfo)
            If Comprobante IsNot Nothing Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Función para Verificar el Ciclo de firmas Base de las Facturas Recibidas.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function VerificaCicloDeFirmas() As Boolean

        ' Builds the full signature setup for the received-invoice book. It creates a cycle, three
        ' signer groups and two signer users, then three report-backed subsets, each with three
        ' buttons. When the book id is zero or below, it does nothing and still returns True.
        Dim BookId As Integer = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetId(BookName)

        If BookId > 0 Then

            '1. Crear el ciclo de firmas para las facturas RECIBIDAS..
            Dim CicloDeFirmasBal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_CicloDeFirmasBAL
            Dim CicloDeFirmasInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo

            ' Each entity is fetched by its fixed key, created if missing, and then overwritten
            ' and saved, so reruns update the same record instead of adding copies.
            CicloDeFirmasInfo = CicloDeFirmasBal.GetEntityObject(ClaveCicloDeFirmas)

            If CicloDeFirmasInfo Is Nothing Then CicloDeFirmasInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo

            CicloDeFirmasInfo.BookId = BookId
            CicloDeFirmasInfo.Clave = ClaveCicloDeFirmas
            CicloDeFirmasInfo.Descripcion = "Ciclo de firmas base para las facturas recibidas."
            CicloDeFirmasInfo.Nombre = "Facturas Recibidas"
            CicloDeFirmasInfo.TipodeCiclo = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.eTipoDeCiclo.Ascendente

            ' The saved cycle id links everything created after it: the groups, the subsets and
            ' the reports.
            Dim CicloFirmasId As Integer = CicloDeFirmasBal.Save(CicloDeFirmasInfo)

            '2. Creando el GRUPO DE FIRMANTES BAJO.
            Dim GruposFirmantesBal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_GruposFirmantesBAL
            Dim GruposFirmantesInfoBajo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_GruposFirmantesInfo

            GruposFirmantesInfoBajo = GruposFirmantesBal.GetEntityObject(ClaveGrupoFirmante1)

            If GruposFirmantesInfoBajo Is Nothing Then GruposFirmantesInfoBajo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_GruposFirmantesInfo

            GruposFirmantesInfoBajo.CicloId = CicloFirmasId
            GruposFirmantesInfoBajo.Clave = ClaveGrupoFirmante1
            GruposFirmantesInfoBajo.Descripcion = "Grupo Bajo"
            GruposFirmantesInfoBajo.Nombre = "Grupo Bajo"
            ' OrdenJerarquico runs 1, 2, 3 from Bajo to Alto.
            GruposFirmantesInfoBajo.OrdenJerarquico = 1

            Dim GrupoFirmantesId1 As Integer = GruposFirmantesBal.Save(GruposFirmantesInfoBajo)

            '3. Creando el GRUPO DE FIRMANTES MEDIO.
            Dim GruposFirmantesInfoMedio As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_GruposFirmantesInfo

            GruposFirmantesInfoMedio = GruposFirmantesBal.GetEntityObject(ClaveGrupoFirmante2)

            If GruposFirmantesInfoMedio Is Nothing Then GruposFirmantesInfoMedio = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_GruposFirmantesInfo

            GruposFirmantesInfoMedio.CicloId = CicloFirmasId
            GruposFirmantesInfoMedio.Clave = ClaveGrupoFirmante2
            GruposFirmantesInfoMedio.Descripcion = "Grupo Medio"
            GruposFirmantesInfoMedio.Nombre = "Grupo Medio"
            GruposFirmantesInfoMedio.OrdenJerarquico = 2

            Dim GrupoFirmantesId2 As Integer = GruposFirmantesBal.Save(GruposFirmantesInfoMedio)

            '4. Creando el GRUPO DE FIRMANTES ALTO.
            Dim GruposFirmantesInfoAlto As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_GruposFirmantesInfo

            GruposFirmantesInfoAlto = GruposFirmantesBal.GetEntityObject(ClaveGrupoFirmante3)

            If GruposFirmantesInfoAlto Is Nothing Then GruposFirmantesInfoAlto = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_GruposFirmantesInfo

            GruposFirmantesInfoAlto.CicloId = CicloFirmasId
            GruposFirmantesInfoAlto.Clave = ClaveGrupoFirmante3
            GruposFirmantesInfoAlto.Descripcion = "Grupo Alto"
            GruposFirmantesInfoAlto.Nombre = "Grupo Alto"
            GruposFirmantesInfoAlto.OrdenJerarquico = 3

            ' The Alto group's id is not kept, so neither signer user below is assigned to it.
            GruposFirmantesBal.Save(GruposFirmantesInfoAlto)


            '5. Creando los usuarios firmantes.

            Dim UsuariosFirmantesBal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_UsuariosFirmantesBAL
            Dim UsuariosFirmantesInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_UsuariosFirmantesInfo

            'Usuario Firmante #1
            UsuariosFirmantesInfo = UsuariosFirmantesBal.GetEntityObject(ClaveUsuarioFirmante1)

            If UsuariosFirmantesInfo Is Nothing Then UsuariosFirmantesInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_UsuariosFirmantesInfo

            ' Signer 1 (key "2") joins the Bajo group. Signer 2 (key "1") joins the Medio group.
            ' Each key is used both to look up the user and as its IdUsuario.
            UsuariosFirmantesInfo.IdGrupo = GrupoFirmantesId1
            UsuariosFirmantesInfo.IdUsuario = ClaveUsuarioFirmante1
            UsuariosFirmantesInfo.Iniciales = "DEMO"
            UsuariosFirmantesInfo.Nombre = "DEMO"

            UsuariosFirmantesBal.Save(UsuariosFirmantesInfo)

            'Usuario Firmante #2
            UsuariosFirmantesInfo = UsuariosFirmantesBal.GetEntityObject(ClaveUsuarioFirmante2)

            If UsuariosFirmantesInfo Is Nothing Then UsuariosFirmantesInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_UsuariosFirmantesInfo

            UsuariosFirmantesInfo.IdGrupo = GrupoFirmantesId2
            UsuariosFirmantesInfo.IdUsuario = ClaveUsuarioFirmante2
            UsuariosFirmantesInfo.Iniciales = "LORVAVEX"
            UsuariosFirmantesInfo.Nombre = "LORVAVEX"

            UsuariosFirmantesBal.Save(UsuariosFirmantesInfo)

            '4. Registrar los SubConjuntos.
            Dim subsetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
            Dim SubConjuntoConfig_FirmarFacturasRecibidasGenerales As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
            SubConjuntoConfig_FirmarFacturasRecibidasGenerales = subsetBAL.GetSubSetConfiguration(ClaveSubConjuntoFirmasFacturasRecibidasGenerales)
            If SubConjuntoConfig_FirmarFacturasRecibidasGenerales Is Nothing Then SubConjuntoConfig_FirmarFacturasRecibidasGenerales = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

            Dim bal As New CLS_BasicReportsBAL
            ' The subset's source report is built from the cycle id before the subset is saved,
            ' and it becomes SourceId.
            Dim ReporteIdFirmasFacturasRecibidasGenerales As Integer = bal.ReporteBaseFirmasDeFacturasRecibidasGenerales(CicloFirmasId)

            SubConjuntoConfig_FirmarFacturasRecibidasGenerales.AllowDelete = False
            SubConjuntoConfig_FirmarFacturasRecibidasGenerales.AllowEdit = False
            SubConjuntoConfig_FirmarFacturasRecibidasGenerales.AllowEditOnGrid = False
            SubConjuntoConfig_FirmarFacturasRecibidasGenerales.AllowNew = False
            SubConjuntoConfig_FirmarFacturasRecibidasGenerales.IdCicloDeFirmas = CicloFirmasId
            SubConjuntoConfig_FirmarFacturasRecibidasGenerales.Code = ClaveSubConjuntoFirmasFacturasRecibidasGenerales
            SubConjuntoConfig_FirmarFacturasRecibidasGenerales.DisplayEmailButton = True
            SubConjuntoConfig_FirmarFacturasRecibidasGenerales.DisplayExcelButton = True
            SubConjuntoConfig_FirmarFacturasRecibidasGenerales.DisplayPreviewButton = True
            SubConjuntoConfig_FirmarFacturasRecibidasGenerales.ReadOnly = True
            SubConjuntoConfig_FirmarFacturasRecibidasGenerales.SourceId = ReporteIdFirmasFacturasRecibidasGenerales
            SubConjuntoConfig_FirmarFacturasRecibidasGenerales.SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
            SubConjuntoConfig_FirmarFacturasRecibidasGenerales.Title = "Firmas Generales de las facturas"


            ' The returned subset id is the IdConfiguracion that binds the three buttons below to
            ' this subset.
            Dim InternalBooksId = subsetBAL.Save(SubConjuntoConfig_FirmarFacturasRecibidasGenerales)

            '--Creando el botón para visulizar el XML de la Factura Recibida.
            Dim btnBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
            Dim btnInfo As New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo With _
                                        {.ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.SubSets.ToString, _
                                         .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.InternalBooksSubSets.ToString, _
                                         .IdConfiguracion = InternalBooksId, _
                                         .Description = "Ver XML"}

            ' A button counts as existing when FindBy matches program, section, subset id and
            ' description. Only a missing button is created, and only then is its icon uploaded.
            Dim oButtons As List(Of CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo) = btnBAL.FindBy(btnInfo)
            If oButtons Is Nothing OrElse oButtons.Count <= 0 Then
                btnInfo.ExeFullPath = "eFacturas.exe"
                btnInfo.ExeParameters = "&USR &PASS VFR &FOLIONUMBER"
                btnInfo.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.LoadFilePath
                btnInfo.Prompt = "Ver XML"
                Dim btnId As Integer = btnBAL.Save(btnInfo)

                ' The icon upload has its own Try with an empty Catch, so a failure writing or
                ' uploading the image leaves the saved button without an icon and setup continues.
                Try
                    Dim fPath = IO.Path.Combine(Environment.CurrentDirectory, "eFacturasTMP")
                    If Not IO.Directory.Exists(fPath) Then
                        IO.Directory.CreateDirectory(fPath)
                    End If

                    ' The icon is written as a PNG to eFacturasTMP under the current directory,
                    ' uploaded, and then deleted.
                    Dim fullPath As String = IO.Path.Combine(fPath, String.Format("DocVer{0}.png", Date.Now.ToString("yyyyMMddHHmmss")))
                    PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(fullPath, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.ExportXML, System.Drawing.Imaging.ImageFormat.Png))

                    btnBAL.UploadIconImageFile(btnId, fullPath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                    IO.File.Delete(fullPath)

                Catch ex As Exception
                End Try

            End If

            btnInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo With _
                                        {.ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.SubSets.ToString, _
                                         .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.InternalBooksSubSets.ToString, _
                                         .IdConfiguracion = InternalBooksId, _
                                         .Description = "Visualizar XML"}

            oButtons = btnBAL.FindBy(btnInfo)
            If oButtons Is Nothing OrElse oButtons.Count <= 0 Then
                btnInfo.ExeFullPath = "eFacturas.exe"
                btnInfo.ExeParameters = "&USR &PASS MFR &FOLIONUMBER"
                btnInfo.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.LoadFilePath
                btnInfo.Prompt = "Visualizar XML"
                Dim btnId As Integer = btnBAL.Save(btnInfo)

                Try
                    Dim fPath = IO.Path.Combine(Environment.CurrentDirectory, "eFacturasTMP")
                    If Not IO.Directory.Exists(fPath) Then
                        IO.Directory.CreateDirectory(fPath)
                    End If

                    Dim fullPath As String = IO.Path.Combine(fPath, String.Format("DocViz{0}.png", Date.Now.ToString("yyyyMMddHHmmss")))
                    PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(fullPath, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Bitacora, System.Drawing.Imaging.ImageFormat.Png))

                    btnBAL.UploadIconImageFile(btnId, fullPath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                    IO.File.Delete(fullPath)

                Catch ex As Exception

                End Try

            End If

            btnInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo With _
                                        {.ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.SubSets.ToString, _
                                         .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.InternalBooksSubSets.ToString, _
                                         .IdConfiguracion = InternalBooksId, _
                                         .Description = "Exportar PDF"}

            oButtons = btnBAL.FindBy(btnInfo)
            If oButtons Is Nothing OrElse oButtons.Count <= 0 Then
                btnInfo.ExeFullPath = "eFacturas.exe"
                btnInfo.ExeParameters = "&USR &PASS EXPORTPDF &NUM_DOC"
                btnInfo.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.LoadFilePath
                btnInfo.Prompt = "Exportar PDF"
                Dim btnId As Integer = btnBAL.Save(btnInfo)

                Try
                    Dim fPath = IO.Path.Combine(Environment.CurrentDirectory, "eFacturasTMP")
                    If Not IO.Directory.Exists(fPath) Then
                        IO.Directory.CreateDirectory(fPath)
                    End If

                    Dim fullPath As String = IO.Path.Combine(fPath, String.Format("DocViz{0}.png", Date.Now.ToString("yyyyMMddHHmmss")))
                    PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(fullPath, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.PDF, System.Drawing.Imaging.ImageFormat.Png))

                    btnBAL.UploadIconImageFile(btnId, fullPath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                    IO.File.Delete(fullPath)

                Catch ex As Exception

                End Try

            End If

            '--fin de creación del botón

            '4. Registrar los SubConjuntos.
            Dim SubConjuntoConfig_FirmarFacturasRecibidas As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

            ' Second subset, for signed invoices, configured the same way as the general one but
            ' with its own code, report and title.
            SubConjuntoConfig_FirmarFacturasRecibidas = subsetBAL.GetSubSetConfiguration(ClaveSubConjuntoFirmasFacturasRecibidasFirmadas)
            If SubConjuntoConfig_FirmarFacturasRecibidas Is Nothing Then SubConjuntoConfig_FirmarFacturasRecibidas = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

            Dim ReporteIdFirmasFacturasRecibidas As Integer = bal.ReporteBaseFirmasDeFacturasRecibidasFirmadas(CicloFirmasId)

            SubConjuntoConfig_FirmarFacturasRecibidas.AllowDelete = False
            SubConjuntoConfig_FirmarFacturasRecibidas.AllowEdit = False
            SubConjuntoConfig_FirmarFacturasRecibidas.AllowEditOnGrid = False
            SubConjuntoConfig_FirmarFacturasRecibidas.AllowNew = False
            SubConjuntoConfig_FirmarFacturasRecibidas.IdCicloDeFirmas = CicloFirmasId
            SubConjuntoConfig_FirmarFacturasRecibidas.Code = ClaveSubConjuntoFirmasFacturasRecibidasFirmadas
            SubConjuntoConfig_FirmarFacturasRecibidas.DisplayEmailButton = True
            SubConjuntoConfig_FirmarFacturasRecibidas.DisplayExcelButton = True
            SubConjuntoConfig_FirmarFacturasRecibidas.DisplayPreviewButton = True
            SubConjuntoConfig_FirmarFacturasRecibidas.ReadOnly = True
            SubConjuntoConfig_FirmarFacturasRecibidas.SourceId = ReporteIdFirmasFacturasRecibidas
            SubConjuntoConfig_FirmarFacturasRecibidas.SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
            SubConjuntoConfig_FirmarFacturasRecibidas.Title = "Firmas realizadas de las facturas"


            ' Its id binds the next three buttons, which copy the first subset's button set.
            Dim InternalBooksId2 = subsetBAL.Save(SubConjuntoConfig_FirmarFacturasRecibidas)

            '--Creando el botón para visulizar el XML de la Factura Recibida.
            btnInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo With _
                                        {.ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.SubSets.ToString, _
                                         .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.InternalBooksSubSets.ToString, _
                                         .IdConfiguracion = InternalBooksId2, _
                                         .Description = "Ver XML"}

            oButtons = btnBAL.FindBy(btnInfo)
            If oButtons Is Nothing OrElse oButtons.Count <= 0 Then
                btnInfo.ExeFullPath = "eFacturas.exe"
                btnInfo.ExeParameters = "&USR &PASS VFR &FOLIONUMBER"
                btnInfo.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.LoadFilePath
                btnInfo.Prompt = "Ver XML"
                Dim btnId As Integer = btnBAL.Save(btnInfo)

                Try
                    Dim fPath = IO.Path.Combine(Environment.CurrentDirectory, "eFacturasTMP")
                    If Not IO.Directory.Exists(fPath) Then
                        IO.Directory.CreateDirectory(fPath)
                    End If

                    Dim fullPath As String = IO.Path.Combine(fPath, String.Format("DocVer{0}.png", Date.Now.ToString("yyyyMMddHHmmss")))
                    PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(fullPath, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.ExportXML, System.Drawing.Imaging.ImageFormat.Png))

                    btnBAL.UploadIconImageFile(btnId, fullPath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                    IO.File.Delete(fullPath)

                Catch ex As Exception
                End Try

            End If

            btnInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo With _
                                        {.ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.SubSets.ToString, _
                                         .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.InternalBooksSubSets.ToString, _
                                         .IdConfiguracion = InternalBooksId2, _
                                         .Description = "Visualizar XML"}

            oButtons = btnBAL.FindBy(btnInfo)
            If oButtons Is Nothing OrElse oButtons.Count <= 0 Then
                btnInfo.ExeFullPath = "eFacturas.exe"
                btnInfo.ExeParameters = "&USR &PASS MFR &FOLIONUMBER"
                btnInfo.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.LoadFilePath
                btnInfo.Prompt = "Visualizar XML"
                Dim btnId As Integer = btnBAL.Save(btnInfo)

                Try
                    Dim fPath = IO.Path.Combine(Environment.CurrentDirectory, "eFacturasTMP")
                    If Not IO.Directory.Exists(fPath) Then
                        IO.Directory.CreateDirectory(fPath)
                    End If

                    Dim fullPath As String = IO.Path.Combine(fPath, String.Format("DocViz{0}.png", Date.Now.ToString("yyyyMMddHHmmss")))
                    PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(fullPath, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Bitacora, System.Drawing.Imaging.ImageFormat.Png))

                    btnBAL.UploadIconImageFile(btnId, fullPath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                    IO.File.Delete(fullPath)

                Catch ex As Exception

                End Try

            End If

            btnInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo With _
                                        {.ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.SubSets.ToString, _
                                         .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.InternalBooksSubSets.ToString, _
                                         .IdConfiguracion = InternalBooksId2, _
                                         .Description = "Exportar PDF"}

            oButtons = btnBAL.FindBy(btnInfo)
            If oButtons Is Nothing OrElse oButtons.Count <= 0 Then
                btnInfo.ExeFullPath = "eFacturas.exe"
                btnInfo.ExeParameters = "&USR &PASS EXPORTPDF &NUM_DOC"
                btnInfo.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.LoadFilePath
                btnInfo.Prompt = "Exportar PDF"
                Dim btnId As Integer = btnBAL.Save(btnInfo)

                Try
                    Dim fPath = IO.Path.Combine(Environment.CurrentDirectory, "eFacturasTMP")
                    If Not IO.Directory.Exists(fPath) Then
                        IO.Directory.CreateDirectory(fPath)
                    End If

                    Dim fullPath As String = IO.Path.Combine(fPath, String.Format("DocViz{0}.png", Date.Now.ToString("yyyyMMddHHmmss")))
                    PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(fullPath, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.PDF, System.Drawing.Imaging.ImageFormat.Png))

                    btnBAL.UploadIconImageFile(btnId, fullPath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                    IO.File.Delete(fullPath)

                Catch ex As Exception

                End Try

            End If

            '--fin de creación del botón

            '6. Registrando el SubConjunto para las Facturas Recibidas por Realizar.
            Dim SubConjuntoConfig_FirmarFacturasRecibidasPorRealizar As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

            ' Third subset, for signatures still pending, with the same read-only settings as the
            ' other two.
            SubConjuntoConfig_FirmarFacturasRecibidasPorRealizar = subsetBAL.GetSubSetConfiguration(ClaveSubConjuntoFirmasFacturasRecibidasPorFirmar)
            If SubConjuntoConfig_FirmarFacturasRecibidasPorRealizar Is Nothing Then SubConjuntoConfig_FirmarFacturasRecibidasPorRealizar = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

            Dim ReporteIdFirmasFacturasRecibidasPorRealizar As Integer = bal.ReporteBaseFirmasDeFacturasRecibidasPorRealizar(CicloFirmasId)

            SubConjuntoConfig_FirmarFacturasRecibidasPorRealizar.AllowDelete = False
            SubConjuntoConfig_FirmarFacturasRecibidasPorRealizar.AllowEdit = False
            SubConjuntoConfig_FirmarFacturasRecibidasPorRealizar.AllowEditOnGrid = False
            SubConjuntoConfig_FirmarFacturasRecibidasPorRealizar.AllowNew = False
            SubConjuntoConfig_FirmarFacturasRecibidasPorRealizar.IdCicloDeFirmas = CicloFirmasId
            SubConjuntoConfig_FirmarFacturasRecibidasPorRealizar.Code = ClaveSubConjuntoFirmasFacturasRecibidasPorFirmar
            SubConjuntoConfig_FirmarFacturasRecibidasPorRealizar.DisplayEmailButton = True
            SubConjuntoConfig_FirmarFacturasRecibidasPorRealizar.DisplayExcelButton = True
            SubConjuntoConfig_FirmarFacturasRecibidasPorRealizar.DisplayPreviewButton = True
            SubConjuntoConfig_FirmarFacturasRecibidasPorRealizar.ReadOnly = True
            SubConjuntoConfig_FirmarFacturasRecibidasPorRealizar.SourceId = ReporteIdFirmasFacturasRecibidasPorRealizar
            SubConjuntoConfig_FirmarFacturasRecibidasPorRealizar.SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
            SubConjuntoConfig_FirmarFacturasRecibidasPorRealizar.Title = "Firmas por realizar de las facturas"


            ' Its id binds the last button set; all three subsets end up with the same three
            ' buttons.
            Dim InternalBooksId3 = subsetBAL.Save(SubConjuntoConfig_FirmarFacturasRecibidasPorRealizar)

            '--Creando el botón para visulizar el XML de la Factura Recibida.
            btnInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo With _
                                        {.ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.SubSets.ToString, _
                                         .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.InternalBooksSubSets.ToString, _
                                         .IdConfiguracion = InternalBooksId3, _
                                         .Description = "Ver XML"}

            oButtons = btnBAL.FindBy(btnInfo)
            If oButtons Is Nothing OrElse oButtons.Count <= 0 Then
                btnInfo.ExeFullPath = "eFacturas.exe"
                btnInfo.ExeParameters = "&USR &PASS VFR &FOLIONUMBER"
                btnInfo.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.LoadFilePath
                btnInfo.Prompt = "Ver XML"
                Dim btnId As Integer = btnBAL.Save(btnInfo)

                Try
                    Dim fPath = IO.Path.Combine(Environment.CurrentDirectory, "eFacturasTMP")
                    If Not IO.Directory.Exists(fPath) Then
                        IO.Directory.CreateDirectory(fPath)
                    End If

                    Dim fullPath As String = IO.Path.Combine(fPath, String.Format("DocVer{0}.png", Date.Now.ToString("yyyyMMddHHmmss")))
                    PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(fullPath, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.ExportXML, System.Drawing.Imaging.ImageFormat.Png))

                    btnBAL.UploadIconImageFile(btnId, fullPath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                    IO.File.Delete(fullPath)

                Catch ex As Exception
                End Try

            End If

            btnInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo With _
                                        {.ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.SubSets.ToString, _
                                         .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.InternalBooksSubSets.ToString, _
                                         .IdConfiguracion = InternalBooksId3, _
                                         .Description = "Visualizar XML"}

            oButtons = btnBAL.FindBy(btnInfo)
            If oButtons Is Nothing OrElse oButtons.Count <= 0 Then
                btnInfo.ExeFullPath = "eFacturas.exe"
                btnInfo.ExeParameters = "&USR &PASS MFR &FOLIONUMBER"
                btnInfo.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.LoadFilePath
                btnInfo.Prompt = "Visualizar XML"
                Dim btnId As Integer = btnBAL.Save(btnInfo)

                Try
                    Dim fPath = IO.Path.Combine(Environment.CurrentDirectory, "eFacturasTMP")
                    If Not IO.Directory.Exists(fPath) Then
                        IO.Directory.CreateDirectory(fPath)
                    End If

                    Dim fullPath As String = IO.Path.Combine(fPath, String.Format("DocViz{0}.png", Date.Now.ToString("yyyyMMddHHmmss")))
                    PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(fullPath, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Bitacora, System.Drawing.Imaging.ImageFormat.Png))

                    btnBAL.UploadIconImageFile(btnId, fullPath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                    IO.File.Delete(fullPath)

                Catch ex As Exception

                End Try

            End If

            btnInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo With _
                                        {.ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.SubSets.ToString, _
                                         .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.InternalBooksSubSets.ToString, _
                                         .IdConfiguracion = InternalBooksId3, _
                                         .Description = "Exportar PDF"}

            oButtons = btnBAL.FindBy(btnInfo)
            If oButtons Is Nothing OrElse oButtons.Count <= 0 Then
                btnInfo.ExeFullPath = "eFacturas.exe"
                btnInfo.ExeParameters = "&USR &PASS EXPORTPDF &NUM_DOC"
                btnInfo.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.LoadFilePath
                btnInfo.Prompt = "Exportar PDF"
                Dim btnId As Integer = btnBAL.Save(btnInfo)

                Try
                    Dim fPath = IO.Path.Combine(Environment.CurrentDirectory, "eFacturasTMP")
                    If Not IO.Directory.Exists(fPath) Then
                        IO.Directory.CreateDirectory(fPath)
                    End If

                    Dim fullPath As String = IO.Path.Combine(fPath, String.Format("DocViz{0}.png", Date.Now.ToString("yyyyMMddHHmmss")))
                    PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(fullPath, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.PDF, System.Drawing.Imaging.ImageFormat.Png))

                    btnBAL.UploadIconImageFile(btnId, fullPath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                    IO.File.Delete(fullPath)

                Catch ex As Exception

                End Try

            End If

            '--fin de creación del botón

        End If

        ' Returned whether or not the book existed; exceptions from the saves are not caught and
        ' reach the caller.
        Return True
    End Function

    ''' <summary>
    ''' Realiza la actualización de la referencia de doc sap.
    ''' </summary>
    ''' <returns>Booleano</returns>
    ''' <remarks></remarks>
    Public Function UpdateReferencia(ByVal uuid As String, ByVal docsap As String, ByVal referencia As String) As Boolean
        ' Uses a new DAO that does not receive this instance's ConnectionString.
        Dim receivedCFDDAL As New DataLayer.CLS_ReceivedComprobanteDAO
        Return receivedCFDDAL.UpdateReferencia(uuid, docsap, referencia)
    End Function

    ''' <summary>
    ''' Adds a fixed list of columns to the header table of the BookName book. Each column is added
    ''' only when it is missing. Eight are nvarchar(250), and Mensaje and Observaciones are
    ''' nvarchar(max). Any exception is swallowed, and the method then returns False.
    ''' </summary>
    Public Function Addcolumns() As Boolean
        Try
            Dim sBuilder As New Text.StringBuilder()
            ' The table name comes from this instance's ConnectionString, and the same connection
            ' string runs the script.
            Dim TableName As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)

            ' COL_LENGTH returns NULL when the column is absent, so each ALTER runs only for a
            ' missing column and the script can run again without error.
            sBuilder.AppendLine("IF COL_LENGTH('" + TableName + "','DocSAP') IS NULL BEGIN")
            sBuilder.AppendLine("ALTER TABLE " + TableName + " ADD DocSAP nvarchar(250)")
            sBuilder.AppendLine("END")
            sBuilder.AppendLine("IF COL_LENGTH('" + TableName + "','MonSap') IS NULL BEGIN")
            sBuilder.AppendLine("ALTER TABLE " + TableName + " ADD MonSap nvarchar(250)")
            sBuilder.AppendLine("END")
            sBuilder.AppendLine("IF COL_LENGTH('" + TableName + "','ImporteSap') IS NULL BEGIN")
            sBuilder.AppendLine("ALTER TABLE " + TableName + " ADD ImporteSap nvarchar(250)")
            sBuilder.AppendLine("END")
            sBuilder.AppendLine("IF COL_LENGTH('" + TableName + "','FhaInicialXML') IS NULL BEGIN")
            sBuilder.AppendLine("ALTER TABLE " + TableName + " ADD FhaInicialXML nvarchar(250)")
            sBuilder.AppendLine("END")
            sBuilder.AppendLine("IF COL_LENGTH('" + TableName + "','EstatusIniSat') IS NULL BEGIN")
            sBuilder.AppendLine("ALTER TABLE " + TableName + " ADD EstatusIniSat nvarchar(250)")
            sBuilder.AppendLine("END")
            sBuilder.AppendLine("IF COL_LENGTH('" + TableName + "','Referencia') IS NULL BEGIN")
            sBuilder.AppendLine("ALTER TABLE " + TableName + " ADD Referencia nvarchar(250)")
            sBuilder.AppendLine("END")
            sBuilder.AppendLine("IF COL_LENGTH('" + TableName + "','FechaActualizacionSAT') IS NULL BEGIN")
            sBuilder.AppendLine("ALTER TABLE " + TableName + " ADD FechaActualizacionSAT nvarchar(250)")
            sBuilder.AppendLine("END")
            sBuilder.AppendLine("IF COL_LENGTH('" + TableName + "','EstatusSAT') IS NULL BEGIN")
            sBuilder.AppendLine("ALTER TABLE " + TableName + " ADD EstatusSAT nvarchar(250)")
            sBuilder.AppendLine("END")
            sBuilder.AppendLine("IF COL_LENGTH('" + TableName + "','Mensaje') IS NULL BEGIN")
            sBuilder.AppendLine("ALTER TABLE " + TableName + " ADD Mensaje nvarchar(max)")
            sBuilder.AppendLine("END")
            sBuilder.AppendLine("IF COL_LENGTH('" + TableName + "','Observaciones') IS NULL BEGIN")
            sBuilder.AppendLine("ALTER TABLE " + TableName + " ADD Observaciones nvarchar(max)")
            sBuilder.AppendLine("END")

            ' Sends the whole script as one batch, and the helper's result is returned as the
            ' Boolean.
            Return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sBuilder.ToString, ConnectionString)
        Catch ex As Exception
        End Try
        Return False
    End Function

#Region "DAO Delegation Code"


    ''' <summary>
    ''' Each method in this region passes through to the shared DAO. On failure it throws a new
    ''' Exception with the method name before the original message, and the original is not attached
    ''' as InnerException.
    ''' </summary>
    Public Function GetComprobante(ByVal UUID As String) As CLS_ComprobanteInfo
        Try
            Return ReceivedComprobanteDAL.GetComprobante(UUID)
        Catch ex As Exception
            Throw New Exception(String.Format("GetComprobante: {0}", ex.Message))
        End Try
    End Function

    Public Function GetXml(ByVal UUID As String) As String
        Try
            Return ReceivedComprobanteDAL.GetXml(UUID)
        Catch ex As Exception
            Throw New Exception(String.Format("GetXml: {0}", ex.Message))
        End Try
    End Function

    Public Function GetXmlAcuseCancelado(ByVal UUID As String) As String
        Try
            Return ReceivedComprobanteDAL.GetXmlAcuseCancelado(UUID)
        Catch ex As Exception
            Throw New Exception(String.Format("GetXmlAcuseCancelado: {0}", ex.Message))
        End Try
    End Function

    Public Function ExisteComprobante(ByVal UUID As String) As Boolean
        Try

            Return ReceivedComprobanteDAL.ExisteComprobante(UUID)

        Catch ex As Exception
            Throw New Exception(String.Format("ExisteComprobante: {0}", ex.Message))
        End Try
    End Function

    Public Function ExisteListaComprobante(ByVal UUIDList As List(Of String)) As Boolean
        Try

            Return ReceivedComprobanteDAL.ExisteListaComprobante(UUIDList)

        Catch ex As Exception
            Throw New Exception(String.Format("ExisteListaComprobante: {0}", ex.Message))
        End Try
    End Function

    Public Function GetPendingCFD() As DataTable
        Try
            Return ReceivedComprobanteDAL.GetPendingCFD()
        Catch ex As Exception
            Throw New Exception(String.Format("GetPendingCFD: {0}", ex.Message))
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Verifica que existan las plantillas de mensajes de correo.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub VerifyMailTemplate()
        ' Creates the two consolidated-report templates when missing. Unlike
        ' VerifyReceivedCFDRows, it does not rethrow: errors are appended to Email_Log.txt in the
        ' current directory.
        Try
            Dim templateBal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate()
            Dim templateInfo = templateBal.GetEmailTemplate(EmailTemplateNames.RecibidosImportados)

            ' Only a Nothing result counts as missing here; a returned template with a
            ' non-positive Id is left unchanged.
            If templateInfo Is Nothing Then

                templateInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                templateInfo.Name = EmailTemplateNames.RecibidosImportados
                templateInfo.EmailSender = "notificaciones@empresa.example"
                templateInfo.DisplayName = "ValidaNet"
                templateInfo.Subject = "Reporte consolidado de recepción y validación."

                templateInfo.Body = "<font>A quien corresponda:</font><br><br>" +
                    "<font>Relación de documentos recibidos de todas las sociedades en ValidaNet.</font><br><br><br>"

                templateBal.Save(templateInfo)
            End If

            templateInfo = templateBal.GetEmailTemplate(EmailTemplateNames.RecibidosConError)
            If templateInfo Is Nothing Then

                templateInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                templateInfo.Name = EmailTemplateNames.RecibidosConError
                templateInfo.EmailSender = "notificaciones@empresa.example"
                templateInfo.DisplayName = "ValidaNet"
                templateInfo.Subject = "Reporte consolidado de recepción y validación por incidencias en validación."

                templateInfo.Body = "<font>A quien corresponda:</font><br><br>" +
                    "<font>Relación de documentos recibidos con ERRORES de todas las sociedades en ValidaNet.</font><br><br><br>"

                templateBal.Save(templateInfo)
            End If

        Catch ex As Exception
            IO.File.AppendAllLines("Email_Log.txt",
                                   New String() {String.Format("{0} ChangeProjectAndGetData: {1}", Now.ToString, ex.Message)})
        End Try
    End Sub

    ''' <summary>
    ''' Envía un correo con un resumen del estatus en el SAT.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub SendReceivedReport(ByVal _fecha As Date, tipoReporte As DataLayer.CLS_ReceivedComprobanteDAO.TipoReporteRecibidos)
        ' Emails the consolidated received-invoice report for one date and report type. It checks
        ' the general configuration, the SMTP login and the results configuration. It then
        ' collects valid recipients, attaches a spreadsheet when data exists and sends the
        ' message. Every failure is rethrown with the SendReceivedReport prefix.
        Try
            Dim cfgBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration()
            Dim config As Estuder.CLS_EstuderConfigurationInfo = cfgBAL.GetConfig()

            If config Is Nothing Then
                Throw New Exception("No se encontró la configuración general de MINETRA (F5)")
            End If


            ' The SMTP login must be a valid address because it is also used as the sender address
            ' in the send call below.
            If String.IsNullOrWhiteSpace(config.SmtpLogin) OrElse Not PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(config.SmtpLogin) Then
                Throw New Exception("No está configurado el correo de salida (F5), o no es un correo válido")
            End If

            Dim configBeta As CLS_InterfaseBetaConfigInfo = New BusinessLayer.Interfaces.CLS_InterfaseBetaConfigBAL().LoadConfiguration()

            If configBeta Is Nothing Then
                Throw New Exception("No está configurado ValidaNet.")
            End If

            Dim EmailList As New List(Of String)
            If Not String.IsNullOrWhiteSpace(configBeta.EmailForResults) Then
                ' Splits on ";" and drops empty entries. Input "one;;two; " gives "one", "two" and
                ' " ", and the loop then skips blank and invalid entries.
                Dim emails As String() = configBeta.EmailForResults.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                For Each item In emails
                    If Not String.IsNullOrWhiteSpace(item) AndAlso PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(item) Then
                        EmailList.Add(item)
                    End If
                Next
            End If

            ' With no valid recipients, nothing is generated or sent and the method returns
            ' normally.
            If EmailList.Count > 0 Then
                Dim emailtemplateBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate()
                ' Importados selects RecibidosImportados; every other report type selects
                ' RecibidosConError.
                Dim emailtemplate = emailtemplateBAL.GetEmailTemplate(If(tipoReporte = DataLayer.CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Importados, EmailTemplateNames.RecibidosImportados, EmailTemplateNames.RecibidosConError))

                If emailtemplate Is Nothing Then
                    Throw New Exception(String.Format("No se encontró la plantilla de correo: {0}", If(tipoReporte = DataLayer.CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Importados, EmailTemplateNames.RecibidosImportados, EmailTemplateNames.RecibidosConError)))
                End If

                Dim attachments As New List(Of String)

                ' A 17-digit timestamp down to milliseconds, with ".xls", names the attachment in
                ' the Temp folder under the current directory.
                Dim uniqueFile As String = String.Format("{0}.xls", Now.ToString("yyyyMMddHHmmssfff"))
                Dim currPath As String = IO.Path.Combine(Environment.CurrentDirectory, "Temp")
                Dim pahtNAme As String = IO.Path.Combine(currPath, uniqueFile)

                'Genero el archivo de excel solo si hay registros para evitarnos crear archivos vacíos.
                Dim dsXls As DataSet = GetMultiCompanyReceivedData(_fecha, tipoReporte)

                ' GetMultiCompanyReceivedData returns an empty DataSet when no company has rows,
                ' so Tables.Count = 0 takes the no-data branch, as a Nothing result does.
                If (dsXls IsNot Nothing AndAlso dsXls.Tables.Count > 0) Then
                    If Not IO.Directory.Exists(currPath) Then IO.Directory.CreateDirectory(currPath)

                    ' The attachment is added only when generarExcel returns True. pahtNAme
                    ' assumes generarExcel writes uniqueFile's name into currPath.
                    If generarExcel(dsXls, currPath, IO.Path.GetFileNameWithoutExtension(uniqueFile), tipoReporte) Then
                        attachments.Add(pahtNAme)
                    End If
                Else
                    ' Changes only the template object in memory; the added text goes out in this
                    ' message alone.
                    emailtemplate.Body += "<font>No hay información para mostrar en la fecha indicada</font><br><br><br>"
                End If

                Try
                    ' Arguments in order: server, port, login and password, sender address,
                    ' display name, recipients, subject, body, two flags, attachments and SSL. The
                    ' login is also used as the sender address.
                    PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(config.SmtpServer, config.SmtpPort, config.SmtpLogin, config.SmtpPass, config.SmtpLogin, emailtemplate.DisplayName, EmailList, emailtemplate.Subject, emailtemplate.Body, False, True, attachments, config.SmtpSSL)
                Finally
                    ' Deleting the spreadsheet runs even if sending fails, and delete errors are
                    ' ignored so they do not hide the send result.
                    Try
                        If IO.File.Exists(pahtNAme) Then
                            IO.File.Delete(pahtNAme)
                        End If
                    Catch
                    End Try
                End Try
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("SendReceivedReport: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Obtiene los datos de todas las sociedades consolidados.
    ''' </summary>
    ''' <param name="Fecha">Fecha del reporte</param>
    ''' <param name="tipoReporte">Tipo de reporte</param>
    ''' <returns></returns>
    Public Shared Function GetMultiCompanyReceivedData(ByVal Fecha As Date, ByVal tipoReporte As DataLayer.CLS_ReceivedComprobanteDAO.TipoReporteRecibidos) As DataSet
        ' Combines received data from every configured company into one DataSet, one table per
        ' company, named by that company's RFC. It returns Nothing when there is no configuration
        ' or no project. It returns an empty DataSet when projects exist but none has rows.
        Try
            Dim multiCfgEntity As EntityObjects.CLS_MultiCompanyConfigInfo = EntityObjects.CLS_MultiCompanyConfigInfo.LoadConfig()

            If multiCfgEntity IsNot Nothing AndAlso multiCfgEntity.ProjectsConfigList.Count > 0 Then
                Dim dsall As New DataSet
                For Each item In multiCfgEntity.ProjectsConfigList

                    ' Each project gets its own connection string, so the query runs against that
                    ' company's database.
                    Dim cs As String = MOD_Funciones.GetProjectConnectionString(item.ProjectId)

                    Dim dt As DataTable = DataLayer.CLS_ReceivedComprobanteDAO.GetReceivedData(Fecha, tipoReporte, cs)

                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ' For the error report the Fecha column is removed before the table is
                        ' added, so that layout has one column fewer than the imported one.
                        If tipoReporte = DataLayer.CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Errores Then
                            dt.Columns.Remove("Fecha")
                        End If

                        ' The table name later becomes the worksheet name. Two projects with the
                        ' same RFC would give two tables with the same name, and Tables.Add throws
                        ' on that.
                        dt.TableName = item.RFC
                        dsall.Tables.Add(dt)

                    End If

                Next

                ' Tables appear in project order, so worksheets follow the order of
                ' ProjectsConfigList.
                Return dsall
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetMultiCompanyReceivedData: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Writes each table to its own worksheet, bolds the header row, formats date and amount
    ''' columns by report type, names each sheet after its table and saves in the Excel 97-2003 .xls
    ''' format. It returns False only for missing arguments. Any other failure is logged to the
    ''' console and rethrown.
    ''' </summary>
    Private Shared Function generarExcel(ByVal dsXls As DataSet, ByVal path As String, ByVal fileName As String, ByVal tipoReporte As DataLayer.CLS_ReceivedComprobanteDAO.TipoReporteRecibidos) As Boolean
        Try
            ' A blank file name or a Nothing DataSet or path returns False, and the caller then
            ' sends the email without an attachment.
            If dsXls Is Nothing OrElse path Is Nothing OrElse fileName Is Nothing OrElse fileName.Trim = "" Then Return False

            'Crear Instancia del Workbook.
            Dim workbook As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook(Globalization.CultureInfo.CurrentCulture)
            Dim idx As Integer = 0
            ' Maps a column count to its last column letter. For 5 columns, index 4 gives "E", so
            ' the header range is "A1:E1"; more than 26 columns makes the lookup throw.
            Dim columnName As Char() = "ABCDEFGHIJKLMNOPQRSTUVWXYZ".ToCharArray()

            For Each dt As DataTable In dsXls.Tables
                ' A new workbook starts with one worksheet, so only the tables after the first add
                ' a sheet; idx then points at the sheet just added.
                If idx <> 0 Then
                    workbook.Worksheets.Add()
                End If

                Dim worksheet As SpreadsheetGear.IWorksheet = workbook.Worksheets(idx)
                Dim cells As SpreadsheetGear.IRange = worksheet.Cells("A1")
                ' The data starts at A1 with column names in row 1 and records from row 2. The
                ' next line bolds row 1 across all of the table's columns.
                cells.CopyFromDataTable(dt, SpreadsheetGear.Data.SetDataFlags.None)

                ' bold formatting to the first row.
                cells(String.Format("A1:{0}1", columnName(dt.Columns.Count - 1).ToString)).Font.Bold = True

                ' EntireColumn makes the row bound irrelevant, so the whole column gets the date
                ' format. For Importados the range "A2:B{n}" formats columns A and B; for the
                ' error report only column A.
                cells(String.Format("A2:{0}{1}", If(tipoReporte = DataLayer.CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Importados, "B", "A"), dt.Rows.Count.ToString)).EntireColumn.NumberFormat = "DD/MM/YYYY"

                ' The amount column is H for Importados and G for the error report, one to the
                ' left because Fecha was removed.
                cells(String.Format("{0}2:{0}{1}", If(tipoReporte = DataLayer.CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Importados, "H", "G"), dt.Rows.Count.ToString)).EntireColumn.NumberFormat = "$#,##0.#0"

                ' Columns are fitted after the data is in; the next line names the sheet after the
                ' table, which is the company RFC.
                worksheet.UsedRange.Columns.AutoFit()

                'renombrar cada hoja con el RFC de cada compañía
                worksheet.Name = dt.TableName

                idx += 1
            Next

            ' The file name and ".xls" are appended straight onto whatever mod_path_ returns for
            ' the folder.
            Dim strFullFileName As String = PROCNASA.Funciones.mod_path_(path) & fileName & ".xls"

            ' Excel8 writes the binary .xls format, which matches the extension the caller used to
            ' build the attachment path.
            workbook.SaveAs(strFullFileName, SpreadsheetGear.FileFormat.Excel8)
            workbook.Close()

            Return True
        Catch ex As Exception
            Console.WriteLine(String.Format("generarExcel: {0}", ex.ToString))
            ' The full exception text goes to the console before it propagates to
            ' SendReceivedReport, which rewraps it.
            Throw ex
        End Try
    End Function

#End Region

End Class
End Namespace
