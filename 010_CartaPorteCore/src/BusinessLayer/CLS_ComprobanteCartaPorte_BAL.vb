' Manages carta porte comprobantes: it provisions their yearly and monthly storage books, installs
' the reports and stored procedures they use, saves and looks them up, cancels them through the
' configured PAC, and mails or exports them as PDF. Persistence goes through two data objects:
' m_ComprobanteDAO, which also backs ConnectionString, and m_ComprobanteCartaPorte_DAL, which
' several lookups replace with a fresh instance. Cancellation runs through CancelaComprobante or
' CancelaCFDIRetry. Both call CancelaCFDI, which works inside its own SQL transaction, and then
' update the operation and comprobante status. The Shared m_CanceloDocumento flag carries a
' cancellation's outcome to the next SendByMail call, which picks a cancellation template while it
' is set and clears it when done.
Imports System.IO
Imports CartaPorteCore.EntityObjects
Imports CFDLib.Bussines
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports System.Xml


Namespace BusinessLayer
    Partial Public Class CLS_ComprobanteCartaPorte_BAL

#Region "Declarations"
        ''' <summary>
        ''' Base name for every comprobante book. The general book is named exactly this, and each
        ''' monthly book appends a four-digit year and a two-digit month, so March of 2025 becomes
        ''' CP_Cfds202503.
        ''' </summary>
        Public Const BookName_Prefix As String = "CP_Cfds"
        ''' <summary>
        ''' Comprobante data object. The constructor creates it first because ConnectionString reads
        ''' and writes through it. CancelaComprobante replaces it with an instance bound to
        ''' ConnectionString.
        ''' </summary>
        Protected m_ComprobanteDAO As CLS_ComprobanteDAO
        ''' <summary>
        ''' Carta porte data layer. Several lookup methods overwrite this field with a new instance,
        ''' so methods that use it without replacing it, such as Save and
        ''' GetComprobanteBySerieFolioCP, run against whichever instance was assigned last.
        ''' </summary>
        Protected m_ComprobanteCartaPorte_DAL As CartaPorteCore.DataLayer.CLS_ComprobanteCartaPorte_DAL

        ''' <summary>
        ''' Delegates to m_ComprobanteDAO instead of keeping its own backing field, so it only works
        ''' once that object exists, and setting it changes the connection of that object only. Any
        ''' DAL already created keeps the string it was given.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return m_ComprobanteDAO.ConnectionString
            End Get
            Set(ByVal value As String)
                m_ComprobanteDAO.ConnectionString = value
            End Set
        End Property
        ''' <summary>
        ''' Holds the comprobante business object from the shared invoicing layer. The cancellation
        ''' and mail methods assign a new instance before using it, so no state carries over between
        ''' calls through this field.
        ''' </summary>
        Private ComprobanteFacturakBAL As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
        ''' <summary>
        ''' Combined with EnProduccion in both cancel paths. When this is False and the
        ''' configuration is not in production, the SAT call is skipped or the cancellation ends in
        ''' test mode.
        ''' </summary>
        Private IntegralTest As Boolean = False
        ''' <summary>
        ''' Worked out once per instance from the process's current directory at construction.
        ''' Changing the working directory later does not move the folder used for reports, XML and
        ''' PDF files.
        ''' </summary>
        Private TempDirectory As String = System.IO.Path.Combine(System.Environment.CurrentDirectory, "CartaporteTemp")

        ''' <summary>
        ''' Shared across all instances and threads, so a cancellation on one instance changes the
        ''' template choice of the next SendByMail call on any instance. SendByMail resets it to
        ''' False in its Finally block.
        ''' </summary>
        Private Shared m_CanceloDocumento As Boolean
        ''' <summary>
        ''' Exposes the Shared Boolean as a String. The getter returns the text form produced by
        ''' CStr, such as "True". The setter accepts anything CBool can convert, so
        ''' CancelaComprobante's Boolean assignment arrives as a String and is converted back.
        ''' </summary>
        Public Property CanceloDocumento As String
            Get
                Return CStr(m_CanceloDocumento)
            End Get
            Set(ByVal value As String)
                m_CanceloDocumento = CBool(value)
            End Set
        End Property
#End Region

        ''' <summary>
        ''' The DAO must be built before the DAL, because the DAL's ConnectionString initializer
        ''' reads Me.ConnectionString, which reads through m_ComprobanteDAO. In the reverse order
        ''' that getter would hit Nothing.
        ''' </summary>
        Public Sub New()
            m_ComprobanteDAO = New CLS_ComprobanteDAO

            m_ComprobanteCartaPorte_DAL = New CartaPorteCore.DataLayer.CLS_ComprobanteCartaPorte_DAL With {
                .ConnectionString = Me.ConnectionString
            }
        End Sub

        ''' <summary>
        ''' Shared setup entry point. It makes sure the mail template book, the comprobante books
        ''' and the operation book exist, creating each one that is missing and checking the fields
        ''' of each one that exists. Any failure is rethrown with only the message, under a
        ''' "ValidateDataBase" label.
        ''' </summary>
        Public Shared Sub VerifyDataBase()
            Try
                Dim MailTemplateBAL As New CLS_MailTemplateBAL
                If Not MailTemplateBAL.CheckIfBookExists() Then
                    MailTemplateBAL.CreateBook()
                Else
                    MailTemplateBAL.CheckFields()
                End If

                ' Comprobante books are handled through an instance because VerifyComprobanteBook
                ' relies on instance state, namely ConnectionString and m_ComprobanteDAO.
                Dim ComprobanteBAL As New CLS_ComprobanteCartaPorte_BAL
                ComprobanteBAL.VerifyComprobanteBook()
                Dim OperacionBAL As New CLS_OperacionBAL
                If Not OperacionBAL.CheckIfBookExists() Then
                    OperacionBAL.CreateOperacionBook()
                Else
                    OperacionBAL.CheckFields()
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("ValidateDataBase: {0}", ex.Message))
            End Try
        End Sub

#Region "Books "

        Public Function VerifyComprobanteBook() As Boolean
            Try
                Dim UpdateCFDVersion As Boolean = True
                Dim TemplateComprobantes As New CoreFoundation.eBook.DataLayer.CLS_Template(BookName_Prefix)
                UpdateCFDVersion = TemplateComprobantes.Cve_Doc > 0 AndAlso String.Compare("4.3.0.7", TemplateComprobantes.Version, True) > 0
                If UpdateCFDVersion Then
                    VerifyExistingCFDBooks()
                End If
                ' Covers two years. Run in 2025, it checks and creates the books for 2025 and
                ' 2026, so the first invoices of the new year already have books.
                Dim StartYear As Integer = Now.Year
                Dim EndYear As Integer = Now.Year + 1
                For I As Integer = StartYear To EndYear
                    If Not CheckIfBookExists(I) Then
                        CreateComprobanteBook(I)
                    End If
                Next

                ' The version is written only after the existing books were adjusted and the
                ' yearly books were created. If any of those steps throws, the template keeps its
                ' old version and the upgrade runs again on the next call.
                If UpdateCFDVersion Then
                    TemplateComprobantes.Version = "4.3.0.7"
                    TemplateComprobantes.Update()
                End If

                Return True
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_ComprobanteBAL.VerifyComprobanteBook: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Returns True only if the general CP_Cfds book and all twelve monthly books of the given
        ''' year exist. Each check is ANDed into one flag, so one missing month makes the whole year
        ''' count as missing, and Save or VerifyComprobanteBook then calls CreateComprobanteBook.
        ''' </summary>
        Public Function CheckIfBookExists(ByVal Year As Integer) As Boolean
            Const BookAproved As Boolean = True
            Const BookUnAproved As Boolean = Not BookAproved
            Try
                Dim BookResult As Boolean = BookAproved
                Dim Book As String = String.Format("{0}", BookName_Prefix)
                Dim BookBalance As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}
                If BookBalance.ChkifBookExists(Book) Then
                    BookResult = BookResult And BookAproved
                Else
                    BookResult = BookResult And BookUnAproved
                End If

                ' The "0#" pattern pads to at least two digits. Four-digit years pass through
                ' unchanged, and a month of 3 becomes "03", which keeps the monthly book names at
                ' a fixed width.
                Dim CurrentYear As String = Format(Year, "0#")
                For I As Integer = 1 To 12
                    Dim CurrentMonth As String = Format(I, "0#")
                    Book = String.Format("{0}{1}{2}", BookName_Prefix, CurrentYear, CurrentMonth)
                    If BookBalance.ChkifBookExists(Book) Then
                        BookResult = BookResult And BookAproved
                    Else
                        BookResult = BookResult And BookUnAproved
                    End If
                Next

                Return BookResult
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Creates whatever is missing for a year: the general book with its fields, then each
        ''' monthly book built only from the fixed fields of the CP_Cfds template. It throws when
        ''' that template cannot be found. The return value is the BookID from the last creation, or
        ''' zero if nothing was created.
        ''' </summary>
        Public Function CreateComprobanteBook(ByVal Year As Integer) As Integer
            Dim BookID As Integer

            Try
                Dim Book As String = String.Format("{0}", BookName_Prefix)
                Dim BookBalance As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}
                If Not BookBalance.ChkifBookExists(Book) Then
                    ' Only the general book is created through CreateBook. Its fields are then
                    ' added by CheckFields, and only when the returned id is positive.
                    BookID = MOD_Funciones.CreateBook(Book, "Comprobantes", True, False, 370, Me.ConnectionString)
                    If BookID > 0 Then
                        m_ComprobanteDAO.CheckFields(Book)
                    End If
                End If

                Dim TemplateComprobantes As New CoreFoundation.eBook.BusinessLayer.CLS_Template(BookName_Prefix)
                ' The monthly books are cloned from the template, so without a template record (Id
                ' zero or less) no monthly book can be created and the method throws.
                If TemplateComprobantes.Id > 0 Then
                    Dim CurrentYear As String = Format(Year, "0#")
                    For I As Integer = 1 To 12
                        Dim CurrentMonth As String = Format(I, "0#")
                        Book = String.Format("{0}{1}{2}", BookName_Prefix, CurrentYear, CurrentMonth)
                        If Not BookBalance.ChkifBookExists(Book) Then
                            ' Se crea el bloque sin campos adicionales
                            BookID = MOD_Funciones.CreateBookOnlyWithFixedFields(Book, String.Format("Comprobantes {0} de {1}", CLS_DateTime.GetMonthName_ESMX(I), CurrentYear), False, TemplateComprobantes.Id, Me.ConnectionString)
                        End If

                        ' BookID is not reset inside the loop. Once any book has been created,
                        ' CheckFields also runs for every later month, including months whose
                        ' books already existed.
                        If BookID > 0 Then
                            m_ComprobanteDAO.CheckFields(Book)
                        End If
                    Next
                Else
                    Throw New Exception("No fue posible encontrar la plantilla para los CFDs")
                End If

                Return BookID
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Finds the active books whose description starts with CP_Cfds, turns off their per-month
        ''' flag (BLQxMES from 'Si' to 'No'), and refreshes their fields. It runs against the system
        ''' connection, not ConnectionString, and returns True whenever it does not throw.
        ''' </summary>
        Public Function VerifyExistingCFDBooks() As Boolean
            ' The prefix is a constant and the block key comes from the query's own result, so
            ' both SQL texts are assembled by string formatting with no outside input.
            Dim DT As DataTable = SqlHelper.ExecuteDatatable(String.Format("select b.cve_bloq, b.des_bloq from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and estatus = 'A';", BookName_Prefix), CONFIG.SystemConnectionString)
            If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                For Each DR As DataRow In DT.Rows
                    ' Rows with a null description are skipped entirely, so their flag is not
                    ' updated either.
                    If Not IsDBNull(DR("des_bloq")) Then
                        SqlHelper.ExecuteNonQuery(String.Format("Update dbconf_bloq set BLQxMES = 'No' where cve_bloq = {0} and BLQxMES = 'Si'", DR("cve_bloq").ToString.Trim), CONFIG.SystemConnectionString)
                        m_ComprobanteDAO.CheckFields(DR("des_bloq").ToString.Trim)
                    End If
                Next
            End If

            Return True
        End Function

#End Region

        ''' <summary>
        ''' Replaces the DAL field with a fresh instance created without a connection string, then
        ''' returns the issued comprobantes of the given year and month from the named database.
        ''' Later calls that use the field directly get this instance.
        ''' </summary>
        Public Overridable Function GetComprobantesEmitidosTable33(Anio As Integer, Mes As Integer, BaseDatos As String) As DataTable
            Try
                m_ComprobanteCartaPorte_DAL = New CartaPorteCore.DataLayer.CLS_ComprobanteCartaPorte_DAL()
                Return m_ComprobanteCartaPorte_DAL.GetComprobantesEmitidosTable33(Anio, Mes, BaseDatos)
            Catch ex As Exception
                Throw
            End Try
        End Function


        ''' <summary>
        ''' Like the method above, it swaps in a new DAL created without a connection string before
        ''' the UUID lookup.
        ''' </summary>
        Public Function GetComprobante(ByVal UUID As String) As CLS_ComprobanteInfo
            m_ComprobanteCartaPorte_DAL = New CartaPorteCore.DataLayer.CLS_ComprobanteCartaPorte_DAL
            Return m_ComprobanteCartaPorte_DAL.GetComprobante(UUID)
        End Function

        ''' <summary>
        ''' Writes a comprobante's current status and then mirrors its SAT cancellation flag onto
        ''' the linked operation. It returns the integer that UpdateStatusComprobante returns and
        ''' throws when the comprobante is Nothing.
        ''' </summary>
        Public Function SetComprobanteEmitidoVigente(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            Try
                If ComprobanteInfo IsNot Nothing Then
                    m_ComprobanteCartaPorte_DAL = New CartaPorteCore.DataLayer.CLS_ComprobanteCartaPorte_DAL() With {.ConnectionString = Me.ConnectionString}

                    Dim GeneralConfiguracionBAL As New CLS_GeneralConfigBAL With {.ConnectionString = Me.ConnectionString}
                    Dim GeneralConfiguracion As CLS_GeneralConfigInfo = GeneralConfiguracionBAL.LoadGeneralConfiguracion()

                    ' When the general configuration keeps PDFs in the database, the file path is
                    ' cleared before the status update so no disk path is stored. Otherwise the
                    ' existing path is kept.
                    ComprobanteInfo.PDFFile = IIf(GeneralConfiguracion.SavePDFInDB, "", ComprobanteInfo.PDFFile)
                    Dim employeeId As Integer = m_ComprobanteCartaPorte_DAL.UpdateStatusComprobante(ComprobanteInfo)

                    Dim OperacionInfo As New CLS_OperacionInfo
                    Dim OperacionDAO As New CLS_OperacionDAO
                    Dim OperacionBAL As New CLS_OperacionDAO
                    Dim Serie As New CLS_SerieInfo
                    Dim SerieBAL As New CLS_SerieBAL
                    Dim BookBalance As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}
                    Dim BookName As String = BookBalance.GetBookName(ComprobanteInfo.OperationBookId)
                    Serie = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                    ' The operation is found through the series named in FolioSeries plus the
                    ' operation book and id. If no operation matches, only the comprobante status
                    ' is written.
                    OperacionInfo = OperacionBAL.GetOperacionByComprobante(Serie, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)

                    If OperacionInfo IsNot Nothing Then
                        ' A SAT-cancelled comprobante marks the operation as cancelled with the
                        ' comprobante's own CancelledOn, but stamps the SAT cancellation time with
                        ' the current time. A comprobante that is not cancelled only clears the
                        ' SAT flag and leaves IsCancelled untouched.
                        If ComprobanteInfo.isCancelledSAT Then
                            OperacionInfo.IsCancelled = True
                            OperacionInfo.CancelledOn = ComprobanteInfo.CancelledOn
                            OperacionInfo.IsCancelledonSAT = True
                            OperacionInfo.CancelledOnSAT = Now
                        Else
                            OperacionInfo.IsCancelledonSAT = False
                        End If
                        m_ComprobanteCartaPorte_DAL.UpdateStatusCanceladoOnSATCFDI(OperacionInfo)
                    End If

                    Return employeeId
                Else
                    Throw New Exception("No se encontró la factura que intenta cancelar.")

                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Uses the current DAL field as is. After GetComprobante(UUID) or
        ''' GetComprobantesEmitidosTable33 has run, that is a DAL without a connection string.
        ''' </summary>
        Public Function GetComprobante(ByVal SerieName As String, ByVal OperationId As Int32, ByVal MesesConsulta As Integer) As CLS_ComprobanteInfo
            Return m_ComprobanteCartaPorte_DAL.GetComprobante(SerieName, OperationId, MesesConsulta)
        End Function
        ''' <summary>
        ''' Upsert. It first makes sure the books for the invoice year exist, then lets
        ''' ExisteComprobante decide between insert and update. Both run inside the caller's
        ''' transaction, so the caller owns the commit or rollback. It returns the id reported by
        ''' the DAL.
        ''' </summary>
        Public Function Save(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Transaction As CLS_SqlCommandWithTransaction, Optional ByVal Fechafacturacion As Date = Nothing) As Integer
            Try
                If Not CheckIfBookExists(ComprobanteInfo.InvoiceDate.Year) Then
                    CreateComprobanteBook(ComprobanteInfo.InvoiceDate.Year)
                End If

                Dim Id As Integer
                ' ExisteComprobante also writes the found Id into ComprobanteInfo, or resets it to
                ' 0. The update path relies on that Id to target the existing row.
                If Not ExisteComprobante(ComprobanteInfo, Fechafacturacion) Then
                    Id = m_ComprobanteCartaPorte_DAL.Insert(ComprobanteInfo, Transaction)
                Else
                    Id = m_ComprobanteCartaPorte_DAL.Update(ComprobanteInfo, Transaction, Fechafacturacion)
                End If
                Return Id
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Looks for an existing record and copies its Id into the argument. For version 3.0 and
        ''' 3.2 documents the match is by UUID only. Other versions match by series and folio, which
        ''' is then confirmed or replaced by a UUID lookup.
        ''' </summary>
        Public Function ExisteComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal Fechafacturacion As Date = Nothing) As Boolean
            Try
                Dim ComprobantEx As CLS_ComprobanteInfo

                If ComprobanteInfo.Version = "3.0" OrElse ComprobanteInfo.Version = "3.2" Then
                    ComprobantEx = m_ComprobanteCartaPorte_DAL.GetComprobanteByUUID(ComprobanteInfo)
                Else
                    ComprobantEx = m_ComprobanteCartaPorte_DAL.GetComprobanteBySerieFolio(ComprobanteInfo, Fechafacturacion)
                    ' A series-and-folio match with a different UUID does not count. The method
                    ' falls back to a UUID lookup, so a reused folio with a new UUID is treated as
                    ' new unless that UUID is already stored.
                    If ComprobantEx IsNot Nothing AndAlso ComprobantEx.UUID <> ComprobanteInfo.UUID Then
                        ComprobantEx = m_ComprobanteCartaPorte_DAL.GetComprobanteByUUID(ComprobanteInfo)
                    End If
                End If

                If Not ComprobantEx Is Nothing Then
                    ComprobanteInfo.Id = ComprobantEx.Id
                    Return True
                Else
                    ComprobanteInfo.Id = 0
                    Return False
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Registers or refreshes the "Report_Fk_CCP_T" report definition. It stores the
        ''' placeholder query "Select 1" and two numeric prompts for the operation book and
        ''' operation id, and attaches the embedded RPTCartaPorte30_v2.rpt layout to the report
        ''' record. LookForRPTPublished and ExportCCPToPDF later find the report by this same name.
        ''' </summary>
        Public Sub GetOrCreateReporteComplementoCartaPorteTraslado()
            Try
                Dim ReportID As Integer = 0
                Dim ReportName As String = "Report_Fk_CCP_T"
                Dim ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                Dim ReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = ReportBAL.GetReport(ReportName)
                Dim query As String = "Select 1"

                ' A missing report, or one with no positive Id, is replaced by a blank definition,
                ' so the properties below build a new report instead of editing a partial one.
                If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then
                    ReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
                End If
                With ReportInfo
                    .Name = ReportName
                    .Description = "Datos generales Complemento Carta Porte Traslado"
                    .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL2000
                    .SQLStatement = query
                    Dim VariablesArray As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
                    Dim VariableInfo As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                    VariableInfo.FilterName = "@OPERACIONBOOKID"
                    VariableInfo.FilterPrompt = "Operacion book"
                    VariableInfo.FieldType = "NUMERO"
                    VariableInfo.CompareOperator = "="
                    VariablesArray.Add(VariableInfo)

                    Dim VariableInfo2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                    VariableInfo2.FilterName = "@OPERACIONID"
                    VariableInfo2.FilterPrompt = "Operacion Id"
                    VariableInfo2.FieldType = "NUMERO"
                    VariableInfo2.CompareOperator = "="
                    VariablesArray.Add(VariableInfo2)

                    ' Saving the definition and attaching the layout both depend on
                    ' ActualizarPorChk. An existing report whose flag is off keeps its stored
                    ' query, variables and layout.
                    If .ActualizarPorChk Then
                        ' Las ayudas deben compilarse para el DataBinding o se genera error
                        ReportID = ReportBAL.Save(ReportInfo, VariablesArray)
                    End If

                    ' The report's own Id wins when it is positive. Otherwise the id returned by
                    ' Save is used, and it stays 0 if nothing was saved, which is then the IdSec
                    ' the attachment gets.
                    If .Id > 0 Then
                        ReportID = .Id
                    Else
                        ReportID = ReportID
                    End If
                End With

                ' The attachment is keyed by the dbCONF_REPORTES program section and the report
                ' id. That is the pair LookForRPTPublished uses to fetch the layout bytes back.
                If ReportInfo.ActualizarPorChk Then
                    Dim bt As Byte() = My.Resources.RPTCartaPorte30_v2
                    Dim FileAttachBal As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                    Dim FileAttachInfo As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                    FileAttachInfo.ProgramSec = "dbCONF_REPORTES"
                    FileAttachInfo.IdSec = ReportID
                    FileAttachInfo.AttachDate = Now
                    FileAttachInfo.FileName = "RPTCartaPorte30_v2.rpt"
                    FileAttachInfo.FileData = bt
                    FileAttachBal.Save(FileAttachInfo)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("GetOrCreateReporteComplementoCartaPorteTraslado: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Crea o busca la referencia al reporte de Complemento Para Carta Porte 3.0
        ''' </summary>
        ''' <remarks>
        ''' Las variables de memoria para el reporte son:
        ''' <para>".OPERACIONBOOKID" tipo numerico</para>
        ''' <para>".OPERACIONID" tipo numerico</para>
        ''' <para>".ANIO" tipo numerico</para>
        ''' <para>".MES" tipo numerico</para>
        ''' </remarks>
        Public Sub GetOrCreateReporteCartaPorte()
            ' Same flow as the Traslado report, but the query comes from the
            ' usp_DatosGeneralesCartaPorte resource with the "dbsConfig99" database name replaced
            ' by CONFIG.DbEstuder, and four numeric prompts are registered instead of two.
            Try
                Dim ReportID As Integer = 0
                Dim ReportName As String = "Carta_Porte"
                Dim ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                Dim ReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = ReportBAL.GetReport(ReportName)
                ' The replacement is literal. Every occurrence of "dbsConfig99" in the script
                ' points to the configured database, so the resource must use exactly that token.
                Dim query As String = My.Resources.usp_DatosGeneralesCartaPorte.Replace("dbsConfig99", CONFIG.DbEstuder)

                If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then
                    ReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
                End If
                With ReportInfo
                    .Name = ReportName
                    .Description = "Datos generales Complemento Carta Porte"
                    .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL2000
                    .SQLStatement = query
                    Dim VariablesArray As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
                    Dim VariableInfo As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                    VariableInfo.FilterName = "@OPERACIONBOOKID"
                    VariableInfo.FilterPrompt = "Operacion book"
                    VariableInfo.FieldType = "NUMERO"
                    VariableInfo.CompareOperator = "="
                    VariablesArray.Add(VariableInfo)

                    Dim VariableInfo2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                    VariableInfo2.FilterName = "@OPERACIONID"
                    VariableInfo2.FilterPrompt = "Operacion Id"
                    VariableInfo2.FieldType = "NUMERO"
                    VariableInfo2.CompareOperator = "="
                    VariablesArray.Add(VariableInfo2)

                    Dim VariableInfo3 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                    VariableInfo3.FilterName = "@ANIO"
                    VariableInfo3.FilterPrompt = "Año"
                    VariableInfo3.FieldType = "NUMERO"
                    VariableInfo3.CompareOperator = "="
                    VariablesArray.Add(VariableInfo3)

                    Dim VariableInfo4 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                    VariableInfo4.FilterName = "@MES"
                    VariableInfo4.FilterPrompt = "Mes"
                    VariableInfo4.FieldType = "NUMERO"
                    VariableInfo4.CompareOperator = "="
                    VariablesArray.Add(VariableInfo4)

                    ' As in the Traslado report, the definition and the prompts are only saved
                    ' when ActualizarPorChk is set on the loaded or new definition.
                    If .ActualizarPorChk Then
                        ' Las ayudas deben compilarse para el DataBinding o se genera error
                        ReportID = ReportBAL.Save(ReportInfo, VariablesArray)
                    End If

                    If .Id > 0 Then
                        ReportID = .Id
                    Else
                        ReportID = ReportID
                    End If
                End With

                If ReportInfo.ActualizarPorChk Then
                    ' Attaches the Rpt_ComplementoCartaPortev1_2 layout under this report's id,
                    ' separate from the layout stored for Report_Fk_CCP_T.
                    Dim bt As Byte() = My.Resources.Rpt_ComplementoCartaPortev1_2
                    Dim FileAttachBal As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                    Dim FileAttachInfo As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                    FileAttachInfo.ProgramSec = "dbCONF_REPORTES"
                    FileAttachInfo.IdSec = ReportID
                    FileAttachInfo.AttachDate = Now
                    FileAttachInfo.FileName = "Rpt_ComplementoCartaPortev1_2.rpt"
                    FileAttachInfo.FileData = bt
                    FileAttachBal.Save(FileAttachInfo)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("GetOrCreateReporteCartaPorte: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Installs or refreshes a stored procedure from a resource script. The script carries a
        ''' &lt;CREATEALTER&gt; token that becomes CREATE when the procedure is missing and ALTER
        ''' when it exists, so the same text works for first installs and upgrades. Failures are
        ''' rethrown with the method name as prefix. The methods that follow repeat this pattern for
        ''' other scripts.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_Comprobante()
            Try
                Dim SQL As String
                ' The name passed here must match the procedure the script defines. Otherwise the
                ' existence check and the script disagree, and CREATE fails on an existing
                ' procedure or ALTER fails on a missing one.
                If Not SqlHelper.StoreProcedureExists("USP_CP_FK_COMPROBANTE") Then
                    SQL = My.Resources.USP_CP_FK_Comprobante.Replace("<CREATEALTER>", "CREATE")
                Else
                    SQL = My.Resources.USP_CP_FK_Comprobante.Replace("<CREATEALTER>", "ALTER")
                End If
                ' Runs on this instance's ConnectionString. The existence check above receives no
                ' connection argument, so both must point to the same database for the CREATE or
                ' ALTER choice to hold.
                SqlHelper.ExecuteNonQuery(SQL, Me.ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Comprobante: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER install, for the conceptos procedure script.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_Conceptos()
            Try
                Dim SQL As String
                If Not SqlHelper.StoreProcedureExists("USP_CP_FK_CONCEPTOS") Then
                    SQL = My.Resources.USP_CP_FK_Conceptos.Replace("<CREATEALTER>", "CREATE")
                Else
                    SQL = My.Resources.USP_CP_FK_Conceptos.Replace("<CREATEALTER>", "ALTER")
                End If
                SqlHelper.ExecuteNonQuery(SQL, Me.ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Conceptos: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER install, for the mercancias procedure script.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_Mercancias()
            Try
                Dim SQL As String
                If Not SqlHelper.StoreProcedureExists("USP_CP_FK_MERCANCIAS") Then
                    SQL = My.Resources.USP_CP_FK_MERCANCIAS.Replace("<CREATEALTER>", "CREATE")
                Else
                    SQL = My.Resources.USP_CP_FK_MERCANCIAS.Replace("<CREATEALTER>", "ALTER")
                End If
                SqlHelper.ExecuteNonQuery(SQL, Me.ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Mercancias: {0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' Same CREATE or ALTER install, for the QR code procedure that the report pipeline reads.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_QrCode()
            Try
                Dim SQL As String
                If Not SqlHelper.StoreProcedureExists("USP_CP_FK_QRCODE") Then
                    SQL = My.Resources.USP_CP_FK_QrCode.Replace("<CREATEALTER>", "CREATE")
                Else
                    SQL = My.Resources.USP_CP_FK_QrCode.Replace("<CREATEALTER>", "ALTER")
                End If
                SqlHelper.ExecuteNonQuery(SQL, Me.ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_QrCode: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER install, for the single-location procedure.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_Ubicacion()
            Try
                Dim SQL As String
                If Not SqlHelper.StoreProcedureExists("USP_CP_FK_UBICACION") Then
                    SQL = My.Resources.USP_CP_FK_UBICACION.Replace("<CREATEALTER>", "CREATE")
                Else
                    SQL = My.Resources.USP_CP_FK_UBICACION.Replace("<CREATEALTER>", "ALTER")
                End If
                SqlHelper.ExecuteNonQuery(SQL, Me.ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Ubicacion: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER install, for the locations list procedure.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_Ubicaciones()
            Try
                Dim SQL As String
                If Not SqlHelper.StoreProcedureExists("USP_CP_FK_UBICACIONES") Then
                    SQL = My.Resources.USP_CP_FK_UBICACIONES.Replace("<CREATEALTER>", "CREATE")
                Else
                    SQL = My.Resources.USP_CP_FK_UBICACIONES.Replace("<CREATEALTER>", "ALTER")
                End If
                SqlHelper.ExecuteNonQuery(SQL, Me.ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Ubicaciones: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER install, for the figure types procedure.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_TiposFigura()
            Try
                Dim SQL As String
                If Not SqlHelper.StoreProcedureExists("USP_CP_FK_TIPOSFIGURA") Then
                    SQL = My.Resources.USP_CP_FK_TIPOSFIGURA.Replace("<CREATEALTER>", "CREATE")
                Else
                    SQL = My.Resources.USP_CP_FK_TIPOSFIGURA.Replace("<CREATEALTER>", "ALTER")
                End If
                SqlHelper.ExecuteNonQuery(SQL, Me.ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_TiposFigura: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER install, for the main carta porte procedure. Here the checked name
        ''' is in mixed case, USP_CP_FK_CartaPorte, while its siblings use upper case.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_CartaPorte()
            Try
                Dim SQL As String
                If Not SqlHelper.StoreProcedureExists("USP_CP_FK_CartaPorte") Then
                    SQL = My.Resources.USP_CP_FK_CartaPorte.Replace("<CREATEALTER>", "CREATE")
                Else
                    SQL = My.Resources.USP_CP_FK_CartaPorte.Replace("<CREATEALTER>", "ALTER")
                End If
                SqlHelper.ExecuteNonQuery(SQL, Me.ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_CartaPorte: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER install, for the autotransporte header procedure.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_Autotransporte()
            Try
                Dim SQL As String
                If Not SqlHelper.StoreProcedureExists("USP_CP_FK_AUTOTRANSPORTE") Then
                    SQL = My.Resources.USP_CP_FK_AUTOTRANSPORTE.Replace("<CREATEALTER>", "CREATE")
                Else
                    SQL = My.Resources.USP_CP_FK_AUTOTRANSPORTE.Replace("<CREATEALTER>", "ALTER")
                End If
                SqlHelper.ExecuteNonQuery(SQL, Me.ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Autotransporte: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER install, for the autotransporte detail procedure.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_AutotransporteDet()
            Try
                Dim SQL As String
                If Not SqlHelper.StoreProcedureExists("USP_CP_FK_AUTOTRANSPORTEDET") Then
                    SQL = My.Resources.USP_CP_FK_AUTOTRANSPORTEDET.Replace("<CREATEALTER>", "CREATE")
                Else
                    SQL = My.Resources.USP_CP_FK_AUTOTRANSPORTEDET.Replace("<CREATEALTER>", "ALTER")
                End If
                SqlHelper.ExecuteNonQuery(SQL, Me.ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_AutotransporteDet: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER install for USP_CP_GETCOMPROBANTE. Its error text is labelled
        ''' CrateProcedure_USP_CP_GETCOMPROBANTE, so search logs by that label rather than by the
        ''' method name.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_GETCOMPROBANTE()
            Try
                Dim SQL As String
                If Not SqlHelper.StoreProcedureExists("USP_CP_GETCOMPROBANTE") Then
                    SQL = My.Resources.USP_CP_GETCOMPROBANTE.Replace("<CREATEALTER>", "CREATE")
                Else
                    SQL = My.Resources.USP_CP_GETCOMPROBANTE.Replace("<CREATEALTER>", "ALTER")
                End If
                SqlHelper.ExecuteNonQuery(SQL, Me.ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("CrateProcedure_USP_CP_GETCOMPROBANTE: {0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' Same CREATE or ALTER install, but the procedure checked and installed is
        ''' USP_CP_FK_GetDomicilio, not a name matching the method.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_RPT_CP_GETDOMICILIO()
            Try
                Dim SQL As String
                If Not SqlHelper.StoreProcedureExists("USP_CP_FK_GetDomicilio") Then
                    SQL = My.Resources.USP_CP_FK_GetDomicilio.Replace("<CREATEALTER>", "CREATE")
                Else
                    SQL = My.Resources.USP_CP_FK_GetDomicilio.Replace("<CREATEALTER>", "ALTER")
                End If
                SqlHelper.ExecuteNonQuery(SQL, Me.ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_RPT_CP_GETDOMICILIO: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER install for usp_RPT_CP_Retenciones. Errors are labelled
        ''' CrateProcedure_USP_RPT_CP_Retenciones.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_RPT_CP_Retenciones()
            Try
                Dim SQL As String
                If Not SqlHelper.StoreProcedureExists("usp_RPT_CP_Retenciones") Then
                    SQL = My.Resources.usp_RPT_CP_Retenciones.Replace("<CREATEALTER>", "CREATE")
                Else
                    SQL = My.Resources.usp_RPT_CP_Retenciones.Replace("<CREATEALTER>", "ALTER")
                End If
                SqlHelper.ExecuteNonQuery(SQL, Me.ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("CrateProcedure_USP_RPT_CP_Retenciones: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Create-only install. The script runs as is, with no CREATE or ALTER token, and only when
        ''' GetFolAct is absent, so an existing version is never updated by this method.
        ''' </summary>
        Public Sub CreateProcedure_GetFolAct()
            Try
                If Not SqlHelper.StoreProcedureExists("GetFolAct") Then
                    SqlHelper.ExecuteNonQuery(My.Resources.dbo_GetFolAct, Me.ConnectionString)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("CreateProcedure_GetFolAct: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Create-only install of usp_CopyOperation. CopyAndCreateOperationFromCartaPorte needs
        ''' this procedure, so this must have run on the system database before a copy is attempted.
        ''' </summary>
        Public Sub CreateProcedure_CopyOperation()
            Try
                If Not SqlHelper.StoreProcedureExists("usp_CopyOperation") Then
                    SqlHelper.ExecuteNonQuery(My.Resources.usp_CopyOperation, Me.ConnectionString)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("CreateProcedure_CopyOperation: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Reloads the comprobante from its id, book and series, then asks usp_CopyOperation to
        ''' duplicate the operation it points to, recording the current user's login. It returns
        ''' True unless the copy reports a syntax error or something throws. Errors are written to
        ''' the console and rethrown under a CopyAndCreateOperationFromComprobante label.
        ''' </summary>
        Public Function CopyAndCreateOperationFromCartaPorte(ComprobanteId As Integer, ComprobanteBookId As Integer, SerieName As String) As Boolean
            Try
                Dim ComprobanteBAL As New CLS_ComprobanteBAL
                Dim ComprobanteInfo As New CLS_ComprobanteInfo

                ComprobanteInfo.Id = ComprobanteId
                ComprobanteInfo.ComprobanteBookId = ComprobanteBookId
                ComprobanteInfo.FolioSeries = SerieName
                ' The shared-layer lookup replaces ComprobanteInfo entirely, so only the returned
                ' object's operation book and id feed the procedure call.
                ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)

                Dim Hashtable As New Hashtable
                Hashtable.Add("@OperacionBookId", ComprobanteInfo.OperationBookId)
                Hashtable.Add("@OperacionId", ComprobanteInfo.OperationId)
                Hashtable.Add("@Usr", gUsuario.Login)

                ' Runs on the system connection with a timeout argument of 15 * 60, that is 900,
                ' which leaves room for large operations to copy.
                Dim DataTable As DataTable = SqlHelper.GetTableFromStoredProcedure("usp_CopyOperation", Hashtable, CONFIG.SystemConnectionString, 15 * 60)

                ' A failure is only recognized when the first column of the first row contains
                ' "Incorrect syntax near". An empty result or any other text counts as success.
                If DataTable.Rows.Count > 0 AndAlso DataTable.Rows(0).ItemArray(0).ToString.Contains("Incorrect syntax near") Then
                    Throw New Exception("No se realizo la copia de la pre-factura.")
                End If

                Return True
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_ComprobanteBAL.CopyAndCreateOperationFromComprobante: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' Delegates to the current DAL field, so the same instance rules as Save apply.
        ''' </summary>
        Public Function GetComprobanteBySerieFolioCP(SerieName As String, FolioNumber As String) As CLS_ComprobanteInfo
            Return m_ComprobanteCartaPorte_DAL.GetComprobanteBySerieFolioCP(SerieName, FolioNumber)
        End Function

        ''' <summary>
        ''' Cancela un CFDI y actualiza el estatus de cancelación de la operación y del comprobante
        ''' </summary>
        Public Function CancelaComprobante(ComprobanteInfo As CLS_ComprobanteInfo, Motivo As String, Optional FolioSustitucion As String = "", Optional EsPago As Boolean = False) As Integer
            ' Stays 0 unless a branch sets it. A configuration outside CFD, CFDI and CFDI33
            ' returns 0, and the Finally block then records 0 > 0, that is False, in
            ' CanceloDocumento.
            Dim Resultado As Integer

            Try
                If ComprobanteInfo Is Nothing Then
                    Throw New Exception("No se encontró la factura que intenta cancelar.")
                Else

                    ' Obteniendo la información general de Carta Porte
                    Dim GeneralConfigCPBAL = New CLS_GeneralConfig_BAL With {.ConnectionString = ConnectionString}
                    ' Two configurations are loaded: the carta porte one decides version, PAC and
                    ' production mode, and the invoicing one decides PDF storage in the database.
                    Dim GeneralConfigCPInfo As CartaPorteCore.EntityObjects.CLS_GeneralConfig_Info = GeneralConfigCPBAL.GetGeneralConfig()

                    'Obtiene la configuracion general de facturak
                    Dim GeneralConfigurationBAL = New CLS_GeneralConfigBAL With {.ConnectionString = Me.ConnectionString}
                    Dim GeneralConfigurationInfo As CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = GeneralConfigurationBAL.LoadGeneralConfiguracion()

                    Dim IsReceived As Boolean = IsInvoiceReceived(ComprobanteInfo.OperationBookId)
                    If GeneralConfigCPInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD OrElse GeneralConfigCPInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI OrElse GeneralConfigCPInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        Dim ComprobanteCancelledWithError As Boolean = False

                        Try
                            Dim cancelacionExitosa As Boolean = False
                            ' The PAC is not contacted for received invoices, for comprobantes
                            ' without a UUID, or in non-production mode without IntegralTest. In
                            ' those cases the comprobante is marked cancelled only in the local
                            ' system.
                            If (IsReceived) OrElse String.IsNullOrWhiteSpace(ComprobanteInfo.UUID) OrElse (Not GeneralConfigCPInfo.EnProduccion AndAlso Not IntegralTest) Then
                                cancelacionExitosa = True
                            Else

                                ' CancelaCFDI updates ComprobanteInfo in place, setting
                                ' isCancelledSAT and EstatusCancelacion among others, so success
                                ' is read from that flag after the call.
                                CancelaCFDI(ComprobanteInfo, GeneralConfigCPInfo, Motivo, FolioSustitucion, False)
                                cancelacionExitosa = ComprobanteInfo.isCancelledSAT
                            End If

                            If cancelacionExitosa Then
                                Resultado = 1
                                Dim SerieFacturak As New CLS_SerieBAL
                                ' Received invoices always use the "Recibidas" series for the
                                ' operation lookup, and issued ones use their own FolioSeries.
                                Dim Serie As CLS_SerieInfo = (If(IsReceived, SerieFacturak.GetSeriesBySerie("Recibidas"), SerieFacturak.GetSeriesBySerie(ComprobanteInfo.FolioSeries)))
                                ComprobanteFacturakBAL = New CLS_ComprobanteBAL()


                                Dim OperacionBAL As New CLS_OperacionDAO
                                ' For payments with no linked operation, the operation id is
                                ' recovered from the policy through the folio and UUID before the
                                ' lookup, so the right operation gets marked cancelled.
                                If EsPago AndAlso ComprobanteInfo.OperationId <= 0 Then
                                    ComprobanteInfo.OperationId = ComprobanteFacturakBAL.GetOperationIdByPoliza(ComprobanteInfo.FolioNumber, ComprobanteInfo.UUID, Serie, OperacionBAL)
                                End If
                                Dim Op As CLS_OperacionInfo = OperacionBAL.GetOperacionByComprobante(Serie, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                                If Op IsNot Nothing Then
                                    Op.IsCancelled = True
                                    Op.CancelledOn = Now
                                    OperacionBAL.UpdateStatusCancelado(Op)
                                End If

                                ' Replaces the DAO field with one bound to this instance's
                                ' ConnectionString, which all status writes below use.
                                m_ComprobanteDAO = New CLS_ComprobanteDAO With {.ConnectionString = Me.ConnectionString}
                                ComprobanteInfo.IsCancelled = True
                                ComprobanteInfo.CancelledOn = Now
                                ComprobanteInfo.SendToHub = False
                                ' When PDFs are kept in the database, the stored path is cleared
                                ' and the PDFFile attachment of this comprobante ("E" record) is
                                ' deleted, so the cancelled document keeps no PDF.
                                If GeneralConfigurationInfo.SavePDFInDB Then
                                    ComprobanteInfo.PDFFile = String.Empty
                                End If
                                Dim FileFieldAttachmentBAL As New CLS_FileFieldAttachmentBAL
                                If GeneralConfigurationInfo.SavePDFInDB Then
                                    FileFieldAttachmentBAL.DeleteFile(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile")
                                End If
                                ' Outside production, a comprobante with no cancellation status
                                ' gets Cancelado, so test cancellations show a final status even
                                ' though the PAC reported nothing.
                                If ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno AndAlso Not GeneralConfigCPInfo.EnProduccion Then
                                    ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                                End If
                                m_ComprobanteDAO.UpdateStatusCancelado(ComprobanteInfo)

                                ' Trace of a non-production, non-IntegralTest cancellation.
                                ' Resultado is already 1 and the comprobante is saved as
                                ' cancelled. A payment returns 0 here, and Finally stores False.
                                ' Any other document throws. The flag set just above keeps
                                ' Resultado at 1 in the Catch, so the caller gets the exception,
                                ' and Finally still stores True, which makes the next SendByMail
                                ' use the cancellation template.
                                If Not GeneralConfigCPInfo.EnProduccion AndAlso Not IntegralTest Then
                                    ComprobanteCancelledWithError = True
                                    If EsPago Then
                                        Return 0
                                    Else
                                        Throw New Exception("El proyecto está configurado en modo Prueba la cancelación solo se realiza en el Sistema.")
                                    End If
                                End If

                                ' Only SAT-confirmed cancellations reach the operation's SAT
                                ' fields, the comprobante's SAT status, the invoice control record
                                ' and the remote notice. The notice is sent only if the control
                                ' record was deleted.
                                If ComprobanteInfo.isCancelledSAT Then
                                    Op.IsCancelledonSAT = ComprobanteInfo.isCancelledSAT
                                    Op.CancelledOnSAT = ComprobanteInfo.CancelledOnSAT
                                    OperacionBAL.UpdateStatusCanceladoOnSATCFDI(Op)

                                    m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)

                                    Dim InvoiceControlBAL As New CLS_InvoiceControlBAL
                                    If InvoiceControlBAL.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC) Then
                                        Dim FacturakServiceProxy As New CLS_FacturakServiceProxy
                                        FacturakServiceProxy.CancelaCFDI(ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID)
                                    End If
                                End If
                            Else
                                ' A failed PAC cancellation still persists the comprobante's SAT
                                ' status fields, so whatever CancelaCFDI recorded, such as a
                                ' pending or rejected state, is saved.
                                Resultado = -1
                                m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)
                            End If
                        Catch ex As Exception
                            ' Any failure other than the test-mode exit forces -1. The message is
                            ' wrapped as a failure to cancel with the SAT, so callers receive the
                            ' exception, and Finally records CanceloDocumento from the final
                            ' Resultado.
                            If Not ComprobanteCancelledWithError Then
                                Resultado = -1
                            End If
                            Throw New Exception(String.Format("No fue posible cancelar el CFDI directamente con el SAT. {0}", ex.Message))
                        End Try

                    End If

                End If
                Return Resultado
            Catch ex As Exception
                Throw ex
            Finally
                ' Runs on every exit, including thrown exceptions, so CanceloDocumento always
                ' reflects the last Resultado: True only for 1. The Boolean goes through the
                ' String property before it reaches the Shared field.
                CanceloDocumento = Resultado > 0
            End Try
        End Function

        ''' <summary>
        ''' Retries the SAT cancellation of a comprobante that was already cancelled locally. It
        ''' returns 1 when the SAT confirms, -1 when it does not, and 0 for payments without a UUID
        ''' or in test mode. Unlike CancelaComprobante, it never marks the operation itself as
        ''' cancelled; it only updates the SAT fields.
        ''' </summary>
        Public Function CancelaCFDIRetry(ComprobanteInfo As CLS_ComprobanteInfo, motive As String, Optional substitutionUUID As String = "", Optional EsPago As Boolean = False) As Integer
            ' Created without a connection string, unlike the CancelaComprobante path, so the
            ' configuration comes from whatever default the configuration object uses.
            Dim GeneralConfigurationBAL = New CLS_GeneralConfig_BAL
            Dim GeneralConfigurationInfo As CartaPorteCore.EntityObjects.CLS_GeneralConfig_Info = GeneralConfigurationBAL.GetGeneralConfig()
            Dim CancelStatus As Integer
            If GeneralConfigurationInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD OrElse
                GeneralConfigurationInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI OrElse
                GeneralConfigurationInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                Dim estaCancelado As Boolean = False

                Try

                    ' A payment without a UUID was never stamped, so the method returns 0 without
                    ' calling the PAC.
                    If EsPago AndAlso String.IsNullOrEmpty(ComprobanteInfo.UUID) Then
                        Return 0
                    End If

                    CancelaCFDI(ComprobanteInfo, GeneralConfigurationInfo, motive, substitutionUUID)

                    If ComprobanteInfo.isCancelledSAT Then
                        CancelStatus = 1
                        ' Sets the Shared flag as soon as the SAT confirms, before any database
                        ' writes, so a later exception still leaves it True for the next
                        ' SendByMail.
                        CanceloDocumento = CStr(True)

                        If ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno AndAlso Not GeneralConfigurationInfo.EnProduccion Then
                            ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                        End If
                        ' Persists the SAT status right away. It is written again further down
                        ' with fresh timestamps once the operation is updated.
                        m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)

                        ' Same test-mode exit as in CancelaComprobante: payments return 0 and
                        ' other documents throw, after the SAT status has already been saved.
                        If Not GeneralConfigurationInfo.EnProduccion AndAlso Not Me.IntegralTest Then
                            estaCancelado = True
                            If EsPago Then
                                Return 0
                            Else
                                Throw New Exception("El proyecto está configurado en modo Prueba la cancelación solo se realiza en el Sistema.")
                            End If
                        End If

                        If ComprobanteInfo.isCancelledSAT Then

                            Dim Serie As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                            ComprobanteFacturakBAL = New CLS_ComprobanteBAL()
                            Dim OperacionBAL As New CLS_OperacionDAO()
                            ' For payments, the operation id is always recovered from the policy
                            ' here, even when one was already set, while CancelaComprobante does
                            ' so only when the id is zero or negative.
                            If EsPago Then
                                ComprobanteInfo.OperationId = ComprobanteFacturakBAL.GetOperationIdByPoliza(ComprobanteInfo.FolioNumber, ComprobanteInfo.UUID, Serie, OperacionBAL)
                            End If
                            Dim Op As CLS_OperacionInfo = OperacionBAL.GetOperacionByComprobante(Serie, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)

                            If Op IsNot Nothing Then
                                Op.IsCancelledonSAT = True
                                Op.CancelledOnSAT = Now
                                OperacionBAL.UpdateStatusCanceladoOnSATCFDI(Op)
                            End If

                            ' Overwrites CancelledOnSAT with the current time, replacing any value
                            ' CancelaCFDI returned, before the second status write.
                            ComprobanteInfo.isCancelledSAT = True
                            ComprobanteInfo.CancelledOnSAT = Now
                            m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)
                            Dim InvoiceControlBAL As CLS_InvoiceControlBAL = New CLS_InvoiceControlBAL()
                            If InvoiceControlBAL.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC) Then
                                Dim FacturakServiceProxy As CLS_FacturakServiceProxy = New CLS_FacturakServiceProxy()
                                FacturakServiceProxy.CancelaCFDI(ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID)
                            End If
                        End If


                    Else
                        ' No SAT confirmation: the status fields from CancelaCFDI are saved, and
                        ' -1 is returned without touching the operation or the invoice control
                        ' record.
                        CancelStatus = -1
                        m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)
                    End If
                    Return CancelStatus
                Catch ex As Exception
                    If Not estaCancelado Then
                        CancelStatus = -1
                    End If
                    Throw New Exception(String.Format("No fue posible cancelar el CFDI directamente con el SAT. {0}.", ex.Message))
                End Try
            Else
                ' Only CFD, CFDI and CFDI33 configurations can cancel through the PAC. Any other
                ' version throws this message instead of returning.
                Throw New Exception("Configuración general de Facturak está marcada como CFDs.")
            End If
        End Function

        ''' <summary>
        ''' Sends one cancellation request to the configured PAC, then queries the CFDI status and
        ''' records the outcome inside a transaction. The transaction locks the CANC and CONS series
        ''' so folio numbering stays sequential. ComprobanteInfo is updated in place with the
        ''' receipt, status and cancellation folio. The method returns the receipt XML, or throws
        ''' when the document cannot be cancelled or any step fails.
        ''' </summary>
        Public Function CancelaCFDI(ByRef ComprobanteInfo As CLS_ComprobanteInfo, GeneralConfigCPInfo As CartaPorteCore.EntityObjects.CLS_GeneralConfig_Info, Motivo As String, Optional FolioSustitucion As String = "", Optional EsNomina As Boolean = False) As String
            Dim Result As String = String.Empty
            Dim tr As CLS_SqlCommandWithTransaction = Nothing
            Try
                ' Preconditions come first, before any database work: a motive is mandatory, and
                ' motive "01" also requires a replacement folio.
                If String.IsNullOrEmpty(Motivo) Then
                    Throw New Exception("Se debe especificar el motivo de la cancelación")
                End If

                If Motivo.Equals("01") AndAlso String.IsNullOrEmpty(FolioSustitucion) Then
                    Throw New Exception("Se debe especificar el folio de sustitución cuando el motivo de cancelacion es 01 (Comprobante emitido con errores con relación)")
                End If

                Dim serieCancel As String = "CANC"

                ' Callers may pass Nothing. The configuration is then loaded here, and the method
                ' throws if it is still missing, since the PAC choice and production mode come
                ' from it.
                If GeneralConfigCPInfo Is Nothing Then
                    Dim ConfigCPBAL As New CLS_GeneralConfig_BAL
                    GeneralConfigCPInfo = ConfigCPBAL.GetGeneralConfig()
                End If

                If GeneralConfigCPInfo Is Nothing Then
                    Throw New Exception("No fue posible cargar la configuración general.")
                End If

                Dim companiaBal As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                Dim Compania = companiaBal.GetCompaniaInfo()

                ' Obtener el certificado Activo 
                Dim CertificadoBAL As New CLS_CertificadoBAL
                ' The certificate active at this moment signs the request, so a cancellation after
                ' the certificate has expired uses whichever one is active now.
                Dim CertificadoInfo As CLS_CertificadoInfo = CertificadoBAL.GetCertificadoActivo(Now)

                Dim ConfigPacBal As New CLS_ConfiguracionPacBAL
                Dim PACConfigInfo As CLS_ConfiguracionPacInfo = ConfigPacBal.GetConfiguracionPAC()

                Dim SerieBal As New CLS_SerieBAL
                Dim OperacionBAL As New CLS_OperacionDAO
                Dim OperacionInfo As CLS_OperacionInfo = Nothing
                ' Payroll cancellations skip the operation lookup, so they have no recipient email
                ' from an operation and no pending-cancellation record later on.
                If Not EsNomina Then
                    OperacionInfo = OperacionBAL.GetOperacionByComprobante(SerieBal.GetSerie(ComprobanteInfo.SerieId), ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                End If

                Dim EmailFromAddress As String = String.Empty
                Dim clientConfigurationBal = New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
                Dim estConfingInfo As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = clientConfigurationBal.GetConfig()
                If Not estConfingInfo Is Nothing Then
                    EmailFromAddress = estConfingInfo.SmtpLogin
                End If

                ' Sender address: the SMTP login from the client configuration, or a fixed
                ' fallback address when that is blank.
                If String.IsNullOrWhiteSpace(EmailFromAddress) Then
                    EmailFromAddress = "facturas@remitente.example"
                End If

                Dim MensajeEmail As String = String.Empty
                If OperacionInfo IsNot Nothing Then
                    MensajeEmail = OperacionInfo.Receptor.Email
                End If

                ' The recipient falls back to the sender when the operation has no receptor email,
                ' so the PAC call always gets a non-blank address.
                If String.IsNullOrWhiteSpace(MensajeEmail) Then
                    MensajeEmail = EmailFromAddress
                End If

                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
                ' Only the first letter of the type's enum name, in upper case, is sent to the
                ' PAC. A type named Ingreso, for example, is sent as "I". An empty name would make
                ' Substring throw.
                Dim TipoComprobante As String = TipoComprobanteInfo.TipoCfd.ToString().Substring(0, 1).ToUpper()

                ' From here to the commit, every series read and lock runs in this transaction.
                ' The Catch rolls it back, so a failure leaves no folio consumed.
                tr = New CLS_SqlCommandWithTransaction(Me.ConnectionString)
                ' Si es necesario insertar un registro de control de cancelacion
                ' El registro de control se crea inmediatamente en esta transaccion
                Dim SerieCFDCANC As CLS_SerieInfo = SerieBal.GetSeriesBySerieWithTransact(serieCancel, tr)

                If SerieCFDCANC Is Nothing Then
                    Throw New Exception(String.Format("No se encontró la Serie para cancelaciones: {0}", serieCancel))
                End If
                ' Locks the CANC series row so that concurrent cancellations wait on each other
                ' and cannot draw the same next folio.
                MOD_Funciones.LockBookByUpdate(CLS_SerieDAO.BookName, SerieCFDCANC.Id, tr)

                Dim Serie As CLS_SerieInfo = SerieBal.GetSeriesBySerieWithTransact("CONS", tr)
                If Serie Is Nothing Then
                    Throw New Exception(String.Format("No se encontró la Serie para consultas de Estatus de cancelación: {0}", "CONS"))
                End If
                ' The CONS series is locked too, because cancellations that did not complete take
                ' their folio from it further down.
                MOD_Funciones.LockBookByUpdate(CLS_SerieDAO.BookName, Serie.Id, tr)

                Dim FoliosCBAL As CLS_FoliosControlBAL = New CLS_FoliosControlBAL With {.ConnectionString = Me.ConnectionString}
                Dim Folios As CLS_FoliosControlInfo
                ' Folio quota is checked only for CFDI33. The test uses "greater than", so with
                ' 100 purchased, 100 consumed still passes and 101 throws.
                If GeneralConfigCPInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                    ' Bloquear el consumo de folios 
                    Folios = FoliosCBAL.GetFoliosControl(tr)
                    If Folios Is Nothing OrElse Folios.FolioConsumidos > Folios.FoliosComprados Then
                        Throw New Exception("No hay folios disponibles. Favor de verificar.")
                    End If
                End If


                Dim FacturaHandler As New FacturaHandler
                Dim Status As FacturaHandler.CfdiStatusInfo = Nothing


                ' The PAC and the status query need the total in the original currency. For a
                ' non-MXN document with a Paridad of 20 and a stored Total of 2000, the value sent
                ' is 100. A zero Paridad leaves the total unchanged.
                Dim Total As Double = CDbl(ComprobanteInfo.Total)
                If String.Compare(ComprobanteInfo.Moneda, "MXN", True) <> 0 AndAlso ComprobanteInfo.Paridad <> 0 Then
                    Total = CDbl(ComprobanteInfo.Total / ComprobanteInfo.Paridad)
                End If

                Dim CfdiStatusInfo As CLS_CfdiStatusInfo

                ' The request format depends on the configured PSE. The first group uses the
                ' invoicing configuration's user and password with the PFX certificate. NAMPAC
                ' uses the key and certificate bytes in Base64 for CFDI33 and the PFX form
                ' otherwise. The last group uses the PFX form. For PSE values outside these cases,
                ' Status stays Nothing.
                Select Case (GeneralConfigCPInfo.PSECFDI)
                    Case CLS_GeneralConfigInfo.ePSECFDI.Edicom, CLS_GeneralConfigInfo.ePSECFDI.Gigam
                        ' Obtener los datos generales PAC e información general  
                        Dim GeneralConfigurationBAL = New CLS_GeneralConfigBAL With {.ConnectionString = Me.ConnectionString}
                        Dim GeneralConfigurationInfo As CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = GeneralConfigurationBAL.LoadGeneralConfiguracion()
                        Status = FacturaHandler.EdicomCancelaCFDI(GeneralConfigCPInfo.EnProduccion, GeneralConfigurationInfo.UserName, GeneralConfigurationInfo.Password,
                                                                    ComprobanteInfo.EmisorRFC, ComprobanteInfo.ReceptorRfc, ComprobanteInfo.UUID, Total,
                                                                    CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, Motivo, FolioSustitucion)
                    Case CLS_GeneralConfigInfo.ePSECFDI.NAMPAC
                        If GeneralConfigCPInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                            ' The schema label is "reten1.0" for withholding documents, and for
                            ' the rest it is "cfdi" followed by the comprobante version, for
                            ' example "cfdi4.0" when the version is 4.0.
                            Dim schema As String = If(TipoComprobanteInfo.IsRetencion, "reten1.0", $"cfdi{ComprobanteInfo.Version}")

                            Status = FacturaHandler.ComercioDigitalCancelaCFDI33(GeneralConfigCPInfo.EnProduccion, PACConfigInfo.Usuario, PACConfigInfo.Password,
                                                                             schema, ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID,
                                                                             CertificadoInfo.Password, Convert.ToBase64String(CertificadoInfo.KeyFileBytes),
                                                                             Convert.ToBase64String(CertificadoInfo.CetificateFileBytes),
                                                                             EmailFromAddress, MensajeEmail, ComprobanteInfo.ReceptorRfc, Total, TipoComprobante)
                        Else
                            Status = FacturaHandler.InvoiceOneCancelaCFDI(GeneralConfigCPInfo.EnProduccion, PACConfigInfo.Usuario, PACConfigInfo.Password, ComprobanteInfo.EmisorRFC, ComprobanteInfo.ReceptorRfc, Total, ComprobanteInfo.UUID, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, Motivo, FolioSustitucion)
                        End If
                    Case CLS_GeneralConfigInfo.ePSECFDI.ServiSigno0330, CLS_GeneralConfigInfo.ePSECFDI.SISA,
                            CLS_GeneralConfigInfo.ePSECFDI.MicroSip, CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                        Status = FacturaHandler.InvoiceOneCancelaCFDI(GeneralConfigCPInfo.EnProduccion, PACConfigInfo.Usuario, PACConfigInfo.Password, ComprobanteInfo.EmisorRFC, ComprobanteInfo.ReceptorRfc, Total, ComprobanteInfo.UUID, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, Motivo, FolioSustitucion)
                End Select

                ComprobanteFacturakBAL = New CLS_ComprobanteBAL()
                ' The status query runs after the request, whether or not a PAC call was made, and
                ' its answer is what decides whether the document is cancellable and what
                ' EstatusCancelacion becomes.
                CfdiStatusInfo = CLS_ComprobanteBAL.GetCfdiStatus(ComprobanteInfo.EmisorRFC, ComprobanteInfo.ReceptorRfc, Total, ComprobanteInfo.UUID)

                ' The PAC response gets the receipt copied into the comprobante, and its status
                ' fields are overwritten by the values from the query above, so later steps see
                ' the query's view.
                If Status IsNot Nothing Then
                    If Not String.IsNullOrWhiteSpace(Status.AcuseXml) Then
                        ComprobanteInfo.AcuseCancelado = Status.AcuseXml
                    End If

                    If CfdiStatusInfo IsNot Nothing Then
                        Status.CodigoEstatus = CfdiStatusInfo.CodigoEstatus
                        Status.EsCancelable = CfdiStatusInfo.EsCancelable
                        Status.Estatus = CfdiStatusInfo.Estado
                        Status.EstatusCancelacion = CfdiStatusInfo.EstatusCancelacion
                    End If
                End If

                ' Defaults to cancellable. It becomes False only when a status answer exists and
                ' maps to NO_CANCELABLE. That raises the exception only after the commit, so the
                ' pending record below is still saved.
                Dim Cancelable As Boolean = True
                If CfdiStatusInfo IsNot Nothing Then
                    If CLS_CancelacionCFDI.GetEnumEsCancelable(CfdiStatusInfo.EsCancelable) = CLS_ComprobanteInfo.eEsCancelable.NO_CANCELABLE Then
                        Cancelable = False
                    End If
                    ' Applies the status to ComprobanteInfo. This runs only when the status query
                    ' answered, and otherwise EstatusCancelacion keeps its prior value.
                    ComprobanteFacturakBAL.SetComprobanteEstatusCancelacion(ComprobanteInfo, Status, GeneralConfigCPInfo.PSECFDI)
                End If
                Dim Folio As Long
                ' A cancelled status reuses an existing cancellation folio, or else takes the CANC
                ' series' next folio, and records which PAC handled it. Any other status draws the
                ' next CONS folio for a status inquiry. For example, FolioCancelacion 0 with
                ' CANC's next folio at 57 stores 57.
                If CLS_CancelacionCFDI.IsCancelled(ComprobanteInfo.EstatusCancelacion) Then
                    Serie = SerieBal.GetSerieFolio(serieCancel, ComprobanteInfo.FolioCancelacion, tr, False)

                    Folio = If(ComprobanteInfo.FolioCancelacion > 0, ComprobanteInfo.FolioCancelacion, Serie.NextFolio)
                    ComprobanteInfo.FolioCancelacion = Folio
                    ' The PAC name from the response is parsed into the PSECFDICAN enum by name. A
                    ' name that does not match an enum member leaves no valid PAC recorded.
                    If Status IsNot Nothing Then [Enum].TryParse(Of CLS_GeneralConfigInfo.ePSECFDI)(Status.PAC, ComprobanteInfo.PSECFDICAN)
                Else
                    Serie = SerieBal.GetSerieFolio("CONS", 0, tr, False)
                    Folio = Serie.NextFolio
                End If
                If Not EsNomina Then
                    ' Writes the pending-cancellation record with the chosen series and folio
                    ' inside the same transaction, so the folio and its record are committed
                    ' together.
                    ComprobanteFacturakBAL.RegistrarCancelacionPendiente(ComprobanteInfo, EmailFromAddress, MensajeEmail, TipoComprobante, OperacionInfo, Status, Serie, Folio, Motivo, FolioSustitucion)
                End If

                tr.CommitTransaction()
                tr.Dispose()

                ' Cleared after commit so the Catch and Finally blocks neither roll back nor
                ' dispose an already committed transaction.
                tr = Nothing

                ' This check comes after the commit, so the status and pending record of a
                ' non-cancellable document are still stored when the exception is thrown.
                If Not Cancelable Then
                    Throw New Exception(String.Format("El comprobante Serie: {0} Folio: {1} No es cancelable. Primero cancele los documentos relacionados.", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber))
                End If

                Result = ComprobanteInfo.AcuseCancelado
            Catch ex As Exception
                If tr IsNot Nothing Then
                    tr.RollBackTransaction()
                End If
                Throw New Exception(String.Format("CancelaCFDI: {0}", ex.Message))
            Finally
                If tr IsNot Nothing Then
                    tr.Dispose()
                End If
            End Try

            Return Result
        End Function

        ''' <summary>
        ''' A comprobante counts as received only when its operation book is named exactly
        ''' eFact_SRecibidas09. The comparison is case-sensitive and any other book returns False.
        ''' </summary>
        Public Function IsInvoiceReceived(OperationBookId As Integer) As Boolean
            Try
                Dim BookBalance As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}
                Dim BookName As String = BookBalance.GetBookName(OperationBookId)
                Return BookName = "eFact_SRecibidas09"
            Catch ex As Exception
                Throw New Exception(String.Format("IsInvoiceReceived:  {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Builds and sends one comprobante email. It chooses a template (the cancellation request
        ''' template while m_CanceloDocumento is set), writes the XML, the cancellation receipt, the
        ''' PDF and an optional extra report to the temp folder, mails them, stores the PDF when
        ''' configured, and marks the comprobante as sent. It returns 1 on success or throws a
        ''' specific message for missing configuration.
        ''' </summary>
        Public Function SendByMail(ComprobanteInfo As CLS_ComprobanteInfo, GeneralCfg As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo, PrintTemplateInfo As CLS_PrintTemplateInfo, ConnectionInfo As CLS_DatabaseConnectionInfo) As Integer
            ' Created before the Try so that both the Catch and the Finally can close and dispose
            ' it. On failure both run, so it is closed and disposed twice.
            Dim rpt As New ReportDocument
            Dim Resultado As Integer

            Try
                Dim DA As New DiskFileDestinationOptions
                Dim ds As DataSet = Nothing
                Dim ThisSubject As String = ""
                Dim ThisBody As String = ""
                Dim fileName As String = ""
                Dim fileName2 As String = ""
                Dim fileNameAcuse As String = ""
                Dim reportPath As String

                Dim MailTemplateBAL As New CLS_MailTemplateBAL With {.ConnectionString = Me.ConnectionString}

                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                TipoComprobanteBAL.ConnectionString = Me.ConnectionString
                Dim Serie As CLS_SerieInfo = (New CLS_SerieBAL With {.ConnectionString = Me.ConnectionString}).GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                ComprobanteFacturakBAL = New CLS_ComprobanteBAL
                ' This data set feeds the template rules, the variable replacement in file names,
                ' subject and body, and the ClaveCliente lookup, so it must be loaded before any
                ' of them.
                ds = ComprobanteFacturakBAL.GetReportDataSource(ComprobanteInfo, Serie)

                'Si el documento esta cancelado en el SAT
                Dim MailTemplateInfo As CLS_MailTemplateInfo
                Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(Serie.OperationType)
                ' Reads the Shared flag that the cancel methods set. False uses the rule engine's
                ' template, falling back to the template of the series' comprobante type. True
                ' builds a template from the SolicitudCancelacionFactura email template with PDF
                ' and XML attached and plain SMTP delivery.
                If Not m_CanceloDocumento Then
                    Dim EmailEngine As New CLS_EmailRulerBAL
                    MailTemplateInfo = EmailEngine.GetMailTemplateRuler(ComprobanteInfo, Serie, ds)

                    ' si esas iniciales no existen, seleccionamos una plantilla default
                    If MailTemplateInfo Is Nothing Then
                        MailTemplateInfo = MailTemplateBAL.GetMailTemplateByTipoComprobante(TipoComprobanteInfo)
                    End If
                Else
                    Dim EmailTemplate As CLS_EmailTemplateInfo = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate().GetEmailTemplate("SolicitudCancelacionFactura")
                    MailTemplateInfo = New CLS_MailTemplateInfo
                    MailTemplateInfo.Body = EmailTemplate.Body
                    MailTemplateInfo.DisplayName = EmailTemplate.DisplayName
                    MailTemplateInfo.Email = EmailTemplate.EmailSender
                    MailTemplateInfo.Subject = EmailTemplate.Subject
                    MailTemplateInfo.SendPdfFile = True
                    MailTemplateInfo.SendXmlFile = True
                    MailTemplateInfo.SendByWebService = False
                    MailTemplateInfo.SendByOutlook = False
                End If

                ' A caller may omit the client configuration. It is then loaded from the Estuder
                ' connection, since the SMTP settings below come from it.
                If GeneralCfg Is Nothing Then
                    GeneralCfg = (New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration With {.ConnectionString = CONFIG.EstuderConnectionString}).GetConfig()
                End If

                ' The template's sender is always replaced by the SMTP login, so the address check
                ' below validates that login, not the template's own address.
                If MailTemplateInfo IsNot Nothing Then
                    MailTemplateInfo.Email = GeneralCfg.SmtpLogin
                End If

                If MailTemplateInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(MailTemplateInfo.Email) AndAlso CLS_Email.IsValidEmailAddress(MailTemplateInfo.Email) Then
                    If Not String.IsNullOrEmpty(GeneralCfg.SmtpServer) Then
                        If Serie.BookId > 0 Then
                            Dim attachmentList As New List(Of String)
                            If Not System.IO.Directory.Exists(Me.TempDirectory) Then
                                System.IO.Directory.CreateDirectory(Me.TempDirectory)
                            End If

                            ' With a global output format, the file base name is built from the
                            ' data set's variables with invalid characters removed. Otherwise it
                            ' is series plus folio, for example series CP with folio 15 gives CP15
                            ' in the temp folder. Every attachment path below appends an extension
                            ' to this base.
                            If MOD_General.gGeneralConfig IsNot Nothing AndAlso MOD_General.gGeneralConfig.FormatOutputName.Trim <> String.Empty Then
                                fileName = String.Format("{0}{1}", mod_path_(Me.TempDirectory), ComprobanteFacturakBAL.DeleteCharactersFromFile(ComprobanteFacturakBAL.ReplaceVariables(ds, MOD_General.gGeneralConfig.FormatOutputName)))
                            Else
                                fileName = String.Format("{0}{1}{2}", mod_path_(Me.TempDirectory), Serie.Serie.Trim(), ComprobanteInfo.FolioNumber)
                            End If

                            ' The attachment path assumes SaveToFile writes the XML at this base
                            ' name plus ".xml". The cleanup step deletes that same path.
                            If MailTemplateInfo.SendXmlFile Then
                                ' El archivo XML ya se queda almacenado en UploadFiles en FinalizarFactura       
                                If ComprobanteInfo IsNot Nothing Then
                                    CLS_ComprobanteBAL.SaveToFile(ComprobanteInfo, fileName)
                                    attachmentList.Add(String.Format("{0}{1}", fileName, ".xml"))
                                Else
                                    Throw New Exception("Ocurrio un problema al generar el paquete de envio.")
                                End If
                            End If

                            'Genera Acuse de cancelacion
                            Dim GeneralConfigurationBAL As New CLS_GeneralConfigBAL()
                            Dim GeneralConfigurationInfo As CLS_GeneralConfigInfo = GeneralConfigurationBAL.LoadGeneralConfiguracion()
                            If GeneralConfigurationInfo.IsAutoSendAcuse Then

                                If Not System.IO.Directory.Exists(Me.TempDirectory) Then
                                    System.IO.Directory.CreateDirectory(Me.TempDirectory)
                                End If
                                ' The receipt file name adds an AC_ prefix and a yyyyMMddHHmmss
                                ' timestamp, for example AC_CP15_ followed by the time, so
                                ' repeated sends of the same folio do not collide.
                                fileNameAcuse = String.Format("{0}AC_{1}{2}_{3}", mod_path_(Me.TempDirectory), Serie.Serie.Trim(), ComprobanteInfo.FolioNumber, Format(Now, "yyyyMMddHHmmss"))
                                If ComprobanteInfo IsNot Nothing Then

                                    ' A receipt is written only for SAT-cancelled comprobantes
                                    ' that have receipt XML. AcuseCancelado must not be Nothing
                                    ' here, because ToString is called on it.
                                    If ComprobanteInfo.isCancelledSAT AndAlso ComprobanteInfo.AcuseCancelado.ToString().Trim() <> "" Then
                                        CLS_ComprobanteBAL.SaveAcuseCancelacionToFile(ComprobanteInfo, fileNameAcuse)
                                        attachmentList.Add(String.Format("{0}{1}", fileNameAcuse, ".xml"))
                                    End If
                                Else
                                    Throw New Exception("Ocurrio un problema al generar el paquete de envio.")
                                End If
                            End If

                            If MailTemplateInfo.SendPdfFile Then
                                If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                                    ' LookForRPTPublished normally returns only the file name of
                                    ' the cached layout, which is why the temp folder is prefixed
                                    ' here.
                                    reportPath = String.Concat(mod_path_(Me.TempDirectory), LookForRPTPublished(ComprobanteInfo))
                                    rpt.Load(reportPath)

                                    Dim CartaPorteBAL As New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}
                                    If ConnectionInfo IsNot Nothing Then
                                        CartaPorteBAL.LoadQRCodeParameters(rpt, ComprobanteInfo, ConnectionInfo)
                                    Else
                                        CartaPorteBAL.LoadQRCodeParameters(rpt, ComprobanteInfo)
                                    End If

                                    ' Missing values are saved through the shared layer before
                                    ' export, so the report's stored procedures read a complete
                                    ' record.
                                    If ComprobanteFacturakBAL.FaltanValoresEnComprobante(ComprobanteInfo) Then
                                        ComprobanteFacturakBAL.Save(ComprobanteInfo)
                                    End If

                                    ' The report reads QR data from both QR tables. Rows are
                                    ' inserted just before export and deleted right after, so an
                                    ' exception during export leaves them in place.
                                    Dim QRCodeBal1 As New CLS_QRCodeBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                                    QRCodeBal1.BuildAndInsertQRCode(ComprobanteInfo)
                                    Dim QRCodeBal2 As New CLS_CP_QRCode_BAL With {.ConnectionString = CONFIG.SystemConnectionString}
                                    QRCodeBal2.BuildAndInsertQRCode(ComprobanteInfo.ComprobanteBookId, ComprobanteInfo.Id)

                                    ' Seteando la ruta donde se va a generar el PDF
                                    '=====================================================
                                    DA.DiskFileName = String.Format("{0}.pdf", fileName)
                                    ' Seteando la forma en la que se va a generar el archivo
                                    '=====================================================
                                    rpt.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                                    ' The format type is set twice, and the last assignment,
                                    ' PortableDocFormat, is the one in effect at export time.
                                    rpt.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                                    rpt.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions
                                    rpt.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                                    ' Seteando los parametros al reporte principal
                                    '=====================================================
                                    rpt.ExportOptions.DestinationOptions = DA
                                    rpt.Export()
                                    DA = Nothing
                                    QRCodeBal1.DeleteQRCode(ComprobanteInfo)
                                    QRCodeBal2.DeleteQRCode(ComprobanteInfo.ComprobanteBookId, ComprobanteInfo.Id)
                                Else
                                    Throw New Exception("No fue posible obtener la fuente de origen del reporte.")
                                End If
                            End If

                            ' An extra report, a statement named EdoCuenta plus the control
                            ' number, is exported only when the template names one, returns rows
                            ' for @NUMHUESPED with @FOLIO 0, and is a Crystal report with a layout
                            ' path.
                            If MailTemplateInfo.SendIdReport > 0 Then
                                ' Exportar reporte a PDF
                                Dim ReportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                                Dim rInfo As New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
                                rInfo = ReportBal.GetReport(MailTemplateInfo.SendIdReport)

                                Dim MemoryVariables As New Hashtable
                                MemoryVariables.Add("@NUMHUESPED", ComprobanteInfo.NumeroControl.ToString.Trim())
                                MemoryVariables.Add("@FOLIO", 0)

                                Dim dt As DataTable = ReportBal.GetReportTableFromStoredProcedure(rInfo, MemoryVariables)
                                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                                    If ReportBal.IsCrystalReport(MailTemplateInfo.SendIdReport) Then
                                        Dim EdoCuentaReportPath As String = ReportBal.GetRPTFilePath(System.Environment.CurrentDirectory, MailTemplateInfo.SendIdReport)
                                        If EdoCuentaReportPath IsNot Nothing AndAlso EdoCuentaReportPath.Trim() <> "" Then
                                            fileName2 = System.IO.Path.Combine(Me.TempDirectory, String.Format("EdoCuenta_{0}.pdf", ComprobanteInfo.NumeroControl.ToString.Trim))

                                            ' The extra report document is closed and disposed in
                                            ' its own Finally, even when export fails, and is
                                            ' separate from the main rpt.
                                            Dim rpt2 As ReportDocument = Nothing
                                            Try
                                                rpt2 = CLS_ReportBAL.LoadRPT(EdoCuentaReportPath, MemoryVariables)
                                                DA = New DiskFileDestinationOptions
                                                ' Seteando la ruta donde se va a generar el PDF
                                                '=====================================================
                                                DA.DiskFileName = fileName2
                                                ' Seteando la forma en la que se va a generar el archivo
                                                '=====================================================
                                                rpt2.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                                                rpt2.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                                                rpt2.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions
                                                rpt2.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                                                ' Seteando los parametros al reporte principal
                                                '=====================================================
                                                rpt2.ExportOptions.DestinationOptions = DA
                                                rpt2.Export()
                                                DA = Nothing
                                            Finally
                                                If rpt2 IsNot Nothing Then
                                                    rpt2.Close()
                                                    rpt2.Dispose()
                                                End If
                                            End Try
                                        End If
                                    End If
                                End If
                            End If

                            Dim mailadress() As String = ComprobanteInfo.Email.Split(";"c)

                            Dim attachmentsList2 As List(Of String)
                            Dim emailsList As New List(Of String)
                            Dim extraEmails As New List(Of String)
                            Dim extraEmails2 As New List(Of String)

                            ' Obtiene los archivos a mandar por correo 
                            Dim FilesToSend As New List(Of String)

                            If MailTemplateInfo.SendXmlFile Then
                                ' El archivo XML ya se queda almacenado en UploadFiles en FinalizarFactura       
                                FilesToSend.Add(String.Format("{0}{1}", fileName, ".xml"))
                            End If

                            ' The attachment list is rebuilt here from the template flags and
                            ' assumes each file exists. A PDF that was skipped because of an empty
                            ' data set has already thrown above.
                            If MailTemplateInfo.SendPdfFile Then
                                FilesToSend.Add(String.Format("{0}{1}", fileName, ".pdf"))
                            End If

                            If MailTemplateInfo.SendIdReport > 0 Then
                                FilesToSend.Add(String.Format("{0}", fileName2))
                            End If

                            If GeneralConfigurationInfo.IsAutoSendAcuse AndAlso ComprobanteInfo.isCancelledSAT AndAlso ComprobanteInfo.AcuseCancelado.Trim() <> "" Then
                                FilesToSend.Add(String.Format("{0}{1}", fileNameAcuse, ".xml"))
                            End If

                            ' Obteniendo los nombres de archivos adjuntos 
                            attachmentsList2 = FilesToSend

                            ' Agregando a emailsList todos los correos que se obtuvieron y validando que existan
                            emailsList = New List(Of String)
                            ' Each address is trimmed and checked, and invalid entries are
                            ' dropped. With three valid addresses, the first stays the main
                            ' recipient and the other two move to extraEmails2, which becomes
                            ' copies or extra direct recipients depending on the branch below.
                            Dim EmailsArray() As String = ComprobanteInfo.Email.Split(CChar(";"))
                            If EmailsArray IsNot Nothing AndAlso EmailsArray.Length > 0 Then
                                For Each CurrentMail As String In EmailsArray
                                    If CLS_Email.IsValidEmailAddress(CurrentMail.Trim()) Then
                                        emailsList.Add(CurrentMail.Trim())
                                    End If
                                Next
                            End If

                            extraEmails = New List(Of String)
                            extraEmails2 = New List(Of String)
                            If emailsList.Count > 1 Then
                                extraEmails.Add(emailsList(0))
                                For I As Integer = 1 To emailsList.Count - 1
                                    extraEmails2.Add(emailsList(I))
                                Next
                                emailsList.Clear()
                                emailsList.Add(extraEmails(0))
                            End If


                            ThisSubject = ComprobanteFacturakBAL.ReplaceVariables(ds, MailTemplateInfo.Subject)
                            ThisBody = ComprobanteFacturakBAL.ReplaceVariables(ds, MailTemplateInfo.Body)
                            ' The {@UserName} and {@Password} placeholders are filled from the
                            ' contact account of the ClaveCliente when that value is numeric and
                            ' an account exists. Otherwise they are replaced with empty text so no
                            ' raw placeholder reaches the recipient.
                            If ds.Tables("Book_Header").Rows.Count > 0 AndAlso IsNumeric(ds.Tables("Book_Header").Rows(0)("ClaveCliente")) Then
                                Dim enduserBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.EndUser
                                Dim contactuserInfo As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo
                                contactuserInfo = enduserBAL.GetContactInfoByClaveCliente(CType(ds.Tables("Book_Header").Rows(0)("ClaveCliente"), Integer))
                                If Not IsNothing(contactuserInfo) Then
                                    ThisBody = ThisBody.Replace("{@UserName}", contactuserInfo.UserName)
                                    ThisBody = ThisBody.Replace("{@Password}", contactuserInfo.Password)
                                Else
                                    ThisBody = ThisBody.Replace("{@UserName}", "")
                                    ThisBody = ThisBody.Replace("{@Password}", "")
                                End If
                            Else
                                ThisBody = ThisBody.Replace("{@UserName}", "")
                                ThisBody = ThisBody.Replace("{@Password}", "")
                            End If

                            Try

                                ' Delivery routing: Outlook when the template says so; the
                                ' provider-specific sender when the SMTP host is
                                ' smtp.sendgrid.net; otherwise plain SMTP with a footer holding
                                ' the client name and administrator email.
                                If Not MailTemplateInfo.SendByWebService Then
                                    If MailTemplateInfo.SendByOutlook Then
                                        CLS_Email.SendEmailByOutlook(ThisSubject, ThisBody, emailsList, extraEmails2, attachmentsList2)
                                    Else
                                        If GeneralCfg.SmtpServer.ToLower() = "smtp.sendgrid.net" Then
                                            CLS_Email.SendEmailBySendGrid(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass,
                                                                          ThisSubject, ThisBody, MailTemplateInfo.Email, MailTemplateInfo.DisplayName,
                                                                          emailsList, extraEmails2, attachmentsList2)
                                        Else
                                            ' The global configuration is reloaded here and
                                            ' replaces MOD_General.gGeneralConfig for the whole
                                            ' process before SeEnviaCC is read.
                                            MOD_General.gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                                            ' SeEnviaCC True sends the extra addresses as copies.
                                            ' Otherwise they are appended to the direct recipients
                                            ' and sent in one list.
                                            If MOD_General.gGeneralConfig.SeEnviaCC Then

                                                CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass,
                                                              MailTemplateInfo.Email, MailTemplateInfo.DisplayName,
                                                              emailsList, ThisSubject, String.Format("{0} <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>{1} {2}", ThisBody, GeneralCfg.ClientName, GeneralCfg.AdministratorEmail), False, True, attachmentsList2, GeneralCfg.SmtpSSL, extraEmails2)
                                            Else
                                                For Each s3 As String In extraEmails2
                                                    emailsList.Add(s3)
                                                Next

                                                CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass,
                                                              MailTemplateInfo.Email, MailTemplateInfo.DisplayName,
                                                              emailsList, ThisSubject, String.Format("{0} <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>{1} {2}", ThisBody, GeneralCfg.ClientName, GeneralCfg.AdministratorEmail), False, True, attachmentsList2, GeneralCfg.SmtpSSL)
                                            End If
                                        End If
                                    End If
                                Else
                                    ' Envio desde el Web Service
                                    Dim ctWebService As New MinetraToolService.Service1
                                    Dim WebserviceFileName As String = fileName.Substring(InStrRev(fileName, "\"))

                                    If extraEmails2 IsNot Nothing AndAlso extraEmails2.Count > 0 Then
                                        For Each s3 As String In extraEmails2
                                            emailsList.Add(s3)
                                        Next
                                    End If
                                End If

                            Catch ex As Exception
                                ' Send failures are rewrapped with the inner exception's message
                                ' when there is one, so the caller sees the underlying transport
                                ' error text.
                                If ex.InnerException Is Nothing Then
                                    Throw New Exception(String.Format("Problemas al intentar envio de correo. Intente de nuevo por favor: [{0}]", ex.Message))
                                Else
                                    Throw New Exception(String.Format("Problemas al intentar envio de correo. Intente de nuevo por favor: [{0}][{1}]", ex.Message, ex.InnerException.Message))
                                End If
                            End Try

                            ' When PDFs are stored in the database and none is recorded yet, the
                            ' exported PDF is uploaded as the comprobante's PDFFile attachment
                            ' with the current user's initials, before the temp file is deleted
                            ' below.
                            If GeneralConfigurationInfo.SavePDFInDB And ComprobanteInfo.PDFFile.Trim() = "" Then
                                ComprobanteInfo.PDFFile = String.Format("{0}.pdf", fileName)
                                If Not String.IsNullOrEmpty(ComprobanteInfo.PDFFile) AndAlso File.Exists(ComprobanteInfo.PDFFile) Then
                                    Dim _FileFieldAttachmentBAL As New CLS_FileFieldAttachmentBAL With {.ConnectionString = Me.ConnectionString}
                                    _FileFieldAttachmentBAL.UploadFile(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile", gUsuario.Iniciales, ComprobanteInfo.PDFFile)
                                End If
                            End If
                            ' The sent flag is persisted only after a successful send. If sending
                            ' throws, the comprobante stays unsent.
                            ComprobanteInfo.IsSent = True
                            ComprobanteFacturakBAL.SetStatusEnvio(ComprobanteInfo)
                            ' Eliminar archivos creados
                            Try
                                If File.Exists(String.Format("{0}.xml", fileName)) Then
                                    File.Delete(String.Concat(fileName, ".xml"))
                                End If

                                If File.Exists(String.Format("{0}.pdf", fileName)) Then
                                    File.Delete(String.Concat(fileName, ".pdf"))
                                End If

                                If MailTemplateInfo.SendIdReport > 0 And File.Exists(fileName2) Then
                                    File.Delete(fileName2)
                                End If
                                If File.Exists(String.Format("{0}.xml", fileNameAcuse)) Then
                                    File.Delete(String.Concat(fileNameAcuse, ".xml"))
                                End If
                            Catch


                            End Try


                            Resultado = 1
                        Else
                            Throw New Exception("No encontré el id del book de la serie utilizada.")
                        End If
                    Else
                        Throw New Exception("No ha configurado el servidor SMTP para correo en la opción F5 del estuder.")
                    End If
                Else
                    Throw New Exception("No tiene configurada una plantilla de correo para este tipo de operación, favor de revisar la configuración de plantillas de email.")
                End If

            Catch ex As Exception
                If rpt IsNot Nothing Then
                    rpt.Close()
                    rpt.Dispose()
                End If
                Throw ex
            Finally
                ' Always resets the Shared cancellation flag, even on failure, so only the first
                ' send after a cancellation uses the cancellation template.
                m_CanceloDocumento = False
                If rpt IsNot Nothing Then
                    rpt.Close()
                    rpt.Dispose()
                End If
            End Try

            Return Resultado
        End Function

        ''' <summary>
        ''' Finds the Report_Fk_CCP_T layout attached to its report record and caches it in
        ''' TempDirectory. It writes the bytes when the file is missing and rewrites them when the
        ''' cached size differs from the stored size. It returns the file name on success, an empty
        ''' string when OperationType is zero or less or the attachment has no name, and the full
        ''' path when the file could not be written.
        ''' </summary>
        Public Function LookForRPTPublished(ComprobanteInfo As CLS_ComprobanteInfo) As String
            Dim GeneralDirectory As String = ""
            Dim fileAttachInfo As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo

            Try
                If ComprobanteInfo.OperationType > 0 Then
                    Dim FileAttachDal As New CoreFoundation.eBOOK.DataLayer.CLS_FileAttach With {.ConnectionString = Me.ConnectionString}
                    Dim ReportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                    Dim ReportInfo As New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo With {.Name = "Report_Fk_CCP_T"}
                    Dim ArrayreportInfo As List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportInfo)

                    If ReportInfo Is Nothing Then
                        Throw New Exception("No se ha encontrado el reporte.")
                    End If
                    ' Takes the first report matching the name. If none matches, Item(0) throws
                    ' and the error is wrapped with this method's label.
                    ArrayreportInfo = ReportBal.FindBy(ReportInfo)
                    fileAttachInfo = FileAttachDal.GetFileAttach("dbCONF_REPORTES", CInt(ArrayreportInfo.Item(0)?.Id), False, True)
                    If fileAttachInfo.FileName <> "" Then
                        GeneralDirectory = System.IO.Path.Combine(TempDirectory, fileAttachInfo.FileName)

                        If Not System.IO.Directory.Exists(TempDirectory) Then
                            System.IO.Directory.CreateDirectory(TempDirectory)
                        End If

                        If Directory.Exists(TempDirectory) Then
                            Dim Bin() As Byte
                            If Not File.Exists(GeneralDirectory) Then
                                Bin = FileAttachDal.GetFileData(fileAttachInfo.Id)
                                CLS_FileAccess.WriteFile(GeneralDirectory, Bin)
                            ElseIf fileAttachInfo.FileSize > 0 Then
                                Bin = File.ReadAllBytes(GeneralDirectory)
                                If Bin IsNot Nothing AndAlso (Bin.Length <> fileAttachInfo.FileSize) Then
                                    Bin = FileAttachDal.GetFileData(fileAttachInfo.Id)
                                    CLS_FileAccess.WriteFile(GeneralDirectory, Bin)
                                End If
                            End If
                            ' Exit Try skips the name return and falls through to the final
                            ' Return, so in this case the caller gets the full intended path.
                            If Not File.Exists(GeneralDirectory) Then
                                Exit Try
                            End If

                            Return fileAttachInfo.FileName
                        Else
                            Throw New Exception("No fue posible crear el directorio temporal para el archivo de Crystal Reports.")
                        End If
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("LookForRPTPublished: {0}", ex.Message), ex)
            End Try
            Return GeneralDirectory
        End Function

        ''' <summary>
        ''' Exporta el comprobante de carta porte a pdf
        ''' </summary>
        ''' <param name="DirectoryExport">Directorio donde se exporta el archivo</param>
        ''' <returns>Retorna verdadero o falso </returns>
        Public Function ExportCCPToPDF(ByVal comprobanteInfo As CLS_ComprobanteInfo, ByVal DirectoryExport As String) As Boolean
            ' Stays False when the input is missing or the report variables cannot be answered. It
            ' becomes True only after a successful export.
            Dim Result As Boolean = False
            Try
                If Not comprobanteInfo Is Nothing AndAlso Not String.IsNullOrWhiteSpace(DirectoryExport) Then
                    Dim ReportBLL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                    Dim ReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = ReportBLL.GetReport("Report_Fk_CCP_T")
                    If ReportInfo Is Nothing Then
                        Throw New Exception("No se ha encontrado el reporte.")
                    End If

                    Dim ReportPath As String = ReportBLL.GetRPTFilePath(System.Environment.CurrentDirectory, ReportInfo.Id)
                    If String.IsNullOrEmpty(ReportPath) Then
                        Throw New Exception("No fue posible encontrar la ruta donde se guarda el archivo RPT.")
                    End If

                    ' The answers are positional: operation book id first, then operation id,
                    ' matching the order in which GetOrCreateReporteComplementoCartaPorteTraslado
                    ' registers @OPERACIONBOOKID and @OPERACIONID.
                    Dim paramsList As New ArrayList
                    paramsList.Add(comprobanteInfo.OperationBookId)
                    paramsList.Add(comprobanteInfo.OperationId)

                    Dim Variables As List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo) = ReportBLL.GetReportVariables(ReportInfo.Id)
                    Dim CanContinue As Boolean = True
                    Dim Params As New WinForms.eBook.CLS_Report()
                    Dim MemoryVariables As Hashtable = Params.LoadReportAnswers(Nothing, Variables, paramsList, CanContinue)
                    If CanContinue Then
                        ' The file name combines series, folio and UUID, for example series CP,
                        ' folio 15 and a UUID give "[CP-15]_" followed by the UUID and ".pdf".
                        ' Exporting the same comprobante twice to one folder writes the same file.
                        Dim PdfName As String = String.Format("[{0}-{1}]_{2}.pdf", comprobanteInfo.FolioSeries, comprobanteInfo.FolioNumber, comprobanteInfo.UUID)
                        Dim DA As New DiskFileDestinationOptions

                        DA.DiskFileName = Path.Combine(DirectoryExport, PdfName)
                        Dim QRCodeBal1 As New CLS_QRCodeBAL
                        ' Both QR tables are filled before the layout loads, because the report
                        ' reads QR images from them. Removal afterwards swallows errors, so a
                        ' failed cleanup does not change the True result.
                        QRCodeBal1.BuildAndInsertQRCode(comprobanteInfo.ComprobanteBookId, comprobanteInfo.Id)
                        Dim QRCodeBal2 As New CLS_CP_QRCode_BAL
                        QRCodeBal2.BuildAndInsertQRCode(comprobanteInfo.ComprobanteBookId, comprobanteInfo.Id)
                        Dim rpt As ReportDocument = WinForms.eBook.CLS_Report.LoadRPT(ReportPath, MemoryVariables)
                        rpt.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                        rpt.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                        rpt.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions
                        rpt.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                        rpt.ExportOptions.DestinationOptions = DA
                        rpt.Export()
                        DA = Nothing
                        Result = True
                        Try
                            QRCodeBal1.DeleteQRCode(comprobanteInfo.ComprobanteBookId, comprobanteInfo.Id)
                            QRCodeBal2.DeleteQRCode(comprobanteInfo.ComprobanteBookId, comprobanteInfo.Id)
                        Catch ex As Exception

                        End Try
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("ExportCCPToPDF: {0}", ex.Message))
            End Try
            Return Result
        End Function

    End Class
End Namespace
