' Maintains the comprobante books named by the CP_Cfds prefix, installs carta porte reports and
' stored procedures from embedded resources, saves comprobantes, cancels CFDIs through the
' configured PAC and mails the resulting files. Saving and lookups use the carta porte DAL held in
' a field that several methods replace, while status updates use the comprobante DAO. Cancellation
' runs from CancelaComprobante or CancelaCFDIRetry into CancelaCFDI, which locks the CANC and CONS
' series in one transaction, calls the PAC and registers the pending cancellation. Both cancel
' paths set a Shared flag that the next SendByMail reads to choose the cancellation template and
' then resets.
Imports System.IO
Imports CartaPorteCore.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports CartaPorteCore.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook


Namespace BusinessLayer
    ''' <summary>
    ''' VerifyDataBase builds its own instance with the default constructor, so book verification
    ''' runs against whatever connection string a new CLS_ComprobanteDAO starts with, not one
    ''' assigned by a caller.
    ''' </summary>
    Public Class CLS_ComprobanteCartaPorte_BAL

        ''' <summary>
        ''' Prefix of every book name handled here: the main book is named exactly this prefix and
        ''' each monthly book appends the year and a two-digit month. VerifyExistingCFDBooks also
        ''' selects books by this prefix with a LIKE pattern, so changing it stops existing books
        ''' from being found.
        ''' </summary>
        Public Const BookName_Prefix As String = "CP_Cfds"
        ''' <summary>
        ''' Used for field checks and cancellation status updates; ConnectionString reads and writes
        ''' through this object, and CancelaComprobante replaces it with a new DAO carrying the same
        ''' connection string.
        ''' </summary>
        Protected m_ComprobanteDAO As CLS_ComprobanteDAO
        ''' <summary>
        ''' Carta porte data access used by Save, ExisteComprobante and the lookups.
        ''' GetComprobantesEmitidosTable33 and GetComprobante(UUID) replace it with an instance
        ''' created without a connection string, and SetComprobanteEmitidoVigente replaces it with
        ''' one bound to ConnectionString, so later calls on the same object use whichever instance
        ''' was assigned last.
        ''' </summary>
        Protected m_ComprobanteCartaPorte_DAL As CartaPorteCore.DataLayer.CLS_ComprobanteCartaPorte_DAL

        ''' <summary>
        ''' Facturak comprobante logic, created anew inside each cancellation path before it is used
        ''' for the poliza-based operation lookup and the cancellation status mapping.
        ''' </summary>
        Private ComprobanteFacturakBAL As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
        ''' <summary>
        ''' Initialised to False and not assigned anywhere in this class; while it stays False,
        ''' CancelaComprobante skips the PAC call outside production and ends with the test-mode
        ''' exception after the local update.
        ''' </summary>
        Private IntegralTest As Boolean = False
        ''' <summary>
        ''' Working folder for generated XML, PDF, acuse and cached report files; it is computed
        ''' from the process's current directory when the instance is constructed, so a later change
        ''' of working directory does not move it for an existing instance.
        ''' </summary>
        Private TempDirectory As String = System.IO.Path.Combine(System.Environment.CurrentDirectory, "CartaporteTemp")
        ''' <summary>
        ''' Shared by all instances in the process: set from a cancellation result and consumed by
        ''' SendByMail, which resets it to False in its Finally block whether or not the send
        ''' succeeds.
        ''' </summary>
        Private Shared m_CanceloDocumento As Boolean

        ''' <summary>
        ''' Delegates entirely to m_ComprobanteDAO; it does not touch m_ComprobanteCartaPorte_DAL,
        ''' whose connection string is fixed when that DAL instance is created.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return Me.m_ComprobanteDAO.ConnectionString
            End Get
            Set(ByVal Value As String)
                Me.m_ComprobanteDAO.ConnectionString = Value
            End Set
        End Property

        ''' <summary>
        ''' Exposes the Shared Boolean flag through a String-typed property; VB's implicit
        ''' conversion turns the flag into "True" or "False" on read, and a written String must be
        ''' convertible to Boolean or an InvalidCastException is raised.
        ''' </summary>
        Public Property CanceloDocumento() As String
            Get
                Return m_CanceloDocumento
            End Get
            Set(ByVal value As String)
                m_CanceloDocumento = value
            End Set
        End Property

        ''' <summary>
        ''' The DAO is created first because the ConnectionString property read on the next
        ''' statement goes through it.
        ''' </summary>
        Sub New()
            m_ComprobanteDAO = New CLS_ComprobanteDAO

            ' The DAL receives whatever connection string the freshly constructed DAO holds;
            ' assigning ConnectionString afterwards changes only the DAO, so code that needs the
            ' DAL on another database depends on the methods that rebuild it.
            m_ComprobanteCartaPorte_DAL = New CartaPorteCore.DataLayer.CLS_ComprobanteCartaPorte_DAL With {
                .ConnectionString = ConnectionString
            }
        End Sub

        ''' <summary>
        ''' Prepares every book this module needs, in this order: mail templates, the comprobante
        ''' books for the current and next year, then the operation book. Each step creates its book
        ''' when missing or otherwise adds missing fields. Any failure stops the sequence and is
        ''' rethrown as a new exception carrying only the message with a "ValidateDataBase:" prefix.
        ''' </summary>
        Public Shared Sub VerifyDataBase()

            Try
                Dim TemplateBAL As New CLS_MailTemplateBAL

                If Not TemplateBAL.CheckIfBookExists Then
                    TemplateBAL.CreateBook()
                Else
                    TemplateBAL.CheckFields()
                End If

                Dim ComprobanteBAL As New CLS_ComprobanteCartaPorte_BAL
                ComprobanteBAL.VerifyComprobanteBook()

                Dim oBal As New CLS_OperacionBAL
                If Not oBal.CheckIfBookExists Then
                    oBal.CreateOperacionBook()
                Else
                    oBal.CheckFields()
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("ValidateDataBase: {0}", ex.Message))
            End Try

        End Sub

        Public Function VerifyComprobanteBook() As Boolean
            Try
                Dim ReadBookInfo As Boolean = True
                Dim BookTemplate As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Template(CartaPorteCore.BusinessLayer.CLS_ComprobanteCartaPorte_BAL.BookName_Prefix)
                ReadBookInfo = BookTemplate.Cve_Doc > 0 AndAlso (String.Compare("4.3.0.6", BookTemplate.Version, True) > 0)

                ' Runs before the yearly loop, so the prefix query there only touches books that
                ' already existed; books created by the loop get their fields checked inside
                ' CreateComprobanteBook instead.
                If ReadBookInfo Then
                    ' Add fields existing users
                    Me.VerifyExistingCFDBooks()
                End If

                ' Covers the current and the following year, so the monthly books of next year
                ' exist before the first comprobante dated in it arrives; Save still creates a
                ' missing year on demand.
                Dim FromYear As Integer = Now.Year
                Dim ToYear As Integer = Now.Year + 1
                For i As Integer = FromYear To ToYear
                    If CheckIfBookExists(i) = False Then
                        ' Create Book
                        CreateComprobanteBook(i)
                    End If
                Next

                ' The version is stamped only after both the upgrade and the creation loop
                ' succeed; an exception in either leaves the old version stored, so the upgrade is
                ' attempted again on the next verification.
                If ReadBookInfo Then
                    ' Add fields
                    BookTemplate.Version = "4.3.0.6"
                    BookTemplate.Update()
                End If


                Return True
            Catch ex As Exception
                ' The error is written to the console and rethrown as a new exception carrying
                ' only this formatted message.
                Dim Err As String = String.Format("CLS_ComprobanteBAL.VerifyComprobanteBook: {0}", ex.Message)
                Console.WriteLine(Err)
                Throw New Exception(Err)
            End Try
        End Function

        ' Check whether the book exists or not by checking whether the main book and the book for each month exists
        Public Function CheckIfBookExists(ByVal Year As Integer) As Boolean

            ' Res starts True and is ANDed with each of 13 existence checks (the main book plus
            ' twelve monthly books), so one missing book makes the result False; Exist and
            ' NotExist are simply the constants True and False.
            Dim Res As Boolean = True
            Dim Exist As Boolean = True
            Dim NotExist As Boolean = False

            Try
                ' The main book's name is the bare prefix with nothing appended.
                Dim BookName As String = String.Format("{0}", BookName_Prefix)
                Dim MesLetra As String
                Dim YearLetra As String
                Dim BookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}

                ' First check whether the main book exists
                If BookBAL.ChkifBookExists(BookName) Then
                    Res = Res And Exist
                Else
                    Res = Res And NotExist
                End If

                ' Then check whether the book for each month exists
                YearLetra = Format(Year, "0#")

                ' Monthly names are prefix, year text and month text; Format with "0#" pads to at
                ' least two digits, so month 3 becomes "03" and a four-digit year is kept as is.
                ' The loop does not stop at the first missing book, so all twelve are still
                ' queried.
                For Mes As Integer = 1 To 12
                    MesLetra = Format(Mes, "0#")
                    BookName = String.Format("{0}{1}{2}", BookName_Prefix, YearLetra, MesLetra)

                    If BookBAL.ChkifBookExists(BookName) Then
                        Res = Res And Exist
                    Else
                        Res = Res And NotExist
                    End If
                Next

                Return Res

            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Creates whatever is missing among the main book and the twelve monthly books of the
        ''' given year and runs the DAO field check after creations; books that already exist are
        ''' not recreated. Returns the last Id value held, which is 0 when nothing was created in
        ''' this call, and throws when the prefix template cannot be found.
        ''' </summary>
        Public Function CreateComprobanteBook(ByVal Year As Integer) As Integer
            Dim Id As Integer
            Try
                Dim BookName As String = String.Format("{0}", BookName_Prefix)
                Dim MesLetra As String
                Dim YearLetra As String
                Dim BookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {
                    .ConnectionString = Me.ConnectionString
                }

                If Not BookBAL.ChkifBookExists(BookName) Then
                    ' The main book is created with BlqxMes True and BlqxAño False according to
                    ' the parameter list noted beside the call; VerifyExistingCFDBooks later
                    ' switches BLQxMES from 'Si' to 'No' on books with this prefix. Fields are
                    ' checked only when creation returned a positive Id.
                    Id = MOD_Funciones.CreateBook(BookName, "Comprobantes", True, False, 370, ConnectionString) 'CreateBook(bookname, 'des_bloq, BlqxMes, BlqxAño, templatenId, ConnectionString)
                    If Id > 0 Then
                        m_ComprobanteDAO.CheckFields(BookName)
                    End If
                End If

                ' Monthly books are built only with the fixed fields of the template registered
                ' under the prefix; without that template no month can be created, so the method
                ' throws, possibly after the main book was already created above.
                Dim BookTemplate As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template(CartaPorteCore.BusinessLayer.CLS_ComprobanteCartaPorte_BAL.BookName_Prefix)
                If BookTemplate.Id > 0 Then
                    ' Then check whether the book for each month exists
                    YearLetra = Format(Year, "0#")

                    For Mes As Integer = 1 To 12
                        MesLetra = Format(Mes, "0#")
                        BookName = String.Format("{0}{1}{2}", BookName_Prefix, YearLetra, MesLetra)

                        ' Each monthly book's description uses the Spanish month name from
                        ' CLS_DateTime.GetMonthName_ESMX followed by the year text.
                        If Not BookBAL.ChkifBookExists(BookName) Then
                            Id = MOD_Funciones.CreateBookOnlyWithFixedFields(BookName,
                                                                             String.Format("Comprobantes {0} de {1}", LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Mes), YearLetra),
                                                                             False,
                                                                             BookTemplate.Id,
                                                                             ConnectionString)
                        End If

                        ' Id carries over between iterations, so this check also fires for an
                        ' already existing month whenever an earlier book in this call was created
                        ' with a positive Id.
                        If Id > 0 Then
                            m_ComprobanteDAO.CheckFields(BookName)
                        End If
                    Next
                Else
                    Throw New Exception("No fue posible encontrar la plantilla para los CFDs")
                End If
                Return Id
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Upgrades every active book whose name starts with the prefix: monthly blocking is turned
        ''' off (BLQxMES from 'Si' to 'No') and the DAO field check runs on it. Works on the system
        ''' connection string rather than ConnectionString, does nothing for an empty result and
        ''' returns True whenever the queries complete.
        ''' </summary>
        Public Function VerifyExistingCFDBooks() As Boolean
            Dim sql As String
            Dim Books As DataTable

            ' The prefix is embedded in the SQL text as a LIKE pattern ending in %, so the main
            ' book and every monthly book match; in SQL LIKE the underscore in the prefix also
            ' matches any single character.
            sql = String.Format("select b.cve_bloq, b.des_bloq from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and estatus = 'A';", BookName_Prefix)
            Books = SqlHelper.ExecuteDatatable(sql, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            If Not Books Is Nothing AndAlso Books.Rows.Count > 0 Then
                For Each book As DataRow In Books.Rows
                    If Not IsDBNull(book("des_bloq")) Then

                        ' The update is guarded by BLQxMES = 'Si', so running it again on an
                        ' already converted book changes no row.
                        sql = String.Format("Update dbconf_bloq set BLQxMES = 'No' where cve_bloq = {0} and BLQxMES = 'Si'", book("cve_bloq").ToString.Trim)
                        SqlHelper.ExecuteNonQuery(sql, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

                        ' Rows with a null name are skipped; the trimmed name is what CheckFields
                        ' receives.
                        m_ComprobanteDAO.CheckFields(book("des_bloq").ToString.Trim)
                    End If
                Next
            End If

            Return True
        End Function

        ''' <summary>
        ''' Function to get all the comprobante emitido version 3.3
        ''' </summary>
        ''' <param name="Anio"></param>
        ''' <param name="Mes"></param>
        ''' <param name="BaseDatos"></param>
        ''' <returns></returns>
        Public Overridable Function GetComprobantesEmitidosTable33(ByVal Anio As Integer, ByVal Mes As Integer, ByVal BaseDatos As String) As Data.DataTable
            ' A new DAL created without a connection string replaces the field before the query,
            ' so this call and later calls that use the field go through that instance; Anio, Mes
            ' and BaseDatos are passed through unchanged and errors are rethrown as they are.
            Try
                m_ComprobanteCartaPorte_DAL = New CartaPorteCore.DataLayer.CLS_ComprobanteCartaPorte_DAL
                Return m_ComprobanteCartaPorte_DAL.GetComprobantesEmitidosTable33(Anio, Mes, BaseDatos)

            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Replaces the DAL field with a new instance created without a connection string and looks
        ''' the comprobante up by its UUID.
        ''' </summary>
        Public Function GetComprobante(ByVal UUID As String) As CLS_ComprobanteInfo
            m_ComprobanteCartaPorte_DAL = New CartaPorteCore.DataLayer.CLS_ComprobanteCartaPorte_DAL
            Return m_ComprobanteCartaPorte_DAL.GetComprobante(UUID)
        End Function

        ''' <summary>
        ''' Copies a comprobante's SAT status into storage: writes the comprobante status through a
        ''' DAL bound to ConnectionString, then finds the linked operation by serie, operation book
        ''' and operation id and mirrors the SAT cancellation onto it. Returns the DAL's result for
        ''' the comprobante update; a Nothing argument throws the not-found message.
        ''' </summary>
        Public Function SetComprobanteEmitidoVigente(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            Try
                If Not ComprobanteInfo Is Nothing Then
                    m_ComprobanteCartaPorte_DAL = New CartaPorteCore.DataLayer.CLS_ComprobanteCartaPorte_DAL With {.ConnectionString = ConnectionString}

                    Dim gCfgBal As New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}
                    Dim Res As Integer
                    Dim gCfgInfo = gCfgBal.LoadGeneralConfiguracion()
                    ' When PDFs are kept in the database the file path is blanked before the
                    ' update; IIf evaluates both branches, which has no side effect here because
                    ' both are plain values.
                    ComprobanteInfo.PDFFile = IIf(gCfgInfo.SavePDFInDB, "", ComprobanteInfo.PDFFile)
                    ' The comprobante row is written before the operation lookup, so a failure
                    ' while finding the operation still leaves the comprobante status stored.
                    Res = m_ComprobanteCartaPorte_DAL.UpdateStatusComprobante(ComprobanteInfo)
                    Dim OperacionInfo As New CLS_OperacionInfo
                    Dim OperacionBAL As New CLS_OperacionDAO
                    Dim OperacionDAL As New CLS_OperacionDAO
                    Dim SerieInfo As New CLS_SerieInfo
                    Dim SerieBAL As New CLS_SerieBAL
                    Dim BookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {
                        .ConnectionString = ConnectionString
                    }
                    Dim OperationBookName = BookBAL.GetBookName(ComprobanteInfo.OperationBookId)

                    ' The serie is resolved from the comprobante's FolioSeries name because
                    ' GetOperacionByComprobante needs the serie info to locate the operation.
                    SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                    OperacionInfo = OperacionDAL.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)

                    If OperacionInfo IsNot Nothing Then
                        ' A SAT-cancelled comprobante marks the operation cancelled with the
                        ' comprobante's own CancelledOn date and stamps the SAT date with the
                        ' current time; otherwise only the SAT flag is cleared and any local
                        ' cancellation stays as it was.
                        If ComprobanteInfo.isCancelledSAT Then
                            OperacionInfo.IsCancelled = True
                            OperacionInfo.CancelledOn = ComprobanteInfo.CancelledOn
                            OperacionInfo.IsCancelledonSAT = True
                            OperacionInfo.CancelledOnSAT = Now
                        Else
                            OperacionInfo.IsCancelledonSAT = False
                        End If
                        ' The operation update goes through the carta porte DAL, not through the
                        ' operation DAO used for the lookup.
                        m_ComprobanteCartaPorte_DAL.UpdateStatusCanceladoOnSATCFDI(OperacionInfo)
                    End If
                    Return Res
                End If
                ' Reached only when the argument is Nothing, because the non-null branch returns
                ' before this line.
                Throw New Exception("No se encontró la factura que intenta cancelar.")
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Uses whichever DAL instance the field currently holds, without rebuilding it;
        ''' MesesConsulta is passed through unchanged.
        ''' </summary>
        Public Function GetComprobante(ByVal SerieName As String, ByVal OperationId As Integer, ByVal MesesConsulta As Integer) As CLS_ComprobanteInfo
            Return m_ComprobanteCartaPorte_DAL.GetComprobante(SerieName, OperationId, MesesConsulta)
        End Function

        ''' <summary>
        ''' Insert-or-update by existence: first makes sure the books of the invoice year exist,
        ''' then ExisteComprobante decides and sets ComprobanteInfo.Id to the found row's Id or 0
        ''' before either write. Returns the DAL's result; both writes take the caller's
        ''' transaction, while any book creation runs on ConnectionString outside it.
        ''' </summary>
        Public Function Save(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Transaction As CLS_SqlCommandWithTransaction, Optional Fechafacturacion As DateTime = Nothing) As Integer
            Try
                ' Check if exists the book
                If CheckIfBookExists(ComprobanteInfo.InvoiceDate.Year) = False Then
                    ' A year counts as missing when any of its 13 books is absent;
                    ' CreateComprobanteBook then adds only the missing ones.
                    CreateComprobanteBook(ComprobanteInfo.InvoiceDate.Year)
                End If
                Dim NewComprobante As Boolean
                ' When the caller omits Fechafacturacion it is Nothing, which for a DateTime is
                ' DateTime.MinValue; the same value reaches the serie-folio lookup and Update.
                NewComprobante = Not ExisteComprobante(ComprobanteInfo, Fechafacturacion)
                If NewComprobante Then
                    Return m_ComprobanteCartaPorte_DAL.Insert(ComprobanteInfo, Transaction)
                Else
                    Return m_ComprobanteCartaPorte_DAL.Update(ComprobanteInfo, Transaction, Fechafacturacion)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Pregunta si ya existe un comprobante con la serie-folio
        ''' </summary>
        ''' <param name="ComprobanteInfo">Comprobante para consultar si existe</param>
        ''' <returns>True si ya existe el comprobante; de lo contrario false</returns>
        ''' <remarks></remarks>
        Public Function ExisteComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional Fechafacturacion As DateTime = Nothing) As Boolean
            ' Versions "3.0" and "3.2" are looked up by UUID, any other version string by serie
            ' and folio. As a side effect ComprobanteInfo.Id is overwritten with the matched Id,
            ' or with 0 when nothing matched, so a stale Id on the argument does not survive.
            Try
                Dim Comprobante As CLS_ComprobanteInfo
                If ComprobanteInfo.Version = "3.0" OrElse ComprobanteInfo.Version = "3.2" Then
                    Comprobante = m_ComprobanteCartaPorte_DAL.GetComprobanteByUUID(ComprobanteInfo)
                Else
                    'Prerequisito, compara Fechafacturacion con el substring del UUID
                    Comprobante = m_ComprobanteCartaPorte_DAL.GetComprobanteBySerieFolio(ComprobanteInfo, Fechafacturacion)
                    If Not Comprobante Is Nothing Then
                        ' A serie-folio hit whose UUID differs is not accepted as the same
                        ' comprobante; the result is replaced by the UUID lookup, which may be
                        ' Nothing.
                        If Not Comprobante.UUID = ComprobanteInfo.UUID Then
                            Comprobante = m_ComprobanteCartaPorte_DAL.GetComprobanteByUUID(ComprobanteInfo)
                        End If
                    End If
                End If
                ' Id is written back on both paths, so Save's Insert receives an Id of 0.
                If Not Comprobante Is Nothing Then
                    ComprobanteInfo.Id = Comprobante.Id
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
        ''' Registers the "Report_Fk_CCP_T" report with two numeric filters (operation book and
        ''' operation id) and attaches the embedded CartaPorteRPT_1.rpt file; LookForRPTPublished
        ''' later finds this report by the same name to get the Crystal file used for mailed PDFs.
        ''' </summary>
        Public Sub GetOrCreateReporteComplementoCartaPorteTraslado()
            Try
                Dim ReportId As Integer = 0
                Dim ReportName As String = "Report_Fk_CCP_T"
                Dim BalReport As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                Dim ReportInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = BalReport.GetReport(ReportName)

                ' A fixed "Select 1" is stored as the report statement, unlike
                ' GetOrCreateReporteCartaPorte, which stores the full embedded procedure text.
                Dim SQLStatement As String = "Select 1"
                ' An existing report is reused so its Id survives; a new empty info is created
                ' when none is found or the found Id is not positive.
                If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then
                    ReportInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
                End If
                With ReportInfo
                    .Name = ReportName
                    .Description = "Datos generales Complemento Carta Porte Traslado"
                    .ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.RPT_StoreProcedure
                    .SQLStatement = SQLStatement
                    Dim QuestionsInfo As New List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
                    QuestionsInfo.Add(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo With {
                                           .FilterName = "@OPERACIONBOOKID",
                                           .FilterPrompt = "Operacion book",
                                           .FieldType = "NUMERO",
                                           .CompareOperator = "="
                                           })
                    QuestionsInfo.Add(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo With {
                                    .FilterName = "@OPERACIONID",
                                    .FilterPrompt = "Operacion Id",
                                    .FieldType = "NUMERO",
                                           .CompareOperator = "="
                                    })
                    ' The definition and filters are saved only when ActualizarPorChk is set; a
                    ' newly created info carries whatever value a fresh CLS_ReportInfo starts
                    ' with.
                    If .ActualizarPorChk Then
                        ReportId = BalReport.Save(ReportInfo, QuestionsInfo)
                    End If
                    ' An existing report keeps its own Id; otherwise the Id returned by Save is
                    ' used, which stays 0 when nothing was saved.
                    If .Id > 0 Then
                        ReportId = .Id
                    Else
                        ReportId = ReportId
                    End If
                End With

                ' Save file attach
                If ReportInfo.ActualizarPorChk Then
                    ' The file is stored under program "dbCONF_REPORTES" keyed by the report Id,
                    ' the same key LookForRPTPublished reads back.
                    Dim fileContent As Byte() = My.Resources.CartaPorteRPT_1
                    Dim fileAttachBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                    Dim fileAttachInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo With {
                                .ProgramSec = "dbCONF_REPORTES",
                                .IdSec = ReportId,
                                .AttachDate = Now,
                                .FileName = "CartaPorteRPT_1.rpt",
                                .FileData = fileContent
                        }
                    fileAttachBAL.Save(fileAttachInfo)
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("GetOrCreateReporteComplementoCartaPorteTraslado: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same flow as the traslado report but for "Carta_Porte": the statement is the embedded
        ''' procedure text, four numeric filters (operation book, operation id, year and month) are
        ''' registered, and the attached file is Rpt_ComplementoCartaPortev1_2.rpt.
        ''' </summary>
        Public Sub GetOrCreateReporteCartaPorte()
            Try
                Dim ReportId As Integer = 0
                Dim ReportName As String = "Carta_Porte"
                Dim BalReport As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                Dim ReportInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = BalReport.GetReport(ReportName)

                ' Every occurrence of "dbsConfig99" in the embedded text is replaced with
                ' CONFIG.DbEstuder before the text is stored as the report statement.
                Dim SQLStatement As String = My.Resources.usp_DatosGeneralesCartaPorte.Replace("dbsConfig99", LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbEstuder)
                If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then
                    ReportInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
                End If
                With ReportInfo
                    .Name = ReportName
                    .Description = "Datos generales Complemento Carta Porte"
                    .ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.RPT_StoreProcedure
                    .SQLStatement = SQLStatement
                    Dim QuestionsInfo As New List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
                    QuestionsInfo.Add(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo With {
                                           .FilterName = "@OPERACIONBOOKID",
                                           .FilterPrompt = "Operacion book",
                                           .FieldType = "NUMERO",
                                           .CompareOperator = "="
                                           })
                    QuestionsInfo.Add(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo With {
                                    .FilterName = "@OPERACIONID",
                                    .FilterPrompt = "Operacion Id",
                                    .FieldType = "NUMERO",
                                           .CompareOperator = "="
                                    })
                    QuestionsInfo.Add(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo With {
                                .FilterName = "@ANIO",
                                .FilterPrompt = "Año",
                                .FieldType = "NUMERO",
                                .CompareOperator = "="
                                })
                    QuestionsInfo.Add(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo With {
                                    .FilterName = "@MES",
                                    .FilterPrompt = "Mes",
                                    .FieldType = "NUMERO",
                                           .CompareOperator = "="
                                    })
                    If .ActualizarPorChk Then
                        ReportId = BalReport.Save(ReportInfo, QuestionsInfo)
                    End If
                    If .Id > 0 Then
                        ReportId = .Id
                    Else
                        ReportId = ReportId
                    End If
                End With

                ' Save file attach
                If ReportInfo.ActualizarPorChk Then
                    Dim fileContent As Byte() = My.Resources.Rpt_ComplementoCartaPortev1_2
                    Dim fileAttachBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                    Dim fileAttachInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo With {
                                .ProgramSec = "dbCONF_REPORTES",
                                .IdSec = ReportId,
                                .AttachDate = Now,
                                .FileName = "Rpt_ComplementoCartaPortev1_2.rpt",
                                .FileData = fileContent
                        }
                    fileAttachBAL.Save(fileAttachInfo)
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("GetOrCreateReporteCartaPorte: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Installs or refreshes USP_CP_FK_COMPROBANTE from its embedded script: the
        ''' &lt;CREATEALTER&gt; placeholder becomes CREATE when the procedure is missing and ALTER
        ''' when it exists, so repeated runs bring the database in line with the resource. The
        ''' AlterCreate methods below follow the same pattern, each rethrowing errors with its own
        ''' prefix.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_Comprobante()
            Try
                Dim sql As String
                ' The existence check receives no connection string while the script runs on
                ' ConnectionString; both must reach the same database for the CREATE or ALTER
                ' choice to match.
                If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("USP_CP_FK_COMPROBANTE") Then
                    sql = My.Resources.USP_CP_FK_Comprobante.Replace("<CREATEALTER>", "CREATE")
                Else
                    sql = My.Resources.USP_CP_FK_Comprobante.Replace("<CREATEALTER>", "ALTER")
                End If
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Comprobante: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER pattern for USP_CP_FK_CONCEPTOS.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_Conceptos()
            Try
                Dim sql As String
                If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("USP_CP_FK_CONCEPTOS") Then
                    sql = My.Resources.USP_CP_FK_Conceptos.Replace("<CREATEALTER>", "CREATE")
                Else
                    sql = My.Resources.USP_CP_FK_Conceptos.Replace("<CREATEALTER>", "ALTER")
                End If
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Conceptos: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER pattern for USP_CP_FK_MERCANCIAS.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_Mercancias()
            Try
                Dim sql As String
                If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("USP_CP_FK_MERCANCIAS") Then
                    sql = My.Resources.USP_CP_FK_MERCANCIAS.Replace("<CREATEALTER>", "CREATE")
                Else
                    sql = My.Resources.USP_CP_FK_MERCANCIAS.Replace("<CREATEALTER>", "ALTER")
                End If
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Mercancias: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER pattern for USP_CP_FK_QRCODE.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_QrCode()
            Try
                Dim sql As String
                If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("USP_CP_FK_QRCODE") Then
                    sql = My.Resources.USP_CP_FK_QrCode.Replace("<CREATEALTER>", "CREATE")
                Else
                    sql = My.Resources.USP_CP_FK_QrCode.Replace("<CREATEALTER>", "ALTER")
                End If
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_QrCode: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER pattern for USP_CP_FK_UBICACION.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_Ubicacion()
            Try
                Dim sql As String
                If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("USP_CP_FK_UBICACION") Then
                    sql = My.Resources.USP_CP_FK_UBICACION.Replace("<CREATEALTER>", "CREATE")
                Else
                    sql = My.Resources.USP_CP_FK_UBICACION.Replace("<CREATEALTER>", "ALTER")
                End If
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Ubicacion: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER pattern for USP_CP_FK_UBICACIONES; its existence check uses its own
        ''' full name, separate from USP_CP_FK_UBICACION above.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_Ubicaciones()
            Try
                Dim sql As String
                If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("USP_CP_FK_UBICACIONES") Then
                    sql = My.Resources.USP_CP_FK_UBICACIONES.Replace("<CREATEALTER>", "CREATE")
                Else
                    sql = My.Resources.USP_CP_FK_UBICACIONES.Replace("<CREATEALTER>", "ALTER")
                End If
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Ubicaciones: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER pattern for USP_CP_FK_TIPOSFIGURA.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_TiposFigura()
            Try
                Dim sql As String
                If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("USP_CP_FK_TIPOSFIGURA") Then
                    sql = My.Resources.USP_CP_FK_TIPOSFIGURA.Replace("<CREATEALTER>", "CREATE")
                Else
                    sql = My.Resources.USP_CP_FK_TIPOSFIGURA.Replace("<CREATEALTER>", "ALTER")
                End If
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_TiposFigura: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER pattern for USP_CP_FK_CartaPorte.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_CartaPorte()
            Try
                Dim sql As String
                If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("USP_CP_FK_CartaPorte") Then
                    sql = My.Resources.USP_CP_FK_CartaPorte.Replace("<CREATEALTER>", "CREATE")
                Else
                    sql = My.Resources.USP_CP_FK_CartaPorte.Replace("<CREATEALTER>", "ALTER")
                End If
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_CartaPorte: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER pattern for USP_CP_FK_AUTOTRANSPORTE.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_Autotransporte()
            Try
                Dim sql As String
                If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("USP_CP_FK_AUTOTRANSPORTE") Then
                    sql = My.Resources.USP_CP_FK_AUTOTRANSPORTE.Replace("<CREATEALTER>", "CREATE")
                Else
                    sql = My.Resources.USP_CP_FK_AUTOTRANSPORTE.Replace("<CREATEALTER>", "ALTER")
                End If
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Autotransporte: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER pattern for USP_CP_FK_AUTOTRANSPORTEDET.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_FK_AutotransporteDet()
            Try
                Dim sql As String
                If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("USP_CP_FK_AUTOTRANSPORTEDET") Then
                    sql = My.Resources.USP_CP_FK_AUTOTRANSPORTEDET.Replace("<CREATEALTER>", "CREATE")
                Else
                    sql = My.Resources.USP_CP_FK_AUTOTRANSPORTEDET.Replace("<CREATEALTER>", "ALTER")
                End If
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_AutotransporteDet: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER pattern for USP_CP_GETCOMPROBANTE.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_CP_GETCOMPROBANTE()
            Try
                Dim sql As String
                If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("USP_CP_GETCOMPROBANTE") Then
                    sql = My.Resources.USP_CP_GETCOMPROBANTE.Replace("<CREATEALTER>", "CREATE")
                Else
                    sql = My.Resources.USP_CP_GETCOMPROBANTE.Replace("<CREATEALTER>", "ALTER")
                End If
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("CrateProcedure_USP_CP_GETCOMPROBANTE: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same CREATE or ALTER pattern for usp_RPT_CP_Retenciones.
        ''' </summary>
        Public Sub AlterCreateProcedure_USP_RPT_CP_Retenciones()
            Try
                Dim sql As String
                If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("usp_RPT_CP_Retenciones") Then
                    sql = My.Resources.usp_RPT_CP_Retenciones.Replace("<CREATEALTER>", "CREATE")
                Else
                    sql = My.Resources.usp_RPT_CP_Retenciones.Replace("<CREATEALTER>", "ALTER")
                End If
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("CrateProcedure_USP_RPT_CP_Retenciones: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Creates GetFolAct only when it is absent; unlike the AlterCreate methods it does not
        ''' alter, so later edits to the embedded script do not reach a database that already has
        ''' the procedure.
        ''' </summary>
        Public Sub CreateProcedure_GetFolAct()
            Try
                If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("GetFolAct") Then
                    Dim sql As String = My.Resources.dbo_GetFolAct
                    LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, ConnectionString)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("CreateProcedure_GetFolAct: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same create-only behaviour for usp_CopyOperation, the procedure
        ''' CopyAndCreateOperationFromCartaPorte runs.
        ''' </summary>
        Public Sub CreateProcedure_CopyOperation()
            Try
                If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("usp_CopyOperation") Then
                    Dim sql As String = My.Resources.usp_CopyOperation
                    LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, ConnectionString)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("CreateProcedure_CopyOperation: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Duplicates the operation behind a carta porte comprobante: loads the comprobante by Id,
        ''' book and serie through the Facturak BAL, then runs usp_CopyOperation on the system
        ''' connection with its operation book, operation id and the current user's login. Returns
        ''' True when the procedure completes; failures are written to the console and rethrown with
        ''' a fixed prefix.
        ''' </summary>
        Public Function CopyAndCreateOperationFromCartaPorte(ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, ByVal SerieName As String) As Boolean
            Try
                Dim ComprobanteBAL As New CLS_ComprobanteBAL
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ComprobanteInfo.Id = ComprobanteId
                ComprobanteInfo.ComprobanteBookId = ComprobanteBookId
                ComprobanteInfo.FolioSeries = SerieName
                ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)

                Dim ht As New Hashtable
                ht.Add("@OperacionBookId", ComprobanteInfo.OperationBookId)
                ht.Add("@OperacionId", ComprobanteInfo.OperationId)
                ht.Add("@Usr", LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login)
                Dim dt As DataTable = SqlHelper.GetTableFromStoredProcedure("usp_CopyOperation", ht, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 900)
                If dt.Rows.Count > 0 Then
                    ' A first returned cell containing "Incorrect syntax near" is treated as a
                    ' failed copy and turned into an exception; any other returned content, or no
                    ' rows at all, counts as success.
                    If dt.Rows(0).ItemArray(0).ToString.Contains("Incorrect syntax near") Then
                        Throw New Exception("No se realizo la copia de la pre-factura.")
                    End If

                End If

                Return True
            Catch ex As Exception
                Dim Err As String = String.Format("CLS_ComprobanteBAL.CopyAndCreateOperationFromComprobante: {0}", ex.Message)
                Console.WriteLine(Err)
                Throw New Exception(Err)
            End Try
        End Function

        Public Function GetComprobanteBySerieFolioCP(ByVal SerieName As String, ByVal FolioNumber As String) As CLS_ComprobanteInfo
            Return m_ComprobanteCartaPorte_DAL.GetComprobanteBySerieFolioCP(SerieName, FolioNumber)
        End Function

        ''' <summary>
        ''' Cancels a comprobante in the system and, depending on configuration, at the SAT. Returns
        ''' 1 when the cancellation was accepted, -1 when the SAT did not confirm it, and 0 when the
        ''' configured CFD version is not 1, 3 or 4; the Finally block copies Res &gt; 0 into the
        ''' shared flag that SendByMail reads.
        ''' </summary>
        Public Function CancelaComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Motivo As String,
                                           Optional ByVal FolioSustitucion As String = "", Optional EsPago As Boolean = False) As Integer
            Dim Res As Integer
            Try
                If ComprobanteInfo Is Nothing Then
                    Throw New Exception("No se encontró la factura que intenta cancelar.")
                End If

                Dim GeneralConfigCPBAL As New CLS_GeneralConfig_BAL With {
                    .ConnectionString = ConnectionString
                }
                Dim GeneralConfigCPInfo As CartaPorteCore.EntityObjects.CLS_GeneralConfig_Info = GeneralConfigCPBAL.GetGeneralConfig()

                Dim gCfgBal As New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}
                Dim gCfgInfo = gCfgBal.LoadGeneralConfiguracion()
                ' Received invoices are recognised by the operation book's name; in this method
                ' they skip the PAC call and use the "Recibidas" serie for the operation lookup.
                Dim IsReceivedInvoice = IsInvoiceReceived(ComprobanteInfo.OperationBookId)

                ' True for CFD versions 1, 3 and 4: the Not(...) part holds for 1 or 3 and the
                ' OrElse adds 4. For any other version nothing is cancelled and Res stays 0.
                If Not (GeneralConfigCPInfo.CFDVersion <> 1 AndAlso GeneralConfigCPInfo.CFDVersion <> 3) OrElse GeneralConfigCPInfo.CFDVersion = 4 Then
                    Dim CancelaPorProblema As Boolean = False
                    Try
                        Dim SuccessCancelaCFDI As Boolean = False
                        ' A comprobante without a UUID, like a received invoice, is treated as
                        ' successfully cancelled without contacting the PAC.
                        If IsReceivedInvoice OrElse String.IsNullOrWhiteSpace(ComprobanteInfo.UUID) Then
                            SuccessCancelaCFDI = True
                        Else
                            ' In production the PAC is called and success is read from
                            ' isCancelledSAT on the comprobante once CancelaCFDI returns;
                            ' CancelaCFDI receives the comprobante ByRef and updates it in place.
                            If GeneralConfigCPInfo.EnProduccion Then
                                CancelaCFDI(ComprobanteInfo, GeneralConfigCPInfo, Motivo, FolioSustitucion)
                                SuccessCancelaCFDI = ComprobanteInfo.isCancelledSAT
                            Else
                                ' Outside production the PAC is skipped unless IntegralTest is
                                ' True, and the local cancellation proceeds as if the SAT had
                                ' accepted it.
                                If IntegralTest = False Then
                                    SuccessCancelaCFDI = True
                                Else
                                    CancelaCFDI(ComprobanteInfo, GeneralConfigCPInfo, Motivo, FolioSustitucion)
                                    SuccessCancelaCFDI = ComprobanteInfo.isCancelledSAT
                                End If
                            End If
                        End If

                        If SuccessCancelaCFDI Then
                            Res = 1
                            Dim SerieBAL As New CLS_SerieBAL
                            Dim SerieInfo As CLS_SerieInfo
                            ' The serie used to locate the operation depends on the book:
                            ' "Recibidas" for received invoices, the comprobante's own FolioSeries
                            ' otherwise.
                            If IsReceivedInvoice Then
                                SerieInfo = SerieBAL.GetSeriesBySerie("Recibidas")
                            Else
                                SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                            End If
                            ComprobanteFacturakBAL = New CLS_ComprobanteBAL
                            Dim OperacionDAL As New CLS_OperacionDAO
                            ' For payments without an operation id, the id is recovered from the
                            ' poliza using the folio number, UUID and serie before the operation
                            ' lookup.
                            If EsPago Then
                                If ComprobanteInfo.OperationId <= 0 Then
                                    ComprobanteInfo.OperationId = ComprobanteFacturakBAL.GetOperationIdByPoliza(ComprobanteInfo.FolioNumber, ComprobanteInfo.UUID, SerieInfo, OperacionDAL)
                                End If
                            End If
                            Dim OperacionInfo As CLS_OperacionInfo = OperacionDAL.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                            If OperacionInfo IsNot Nothing Then
                                OperacionInfo.IsCancelled = True
                                OperacionInfo.CancelledOn = Now
                                OperacionDAL.UpdateStatusCancelado(OperacionInfo)
                            End If

                            ' A new DAO bound to ConnectionString replaces the field, so this and
                            ' later status writes on the instance use the current connection.
                            m_ComprobanteDAO = New CLS_ComprobanteDAO With {.ConnectionString = ConnectionString}

                            ComprobanteInfo.IsCancelled = True
                            ComprobanteInfo.CancelledOn = Now
                            ' SendToHub is cleared with the cancellation; when PDFs live in the
                            ' database the path is blanked and the stored "PDFFile" attachment of
                            ' this comprobante record is deleted.
                            ComprobanteInfo.SendToHub = False
                            If gCfgInfo.SavePDFInDB Then
                                ComprobanteInfo.PDFFile = String.Empty
                            End If
                            Dim fileAttachBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
                            If gCfgInfo.SavePDFInDB Then
                                fileAttachBAL.DeleteFile(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile")
                            End If

                            ' Outside production a comprobante whose cancellation status is still
                            ' NINGUNO is written as _FAKE, so test cancellations are not stored as
                            ' NINGUNO.
                            If ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.NINGUNO AndAlso Not GeneralConfigCPInfo.EnProduccion Then
                                ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion._FAKE
                            End If
                            m_ComprobanteDAO.UpdateStatusCancelado(ComprobanteInfo)

                            ' Test mode ends here after the local update: CancelaPorProblema keeps
                            ' Res at 1, so the Catch below rethrows the message without turning
                            ' Res into -1 and the Finally sets the shared flag to True. A payment
                            ' returns 0 instead, yet Res is still 1, so the flag is also set to
                            ' True.
                            If Not GeneralConfigCPInfo.EnProduccion AndAlso IntegralTest = False Then
                                CancelaPorProblema = True
                                If EsPago Then Return 0
                                Throw New Exception("El proyecto está configurado en modo Prueba la cancelación solo se realiza en el Sistema.")
                            End If

                            ' Only a SAT-confirmed cancellation copies the SAT date onto the
                            ' operation and the comprobante, removes the folio's invoice control
                            ' entry, and, when that removal succeeds, calls the Facturak service
                            ' proxy with the issuer RFC and UUID.
                            If ComprobanteInfo.isCancelledSAT Then
                                If OperacionInfo IsNot Nothing Then
                                    OperacionInfo.IsCancelledonSAT = ComprobanteInfo.isCancelledSAT
                                    OperacionInfo.CancelledOnSAT = ComprobanteInfo.CancelledOnSAT
                                    OperacionDAL.UpdateStatusCanceladoOnSATCFDI(OperacionInfo)
                                End If
                                m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)
                                Dim oInvoiceControlBAL As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_InvoiceControlBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_InvoiceControlBAL
                                If oInvoiceControlBAL.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC) Then
                                    Dim SuccessCancelaCfd As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_FacturakServiceProxy = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_FacturakServiceProxy
                                    Dim LlamadoExitoso As Boolean = SuccessCancelaCfd.CancelaCFDI(ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID)
                                End If
                            End If
                        Else
                            ' The SAT did not confirm: Res becomes -1 and the comprobante's SAT
                            ' status fields are written as CancelaCFDI left them.
                            Res = -1
                            m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)
                        End If
                    Catch ex As Exception
                        ' An exception from the test-mode throw keeps Res; any other forces -1.
                        ' All are rewrapped with the SAT message prefix and rethrown again by the
                        ' outer Catch.
                        If Not CancelaPorProblema Then
                            Res = -1
                        End If
                        Throw New Exception(String.Format("No fue posible cancelar el CFDI directamente con el SAT. {0}", ex.Message))
                    End Try
                End If
                Return Res
            Catch ex As Exception
                Throw ex
            Finally
                ' Runs on every exit, including exceptions and early Returns, so the flag reflects
                ' Res even when the caller receives an error.
                CanceloDocumento = (Res > 0)
            End Try
        End Function

        ''' <summary>
        ''' Repeats the PAC cancellation without CancelaComprobante's local steps: CancelaCFDI is
        ''' called even outside production, and on success the SAT status is written to the
        ''' operation and comprobante and the invoice control entry is removed. Returns 1 on
        ''' success, -1 when unconfirmed, 0 for a payment without UUID or a test-mode payment, and
        ''' throws for CFD versions other than 1, 3 and 4.
        ''' </summary>
        Public Function CancelaCFDIRetry(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal motive As String, Optional ByVal substitutionUUID As String = "", Optional EsPago As Boolean = False) As Integer
            Dim Res As Integer
            ' This config BAL is created without assigning ConnectionString, unlike the one in
            ' CancelaComprobante.
            Dim GeneralConfigCPBAL As New CLS_GeneralConfig_BAL
            Dim GeneralConfigCPInfo As CartaPorteCore.EntityObjects.CLS_GeneralConfig_Info = GeneralConfigCPBAL.GetGeneralConfig()

            'Cfdi 3.2 y Cfdi 3.3 en pruebas
            If Not (GeneralConfigCPInfo.CFDVersion <> 1 AndAlso GeneralConfigCPInfo.CFDVersion <> 3) OrElse GeneralConfigCPInfo.CFDVersion = 4 Then
                Dim CancelaPorProblema As Boolean = False
                Try
                    ' A payment with no UUID returns 0 before any PAC call and before the shared
                    ' flag is touched.
                    If EsPago AndAlso String.IsNullOrEmpty(ComprobanteInfo.UUID) Then Return 0

                    Dim SuccessCancelaCFDI As Boolean = False
                    CancelaCFDI(ComprobanteInfo, GeneralConfigCPInfo, motive, substitutionUUID)
                    SuccessCancelaCFDI = ComprobanteInfo.isCancelledSAT

                    If SuccessCancelaCFDI Then
                        Res = 1
                        ' The flag is set directly on success rather than in a Finally, so a
                        ' failure leaves the shared flag with its previous value.
                        CanceloDocumento = True

                        If ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.NINGUNO AndAlso Not GeneralConfigCPInfo.EnProduccion Then
                            ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion._FAKE
                        End If

                        ' The status is written with the DAO the instance already holds; this
                        ' method does not rebuild it with ConnectionString as CancelaComprobante
                        ' does.
                        m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)

                        If Not GeneralConfigCPInfo.EnProduccion AndAlso IntegralTest = False Then
                            CancelaPorProblema = True

                            If EsPago Then Return 0
                            Throw New Exception("El proyecto está configurado en modo Prueba la cancelación solo se realiza en el Sistema.")
                        End If

                        If ComprobanteInfo.isCancelledSAT Then
                            Dim SerieBAL As New CLS_SerieBAL
                            Dim SerieInfo As CLS_SerieInfo
                            SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                            ComprobanteFacturakBAL = New CLS_ComprobanteBAL
                            Dim OperacionDAL As New CLS_OperacionDAO
                            ' For payments the operation id is re-derived from the poliza every
                            ' time, even when the comprobante already carries one.
                            If EsPago Then
                                ComprobanteInfo.OperationId = ComprobanteFacturakBAL.GetOperationIdByPoliza(ComprobanteInfo.FolioNumber, ComprobanteInfo.UUID, SerieInfo, OperacionDAL)
                            End If
                            Dim OperacionInfo As CLS_OperacionInfo = OperacionDAL.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)

                            'La relación de comprobante se actualiza cuando se recupera el acuse.
                            If OperacionInfo IsNot Nothing Then
                                OperacionInfo.IsCancelledonSAT = True
                                OperacionInfo.CancelledOnSAT = Now
                                OperacionDAL.UpdateStatusCanceladoOnSATCFDI(OperacionInfo)
                            End If

                            ' The comprobante's SAT date is replaced with the current time before
                            ' the second status write, overwriting any earlier value.
                            ComprobanteInfo.isCancelledSAT = True
                            ComprobanteInfo.CancelledOnSAT = Now
                            m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)

                            Dim oInvoiceControlBAL As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_InvoiceControlBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_InvoiceControlBAL
                            If oInvoiceControlBAL.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC) Then
                                Dim SuccessCancelaCfd As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_FacturakServiceProxy = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_FacturakServiceProxy
                                Dim LlamadoExitoso As Boolean = SuccessCancelaCfd.CancelaCFDI(ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID)
                            End If
                        End If
                    Else
                        ' Unconfirmed: Res is -1 and the current SAT status fields are stored.
                        Res = -1
                        m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)
                    End If
                    Return Res
                Catch ex As Exception
                    If Not CancelaPorProblema Then
                        Res = -1
                    End If
                    Throw New Exception(String.Format("No fue posible cancelar el CFDI directamente con el SAT. {0}.", ex.Message))
                End Try
            Else
                ' Versions other than 1, 3 and 4 are rejected with an exception here, whereas
                ' CancelaComprobante returns 0 for them.
                Throw New Exception("Configuración general de Facturak está marcada como CFDs.")
            End If
        End Function

        ''' <summary>
        ''' Performs the PAC cancellation inside one database transaction: validates the motive,
        ''' gathers certificate, PAC credentials, operation and e-mail addresses, locks the CANC and
        ''' CONS series, checks folio balance for version 4, calls the PAC selected by PSECFDI,
        ''' queries the SAT status, assigns a folio and registers the pending cancellation before
        ''' committing. Returns the acuse XML; ComprobanteInfo is updated in place.
        ''' </summary>
        Public Function CancelaCFDI(ByRef ComprobanteInfo As CLS_ComprobanteInfo, ByVal GeneralConfigCPInfo As CartaPorteCore.EntityObjects.CLS_GeneralConfig_Info, ByVal Motivo As String,
                                    Optional ByVal FolioSustitucion As String = "", Optional EsNomina As Boolean = False) As String
            Dim XmlCancelado As String = String.Empty

            Dim Transaction As CLS_SqlCommandWithTransaction = Nothing
            Try
                ' An empty motive is rejected in every case, and motive "01" additionally needs a
                ' substitution folio.
                If String.IsNullOrEmpty(Motivo) Then
                    Throw New Exception("Se debe especificar el motivo de la cancelación")

                ElseIf Motivo.Equals("01") AndAlso String.IsNullOrEmpty(FolioSustitucion) Then
                    Throw New Exception("Se debe especificar el folio de sustitución cuando el motivo de cancelacion es 01 (Comprobante emitido con errores con relación)")

                End If

                ' A missing configuration is loaded once here, and if it is still Nothing the
                ' cancellation stops before any database work.
                If GeneralConfigCPInfo Is Nothing Then
                    Dim GeneralConfigCPBAL As New CLS_GeneralConfig_BAL
                    GeneralConfigCPInfo = GeneralConfigCPBAL.GetGeneralConfig()
                End If

                If GeneralConfigCPInfo Is Nothing Then Throw New Exception("No fue posible cargar la configuración general.")

                Dim CompaniaBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                Dim CompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = CompaniaBAL.GetCompaniaInfo()
                Dim CertificadoBAL As New CLS_CertificadoBAL
                ' The certificate active at the current moment is the one whose files and
                ' passwords are sent to the PAC.
                Dim CertificadoInfo As CLS_CertificadoInfo = CertificadoBAL.GetCertificadoActivo(Now)
                Dim ConfiguracionPacBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ConfiguracionPacBAL
                Dim ConfiguracionPacInfo As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_ConfiguracionPacInfo = ConfiguracionPacBAL.GetConfiguracionPAC
                Dim SerieBAL As New CLS_SerieBAL
                Dim OperacionDAO As New CLS_OperacionDAO
                Dim OperacionInfo As CLS_OperacionInfo = Nothing
                ' Payroll cancellations skip the operation lookup, so the sender address uses its
                ' fallback and no pending cancellation is registered further down.
                If Not EsNomina Then
                    OperacionInfo = OperacionDAO.GetOperacionByComprobante(SerieBAL.GetSerie(ComprobanteInfo.SerieId), ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                End If
                ' ReceptorEmailAddress takes the Estuder SMTP login and falls back to a fixed
                ' placeholder address; SenderEmailAddress takes the operation receptor's e-mail
                ' and falls back to ReceptorEmailAddress, so both always end non-empty.
                Dim ReceptorEmailAddress As String = String.Empty

                Dim _CLS_ClientConfiguration As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
                Dim estuderCfgInfo As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
                estuderCfgInfo = _CLS_ClientConfiguration.GetConfig()
                If Not estuderCfgInfo Is Nothing Then
                    ReceptorEmailAddress = estuderCfgInfo.SmtpLogin
                End If
                If String.IsNullOrWhiteSpace(ReceptorEmailAddress) Then
                    ReceptorEmailAddress = "noreply@mail.example"
                End If
                Dim SenderEmailAddress As String = String.Empty
                If Not OperacionInfo Is Nothing Then
                    SenderEmailAddress = OperacionInfo.Receptor.Email
                End If

                If String.IsNullOrWhiteSpace(SenderEmailAddress) Then
                    SenderEmailAddress = ReceptorEmailAddress
                End If


                Dim tcBAL As New CLS_TipoComprobanteBAL
                Dim tcInfo As CLS_TipoComprobanteInfo = tcBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
                ' The first character of the TipoCfd text, upper-cased, is passed to the Finkok
                ' call and to the pending registration; for example a text of "ingreso" yields
                ' "I", and an empty text would make Substring throw.
                Dim sTipoComprobante As String = tcInfo.TipoCfd.ToString.Substring(0, 1).ToUpper

                ' The transaction opens only after the read-only lookups and stays open across the
                ' remote PAC call and the status query until commit.
                Transaction = New CLS_SqlCommandWithTransaction(ConnectionString)
                'buscar y bloquear Serie Cancelaciones
                Dim SerieCancInfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerieWithTransact("CANC", Transaction)
                If SerieCancInfo Is Nothing Then
                    Throw New Exception(String.Format("No se encontró la Serie para cancelaciones: {0}", "CANC"))
                Else
                    ' Both series rows are locked by an update inside the transaction, so another
                    ' cancellation on the same database waits here until this one commits or rolls
                    ' back, serialising the folio reads below.
                    MOD_Funciones.LockBookByUpdate(CLS_SerieDAO.BookName, SerieCancInfo.Id, Transaction)
                End If

                'buscar y bloquear Serie Consultas
                Dim SerieConsInfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerieWithTransact("CONS", Transaction)
                If SerieConsInfo Is Nothing Then
                    Throw New Exception(String.Format("No se encontró la Serie para consultas de Estatus de cancelación: {0}", "CONS"))
                Else
                    MOD_Funciones.LockBookByUpdate(CLS_SerieDAO.BookName, SerieConsInfo.Id, Transaction)
                End If

                'Control de folios 
                Dim FolioControlBal As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_FoliosControlBAL With {
                .ConnectionString = ConnectionString
                }
                ' For version 4 the folio balance is checked under the transaction; equality still
                ' passes, e.g. 100 bought and 100 consumed continues while 101 consumed throws. A
                ' missing control record also throws.
                If GeneralConfigCPInfo.CFDVersion = 4 Then 'CFDIs de pruebas                   
                    Dim FolioControlInfo As CLS_FoliosControlInfo = FolioControlBal.GetFoliosControl(Transaction)
                    If FolioControlInfo Is Nothing OrElse FolioControlInfo.FolioConsumidos > FolioControlInfo.FoliosComprados Then
                        Throw New Exception("No hay folios disponibles. Favor de verificar.")
                    End If
                End If


                Dim objFactHdl As New CFDLib.Bussines.FacturaHandler
                Dim CfdiStatusInfo As CFDLib.Bussines.FacturaHandler.CfdiStatusInfo = Nothing
                ' Non-MXN amounts are divided by the exchange rate, e.g. Total 2000 with Paridad
                ' 20 sends 100; a zero rate leaves the total unchanged, and the currency
                ' comparison ignores case.
                Dim Total As Double = ComprobanteInfo.Total
                If String.Compare(ComprobanteInfo.Moneda, "MXN", True) <> 0 Then
                    If Decimal.Compare(ComprobanteInfo.Paridad, 0) <> 0 Then
                        Total = ComprobanteInfo.Total / ComprobanteInfo.Paridad
                    End If
                End If


                ' The PAC is chosen from the configured PSECFDI; a value not listed in any Case
                ' makes no call and leaves CfdiStatusInfo as Nothing.
                Select Case GeneralConfigCPInfo.PSECFDI
                    Case LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.EDICOM,
                         LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.SEGIMV2
                        ' Edicom and SEGIMV2 take user and password from the Facturak general
                        ' configuration and the PFX certificate, not from the PAC configuration
                        ' record.
                        Dim gCfgBal As New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}
                        Dim gCfgInfo = gCfgBal.LoadGeneralConfiguracion()
                        CfdiStatusInfo = objFactHdl.EdicomCancelaCFDI(GeneralConfigCPInfo.EnProduccion,
                                                                        gCfgInfo.UserName,
                                                                        gCfgInfo.Password,
                                                                        ComprobanteInfo.EmisorRFC,
                                                                        ComprobanteInfo.ReceptorRfc,
                                                                        ComprobanteInfo.UUID, Total,
                                                                        CertificadoInfo.PfxFile,
                                                                        CertificadoInfo.PfxPassword, Motivo, FolioSustitucion)
                    ' Finkok with version 4 uses the Comercio Digital call, sending key and
                    ' certificate files as base64 and receiving no motive or substitution folio;
                    ' other versions use the InvoiceOne call with the PFX instead.
                    Case LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.FINKOK
                        If GeneralConfigCPInfo.CFDVersion = 4 Then
                            Dim ConfigDoc As String
                            If tcInfo.IsRetencion Then
                                ConfigDoc = "reten1.0"
                            Else
                                ' Retention types use "reten1.0"; otherwise the document type is
                                ' "cfdi" followed by the comprobante's Version, e.g. Version "3.3"
                                ' gives "cfdi3.3".
                                ConfigDoc = String.Format("cfdi{0}", ComprobanteInfo.Version) ' OR ("reci1.0") "ctb1.0" "cfdi3.3" "cfdi3.2" (solo para cancelar comprobante facturak legacy de CFDIs VErsión 1.1)
                            End If
                            CfdiStatusInfo = objFactHdl.ComercioDigitalCancelaCFDI33(GeneralConfigCPInfo.EnProduccion,
                                                                                        ConfiguracionPacInfo.Usuario,
                                                                                        ConfiguracionPacInfo.Password,
                                                                                        ConfigDoc,
                                                                                        ComprobanteInfo.EmisorRFC,
                                                                                        ComprobanteInfo.UUID,
                                                                                        CertificadoInfo.Password,
                                                                                        Convert.ToBase64String(CertificadoInfo.KeyFileBytes),
                                                                                        Convert.ToBase64String(CertificadoInfo.CetificateFileBytes),
                                                                                        ReceptorEmailAddress,
                                                                                        SenderEmailAddress,
                                                                                        ComprobanteInfo.ReceptorRfc,
                                                                                        Total, sTipoComprobante)
                        Else
                            CfdiStatusInfo = objFactHdl.InvoiceOneCancelaCFDI(GeneralConfigCPInfo.EnProduccion,
                                                                            ConfiguracionPacInfo.Usuario,
                                                                            ConfiguracionPacInfo.Password,
                                                                            ComprobanteInfo.EmisorRFC,
                                                                            ComprobanteInfo.ReceptorRfc, Total,
                                                                            ComprobanteInfo.UUID,
                                                                            CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, Motivo, FolioSustitucion)
                        End If
                    ' InvoiceOne, FirmaM2, FacturasPeruanas and Carvajal share the same call with
                    ' PFX credentials, motive and substitution folio.
                    Case LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.INVOICEONE _
                    , LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.FIRMAM2 _
                     , LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.FACTURASPERUANAS _
                    , LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.CARVAJAL
                        CfdiStatusInfo = objFactHdl.InvoiceOneCancelaCFDI(GeneralConfigCPInfo.EnProduccion,
                                                                            ConfiguracionPacInfo.Usuario,
                                                                            ConfiguracionPacInfo.Password,
                                                                            ComprobanteInfo.EmisorRFC,
                                                                            ComprobanteInfo.ReceptorRfc, Total,
                                                                            ComprobanteInfo.UUID,
                                                                            CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, Motivo, FolioSustitucion)
                End Select

                ' A fresh Facturak BAL is assigned to the field before it maps the cancellation
                ' status below.
                ComprobanteFacturakBAL = New CLS_ComprobanteBAL

                ' Es asincrono el tema de cancelación en el momento de invocar CancelaCFDI no sabemos el estatus por eso se hace una consulta posterior
                Dim ResulCfdiStatus = CLS_ComprobanteBAL.GetCfdiStatus(ComprobanteInfo.EmisorRFC, ComprobanteInfo.ReceptorRfc, Total, ComprobanteInfo.UUID)
                ' The acuse is kept only when non-blank, and the status fields returned by the PAC
                ' are overwritten with those of the separate status query whenever that query
                ' returned something.
                If CfdiStatusInfo IsNot Nothing Then
                    If Not String.IsNullOrWhiteSpace(CfdiStatusInfo.AcuseXml) Then
                        ComprobanteInfo.AcuseCancelado = CfdiStatusInfo.AcuseXml
                    End If
                    If ResulCfdiStatus IsNot Nothing Then
                        CfdiStatusInfo.CodigoEstatus = ResulCfdiStatus.CodigoEstatus
                        CfdiStatusInfo.EsCancelable = ResulCfdiStatus.EsCancelable
                        CfdiStatusInfo.Estatus = ResulCfdiStatus.Estado
                        CfdiStatusInfo.EstatusCancelacion = ResulCfdiStatus.EstatusCancelacion
                    End If
                End If
                ' Cancelability defaults to True and turns False only when the status query
                ' returned a value mapped to NODEFINIDO; without a query result the comprobante's
                ' cancellation status is left as it was.
                Dim IsCancelable As Boolean = True
                If ResulCfdiStatus IsNot Nothing Then
                    Dim IsCancelableInfo As CLS_ComprobanteInfo.eEsCancelable =
                        LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_CancelacionCFDI.GetEnumEsCancelable(ResulCfdiStatus.EsCancelable)
                    If IsCancelableInfo = CLS_ComprobanteInfo.eEsCancelable.NODEFINIDO Then
                        IsCancelable = False
                    End If
                    ComprobanteFacturakBAL.SetComprobanteEstatusCancelacion(ComprobanteInfo, CfdiStatusInfo, GeneralConfigCPInfo.PSECFDI)
                End If

                Dim SerieBirtInfo As CLS_SerieInfo
                Dim NextFolioCan As Long
                ' A cancelled status draws a folio from the CANC serie, keeping any folio the
                ' comprobante already had so a repeated call reuses it; otherwise the next CONS
                ' folio records the status consultation.
                If LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_CancelacionCFDI.IsCancelled(ComprobanteInfo.EstatusCancelacion) Then
                    'Serie de consulta de estatus lock
                    SerieBirtInfo = SerieBAL.GetSerieFolio("CANC", ComprobanteInfo.FolioCancelacion, Transaction, False)
                    NextFolioCan = If(ComprobanteInfo.FolioCancelacion > 0, ComprobanteInfo.FolioCancelacion, SerieBirtInfo.NextFolio)
                    ComprobanteInfo.FolioCancelacion = NextFolioCan
                    ' The PAC name text is parsed into PSECFDICAN; this TryParse overload is
                    ' case-sensitive and leaves the enum's default value when the text does not
                    ' match.
                    [Enum].TryParse(Of LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI)(CfdiStatusInfo.PAC, ComprobanteInfo.PSECFDICAN)
                Else
                    SerieBirtInfo = SerieBAL.GetSerieFolio("CONS", 0, Transaction, False)
                    NextFolioCan = SerieBirtInfo.NextFolio
                End If

                ' For everything but payroll, the pending cancellation with its folio and the PAC
                ' response is written inside the same transaction as the series locks.
                If Not EsNomina Then
                    ComprobanteFacturakBAL.RegistrarCancelacionPendiente(ComprobanteInfo, ReceptorEmailAddress, SenderEmailAddress, sTipoComprobante, _
                                                                     OperacionInfo, CfdiStatusInfo, SerieBirtInfo, NextFolioCan, Motivo, FolioSustitucion)
                End If
                ' Commit comes before the cancelability check, so a non-cancelable result still
                ' leaves the pending record and folio committed while the caller gets an
                ' exception; Transaction is set to Nothing so the Catch does not roll back and
                ' Finally does not dispose it again.
                Transaction.CommitTransaction()
                Transaction.Dispose()
                Transaction = Nothing

                If IsCancelable = False Then
                    Throw New Exception(String.Format("El comprobante Serie: {0} Folio: {1} No es cancelable. Primero cancele los documentos relacionados.",
                                                      ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber))
                End If

                XmlCancelado = ComprobanteInfo.AcuseCancelado

            Catch ex As Exception
                ' Any failure before commit rolls back the locks and registrations; the message is
                ' wrapped with "CancelaCFDI:" without keeping the original exception as inner.
                If Not Transaction Is Nothing Then Transaction.RollBackTransaction()
                Throw New Exception(String.Format("CancelaCFDI: {0}", ex.Message))
            Finally
                If Not Transaction Is Nothing Then Transaction.Dispose()
            End Try

            Return XmlCancelado

        End Function

        ''' <summary>
        ''' Obtiene si la factura el recibida o se envio
        ''' </summary>
        ''' <param name="OperationBookId">Identificador del book de operación</param>
        ''' <returns>True si el book es el de recibida</returns>
        ''' <remarks></remarks>
        Public Function IsInvoiceReceived(ByVal OperationBookId As Integer) As Boolean
            Try
                Dim bkBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {
                    .ConnectionString = ConnectionString
                }
                ' The book name comes from the operation book Id through the eBook book lookup on
                ' ConnectionString.
                Dim BookName As String = bkBAL.GetBookName(OperationBookId)

                ' Only the exact, case-sensitive name "eFact_SRecibidas09" counts as received; any
                ' other name, or Nothing, gives False.
                Return (BookName = "eFact_SRecibidas09")

            Catch ex As Exception
                Throw New Exception(String.Format("IsInvoiceReceived:  {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Builds and sends the e-mail for a comprobante: picks a template, writes XML, optional
        ''' cancellation acuse, Crystal PDF and an extra report into the temp folder, resolves
        ''' recipients from the comprobante's e-mail list, sends by Outlook, SendGrid or SMTP,
        ''' stores the PDF when configured, marks the comprobante as sent and deletes the temp
        ''' files. Returns 1 once sending completes without throwing.
        ''' </summary>
        Public Function SendByMail(ByVal ComprobanteInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo, ByVal GeneralCfg As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo, ByVal PrintTemplateInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_PrintTemplateInfo, ConnectionInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo) As Integer
            Dim Rpt As New CrystalDecisions.CrystalReports.Engine.ReportDocument
            Try

                Dim ds As DataSet = Nothing
                Dim NameFileBase As String = ""
                Dim EdoCtaFileName As String = ""
                Dim AcuseFileName As String = ""

                Dim ReportFileName As String
                Dim CountEmailSend As Integer = 0
                Dim MailTemplateBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_MailTemplateBAL With {.ConnectionString = ConnectionString}
                Dim oTipoComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_TipoComprobanteBAL With {.ConnectionString = ConnectionString}

                Dim oSerieBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL With {.ConnectionString = ConnectionString}
                Dim oSerieInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo
                Dim EmailRulerBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_EmailRulerBAL
                Dim ComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL

                oSerieInfo = oSerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)

                ds = ComprobanteBAL.GetReportDataSource(ComprobanteInfo, oSerieInfo)
                Dim TipoComprobanteInfo = oTipoComprobanteBAL.GetTipoComprobante(oSerieInfo.OperationType)

                Dim MailTemplateInfo As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_MailTemplateInfo

                ' The Shared flag decides the template: after a cancellation the internal
                ' "SolicitudCancelacionFactura" template is used with XML and PDF forced on and
                ' plain SMTP; otherwise a rule-based template is tried first, then the one for the
                ' serie's comprobante type.
                If Not m_CanceloDocumento Then
                    MailTemplateInfo = EmailRulerBAL.GetMailTemplateRuler(ComprobanteInfo, oSerieInfo, ds)
                    If MailTemplateInfo Is Nothing Then
                        MailTemplateInfo = MailTemplateBAL.GetMailTemplateByTipoComprobante(TipoComprobanteInfo)
                    End If
                Else
                    Dim oInternalMailTemplateBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate
                    Dim oSolicitudCanInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                    oSolicitudCanInfo = oInternalMailTemplateBAL.GetEmailTemplate("SolicitudCancelacionFactura")
                    MailTemplateInfo = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_MailTemplateInfo
                    With MailTemplateInfo
                        .Body = oSolicitudCanInfo.Body
                        .DisplayName = oSolicitudCanInfo.DisplayName
                        .Email = oSolicitudCanInfo.EmailSender
                        .Subject = oSolicitudCanInfo.Subject
                        .SendPdfFile = True
                        .SendXmlFile = True
                        .SendByWebService = False
                        .SendByOutlook = False
                    End With
                End If


                Dim mEstuderConfigBAL As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration With {
                    .ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString
                }

                ' A Nothing configuration is loaded from the Estuder connection; the template's
                ' sender is then replaced by the SMTP login, so the sender stored on the template
                ' itself is not used.
                If GeneralCfg Is Nothing Then
                    GeneralCfg = mEstuderConfigBAL.GetConfig()
                End If
                If Not MailTemplateInfo Is Nothing Then
                    MailTemplateInfo.Email = GeneralCfg.SmtpLogin
                End If
                ' Prerequisites are checked in order: a template with a valid sender, a configured
                ' SMTP server, then a serie with a book; each failure throws its own message at
                ' the matching Else below.
                If Not MailTemplateInfo Is Nothing AndAlso Not String.IsNullOrEmpty(MailTemplateInfo.Email) AndAlso CLS_Email.IsValidEmailAddress(MailTemplateInfo.Email) Then
                    If Not String.IsNullOrEmpty(GeneralCfg.SmtpServer) Then

                        If oSerieInfo.BookId > 0 Then
                            Dim ReportArr As New List(Of String)

                            If Not Directory.Exists(TempDirectory) Then
                                Directory.CreateDirectory(TempDirectory)
                            End If

                            ' The base name comes from the global FormatOutputName pattern with
                            ' dataset variables replaced and passed through
                            ' DeleteCharactersFromFile, or otherwise serie plus folio, e.g. serie
                            ' "A" and folio 15 give the temp path followed by "A15"; the XML, the
                            ' PDF and their later deletion all reuse it.
                            If Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.FormatOutputName.Trim <> String.Empty Then
                                NameFileBase = String.Format("{0}{1}", LORVAVEX.PROCNASA.Funciones.mod_path_(TempDirectory), ComprobanteBAL.DeleteCharactersFromFile(ComprobanteBAL.ReplaceVariables(ds, gGeneralConfig.FormatOutputName)))
                            Else
                                NameFileBase = String.Format("{0}{1}{2}", LORVAVEX.PROCNASA.Funciones.mod_path_(TempDirectory), oSerieInfo.Serie.Trim, ComprobanteInfo.FolioNumber)
                            End If
                            If MailTemplateInfo.SendXmlFile Then
                                If Not ComprobanteInfo Is Nothing Then
                                    LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL.SaveToFile(ComprobanteInfo, NameFileBase)
                                    ReportArr.Add(String.Format("{0}.xml", NameFileBase))
                                Else
                                    Throw New Exception("Ocurrio un problema al generar el paquete de envio.")
                                End If
                            End If
                            Dim gCfgBal As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
                            Dim gCfgInfo As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = gCfgBal.LoadGeneralConfiguracion()

                            ' With auto-send enabled, a SAT-cancelled comprobante with a non-blank
                            ' acuse gets it written as AC_ plus serie, folio and a yyyyMMddHHmmss
                            ' timestamp, so repeated sends write separate receipt files.
                            If gCfgInfo.IsAutoSendAcuse Then
                                If Not Directory.Exists(TempDirectory) Then
                                    Directory.CreateDirectory(TempDirectory)
                                End If

                                AcuseFileName = String.Format("{0}AC_{1}{2}_{3}",
                                                        New Object() {LORVAVEX.PROCNASA.Funciones.mod_path_(TempDirectory),
                                                                      oSerieInfo.Serie.Trim,
                                                                      ComprobanteInfo.FolioNumber,
                                                                      Format(Now, "yyyyMMddHHmmss")})
                                If Not ComprobanteInfo Is Nothing Then
                                    If ComprobanteInfo.isCancelledSAT AndAlso ComprobanteInfo.AcuseCancelado.ToString.Trim <> "" Then
                                        File.WriteAllText(String.Format("{0}.xml", AcuseFileName), ComprobanteInfo.AcuseCancelado)
                                        ReportArr.Add(String.Format("{0}.xml", AcuseFileName))
                                    End If
                                Else
                                    Throw New Exception("Ocurrio un problema al generar el paquete de envio.")
                                End If
                            End If

                            ' The PDF needs a report dataset with at least one table; the Crystal
                            ' file name from LookForRPTPublished is joined to the temp folder
                            ' before loading.
                            If MailTemplateInfo.SendPdfFile Then
                                If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
                                    ReportFileName = String.Concat(LORVAVEX.PROCNASA.Funciones.mod_path_(TempDirectory), LookForRPTPublished(ComprobanteInfo))
                                    Rpt.Load(ReportFileName)

                                    Dim oComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL With {
                                        .ConnectionString = ConnectionString
                                    }
                                    If Not ConnectionInfo Is Nothing Then
                                        oComprobanteBAL.LoadQRCodeParameters(Rpt, ComprobanteInfo, ConnectionInfo)
                                    Else
                                        oComprobanteBAL.LoadQRCodeParameters(Rpt, ComprobanteInfo)
                                    End If
                                    ' Missing comprobante values are saved before export, and the
                                    ' QR code is built for the export and deleted right after it
                                    ' on the system connection.
                                    If ComprobanteBAL.FaltanValoresEnComprobante(ComprobanteInfo) Then
                                        ComprobanteBAL.Save(ComprobanteInfo, Date.MinValue)
                                    End If

                                    Dim oQRCodeBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_QRCodeBAL With {
                                        .ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                                    }
                                    oQRCodeBAL.BuildAndInsertQRCode(ComprobanteInfo)

                                    Dim DiskOpts As New CrystalDecisions.Shared.DiskFileDestinationOptions
                                    DiskOpts.DiskFileName = String.Format("{0}.pdf", NameFileBase)
                                    ' The export format is assigned twice; the later
                                    ' PortableDocFormat assignment is the one in effect, so the
                                    ' file written is a PDF named after the base name.
                                    Rpt.ExportOptions.ExportDestinationType = CrystalDecisions.[Shared].ExportDestinationType.DiskFile
                                    Rpt.ExportOptions.ExportFormatType = CrystalDecisions.[Shared].ExportFormatType.WordForWindows
                                    Rpt.ExportOptions.ExportFormatOptions = New CrystalDecisions.[Shared].PdfRtfWordFormatOptions
                                    Rpt.ExportOptions.ExportFormatType = CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat
                                    Rpt.ExportOptions.DestinationOptions = DiskOpts
                                    Rpt.Export()
                                    DiskOpts = Nothing
                                    oQRCodeBAL.DeleteQRCode(ComprobanteInfo)
                                Else
                                    Throw New Exception("No fue posible obtener la fuente de origen del reporte.")
                                End If
                            End If

                            ' A configured extra report runs its procedure with the comprobante's
                            ' control number and folio 0; when it returns rows and is a Crystal
                            ' report with a file path, it is exported as EdoCuenta_ plus the
                            ' control number, and its document is closed in its own Finally.
                            If MailTemplateInfo.SendIdReport > 0 Then
                                Dim rBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                                Dim rInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo

                                rInfo = rBAL.GetReport(MailTemplateInfo.SendIdReport)

                                Dim ht As New Hashtable
                                ht.Add("@NUMHUESPED", ComprobanteInfo.NumeroControl.ToString.Trim)
                                ht.Add("@FOLIO", 0)
                                Dim dt As DataTable = rBAL.GetReportTableFromStoredProcedure(rInfo, ht)
                                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                                    If rBAL.IsCrystalReport(MailTemplateInfo.SendIdReport) Then
                                        Dim rptPath = rBAL.GetRPTFilePath(Environment.CurrentDirectory, MailTemplateInfo.SendIdReport)
                                        If Not rptPath Is Nothing AndAlso rptPath.Trim <> "" Then
                                            Dim Rptf As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
                                            EdoCtaFileName = Path.Combine(TempDirectory, String.Format("EdoCuenta_{0}.pdf", ComprobanteInfo.NumeroControl.ToString.Trim))

                                            Try
                                                Rptf = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL.LoadRPT(rptPath, ht)
                                                Dim DiskOpts As New CrystalDecisions.Shared.DiskFileDestinationOptions With {
                                                    .DiskFileName = EdoCtaFileName
                                                }
                                                Rptf.ExportOptions.ExportDestinationType = CrystalDecisions.[Shared].ExportDestinationType.DiskFile
                                                Rptf.ExportOptions.ExportFormatType = CrystalDecisions.[Shared].ExportFormatType.WordForWindows
                                                Rptf.ExportOptions.ExportFormatOptions = New CrystalDecisions.[Shared].PdfRtfWordFormatOptions
                                                Rptf.ExportOptions.ExportFormatType = CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat
                                                Rptf.ExportOptions.DestinationOptions = DiskOpts
                                                Rptf.Export()
                                                DiskOpts = Nothing
                                            Finally
                                                If Rptf IsNot Nothing Then
                                                    Rptf.Close()
                                                    Rptf.Dispose()
                                                End If
                                            End Try
                                        End If
                                    End If
                                End If
                            End If

                            ' The attachment list is rebuilt from the template flags rather than
                            ' from the files actually written above, in the order XML, PDF, extra
                            ' report, acuse.
                            Dim ArrMails = ComprobanteInfo.Email.Split(";"c)
                            Dim MailToSend As New List(Of String)
                            If MailTemplateInfo.SendXmlFile Then MailToSend.Add(String.Format("{0}.xml", NameFileBase))
                            If MailTemplateInfo.SendPdfFile Then MailToSend.Add(String.Format("{0}.pdf", NameFileBase))
                            If MailTemplateInfo.SendIdReport > 0 Then MailToSend.Add(String.Format("{0}", EdoCtaFileName))
                            If gCfgInfo.IsAutoSendAcuse AndAlso ComprobanteInfo.isCancelledSAT AndAlso ComprobanteInfo.AcuseCancelado.Trim <> "" Then MailToSend.Add(String.Format("{0}.xml", AcuseFileName))
                            ReportArr = MailToSend
                            ' Recipients come from the comprobante's e-mail text split on
                            ' semicolons; trimmed entries that fail validation are dropped, the
                            ' first valid one goes to To and the rest to CC, e.g. three entries
                            ' with an invalid middle one give one To and one CC.
                            Dim recipientGroup As New List(Of String)
                            Dim ArrEmail = ComprobanteInfo.Email.Split(";"c)
                            If ArrEmail IsNot Nothing AndAlso ArrEmail.Length > 0 Then
                                For Each s As String In ArrEmail
                                    If CLS_Email.IsValidEmailAddress(s.Trim) Then
                                        recipientGroup.Add(s.Trim)
                                    End If
                                Next
                            End If
                            Dim _To As New List(Of String)
                            Dim _CC As New List(Of String)
                            If recipientGroup.Count > 0 Then
                                _To.Add(recipientGroup(0))
                                For index As Integer = 1 To recipientGroup.Count - 1
                                    _CC.Add(recipientGroup(index))
                                Next
                                recipientGroup.Clear()
                                recipientGroup.Add(_To(0))
                            End If
                            MailTemplateInfo.Subject = ComprobanteBAL.ReplaceVariables(ds, MailTemplateInfo.Subject)
                            MailTemplateInfo.Body = ComprobanteBAL.ReplaceVariables(ds, MailTemplateInfo.Body)
                            ' The {@UserName} and {@Password} placeholders get the end user's
                            ' contact data when the header's ClaveCliente is numeric and a contact
                            ' is found; otherwise they are blanked so the raw placeholders never
                            ' reach the recipient.
                            If ds.Tables("Book_Header").Rows.Count > 0 AndAlso IsNumeric(ds.Tables("Book_Header").Rows(0).Item("ClaveCliente")) Then
                                Dim UserBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.EndUser()
                                Dim EndUserInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo
                                EndUserInfo = UserBAL.GetContactInfoByClaveCliente(ds.Tables("Book_Header").Rows(0).Item("ClaveCliente"))
                                If Not IsNothing(EndUserInfo) Then
                                    MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("{@UserName}", EndUserInfo.UserName)
                                    MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("{@Password}", EndUserInfo.Password)
                                Else
                                    MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("{@UserName}", "")
                                    MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("{@Password}", "")
                                End If
                            Else
                                MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("{@UserName}", "")
                                MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("{@Password}", "")
                            End If
                            Try
                                ' Transport choice: Outlook when the template asks for it, the
                                ' SendGrid helper when the SMTP server, lower-cased, is the
                                ' SendGrid host, otherwise plain SMTP.
                                If MailTemplateInfo.SendByWebService = False Then
                                    If MailTemplateInfo.SendByOutlook Then
                                        CountEmailSend = CLS_Email.SendEmailByOutlook(MailTemplateInfo.Subject, MailTemplateInfo.Body, _To, _CC, ReportArr)
                                    Else
                                        If GeneralCfg.SmtpServer.ToLower = "smtp.sendgrid.net" Then
                                            CLS_Email.SendEmailBySendGrid(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass, MailTemplateInfo.Subject, MailTemplateInfo.Body, MailTemplateInfo.Email, MailTemplateInfo.DisplayName, _To, _CC, ReportArr)
                                        Else
                                            ' The global configuration is reloaded here and
                                            ' decides CC handling: with SeEnviaCC the CC list is
                                            ' passed separately, otherwise CC addresses are merged
                                            ' into To; both SMTP calls append a footer with the
                                            ' client name and administrator e-mail.
                                            Dim _BAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
                                            gGeneralConfig = _BAL.LoadGeneralConfiguracion()
                                            If gGeneralConfig.SeEnviaCC Then
                                                CountEmailSend = CLS_Email.SendEmailMessage _
                                                                           (GeneralCfg.SmtpServer,
                                                                            GeneralCfg.SmtpPort,
                                                                            GeneralCfg.SmtpLogin,
                                                                            GeneralCfg.SmtpPass,
                                                                            MailTemplateInfo.Email,
                                                                            MailTemplateInfo.DisplayName,
                                                                            _To,
                                                                            MailTemplateInfo.Subject,
                                                                            String.Format("{0} <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>{1} {2}",
                                                                                          MailTemplateInfo.Body, GeneralCfg.ClientName, GeneralCfg.AdministratorEmail),
                                                                            False, True, ReportArr, GeneralCfg.SmtpSSL, _CC)
                                            Else
                                                For Each strMail As String In _CC
                                                    _To.Add(strMail)
                                                Next
                                                CountEmailSend = CLS_Email.SendEmailMessage _
                                                                           (GeneralCfg.SmtpServer,
                                                                            GeneralCfg.SmtpPort,
                                                                            GeneralCfg.SmtpLogin,
                                                                            GeneralCfg.SmtpPass,
                                                                            MailTemplateInfo.Email,
                                                                            MailTemplateInfo.DisplayName,
                                                                            _To,
                                                                            MailTemplateInfo.Subject,
                                                                            String.Format("{0} <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>{1} {2}",
                                                                                          MailTemplateInfo.Body, GeneralCfg.ClientName, GeneralCfg.AdministratorEmail),
                                                                            False, True, ReportArr, GeneralCfg.SmtpSSL)
                                            End If
                                        End If
                                    End If
                                Else
                                    Dim MinetraToolService As New LORVAVEX.MINETRA.Satelites.Facturak.MinetraToolService.Service1
                                    Dim reportRuta As String = NameFileBase.Substring(InStrRev(NameFileBase, "\"))
                                    If _CC IsNot Nothing AndAlso _CC.Count > 0 Then
                                        For Each _c As String In _CC
                                            _To.Add(_c)
                                        Next
                                    End If
                                End If
                            Catch ex As Exception
                                ' Send errors are rewrapped with the inner exception's message
                                ' when there is one; the temp files stay on disk because cleanup
                                ' comes later in the method.
                                If ex.InnerException Is Nothing Then
                                    Throw New Exception(String.Format("Problemas al intentar envio de correo. Intente de nuevo por favor: [{0}]", ex.Message))
                                Else
                                    Throw New Exception(String.Format("Problemas al intentar envio de correo. Intente de nuevo por favor: [{0}][{1}]", ex.Message, ex.InnerException.Message))
                                End If
                            End Try

                            ' When PDFs are kept in the database and the comprobante has no PDF
                            ' path yet, the exported file is uploaded as the "PDFFile" attachment
                            ' of the comprobante record under the current user's initials.
                            If gCfgInfo.SavePDFInDB = True And ComprobanteInfo.PDFFile.Trim = "" Then
                                ComprobanteInfo.PDFFile = String.Format("{0}.pdf", NameFileBase)
                                If Not String.IsNullOrEmpty(ComprobanteInfo.PDFFile) Then
                                    If IO.File.Exists(ComprobanteInfo.PDFFile) Then
                                        Dim fileAttachBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL With {.ConnectionString = ConnectionString}
                                        fileAttachBAL.UploadFile(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile", LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales, ComprobanteInfo.PDFFile)
                                    End If
                                End If
                            End If
                            ' The comprobante is marked as sent only after the send step finished
                            ' without an exception.
                            ComprobanteInfo.IsSent = True
                            ComprobanteBAL.SetStatusEnvio(ComprobanteInfo)

                            ' Cleanup failures are swallowed so a locked temp file does not turn a
                            ' completed send into an error.
                            Try
                                If IO.File.Exists(String.Format("{0}.xml", NameFileBase)) Then IO.File.Delete(NameFileBase & ".xml")
                                If IO.File.Exists(String.Format("{0}.pdf", NameFileBase)) Then IO.File.Delete(NameFileBase & ".pdf")
                                If MailTemplateInfo.SendIdReport > 0 And IO.File.Exists(EdoCtaFileName) Then IO.File.Delete(EdoCtaFileName)
                                If IO.File.Exists(String.Format("{0}.xml", AcuseFileName)) Then IO.File.Delete(AcuseFileName & ".xml")
                            Catch
                            End Try
                            Return 1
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
                If Not Rpt Is Nothing Then
                    Rpt.Close()
                    Rpt.Dispose()
                End If
                Throw ex
            Finally
                ' The flag is reset whether the send succeeded or failed, so only the first
                ' SendByMail after a cancellation uses the cancellation template; the report
                ' document is closed here and, on error, also in the Catch.
                m_CanceloDocumento = False
                If Not Rpt Is Nothing Then
                    Rpt.Close()
                    Rpt.Dispose()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Makes the Crystal file of "Report_Fk_CCP_T" available in the temp folder: finds the
        ''' report by name, reads its attachment under "dbCONF_REPORTES", downloads it when absent
        ''' or when the cached size differs, and returns the bare file name. Returns an empty string
        ''' when OperationType is not positive or the attachment has no file name.
        ''' </summary>
        Public Function LookForRPTPublished(ByVal ComprobanteInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo) As String
            Dim BytesFile As Byte()
            Dim PathFile As String = ""
            Try
                If ComprobanteInfo.OperationType > 0 Then
                    Dim FileAttachDAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_FileAttach With {
                        .ConnectionString = ConnectionString
                    }
                    Dim reportBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                    Dim reportInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo

                    ' The lookup is by report name only; the comprobante's operation type gates
                    ' the lookup but does not choose the report.
                    reportInfo.Name = "Report_Fk_CCP_T"
                    If reportInfo Is Nothing Then
                        Throw New Exception("No se ha encontrado el reporte.")
                    End If
                    ' The first match of FindBy supplies the report Id, which is the key the
                    ' GetOrCreate methods used when attaching the file.
                    Dim _reportInfo = reportBAL.FindBy(reportInfo)
                    Dim _fileInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = FileAttachDAL.GetFileAttach("dbCONF_REPORTES", _reportInfo(0)?.Id)

                    If _fileInfo.FileName <> "" Then

                        PathFile = Path.Combine(TempDirectory, _fileInfo.FileName)
                        If Not Directory.Exists(TempDirectory) Then
                            Directory.CreateDirectory(TempDirectory)
                        End If
                        If Directory.Exists(TempDirectory) Then
                            If Not File.Exists(PathFile) Then
                                BytesFile = FileAttachDAL.GetFileData(_fileInfo.Id)
                                CLS_FileAccess.WriteFile(PathFile, BytesFile)
                            Else
                                ' A cached file is refreshed only when the stored FileSize is
                                ' positive and differs from the local length, e.g. a stored 52000
                                ' bytes against a local 51800 triggers a new download; only the
                                ' size is compared.
                                If _fileInfo.FileSize > 0 Then
                                    BytesFile = File.ReadAllBytes(PathFile)
                                    If Not BytesFile Is Nothing Then
                                        If Not BytesFile.Length = _fileInfo.FileSize Then
                                            BytesFile = FileAttachDAL.GetFileData(_fileInfo.Id)
                                            CLS_FileAccess.WriteFile(PathFile, BytesFile)
                                        End If
                                    End If
                                End If
                            End If
                            ' The bare name is returned because SendByMail prefixes the temp
                            ' folder itself; if the file is still absent the full path computed
                            ' above is returned instead.
                            If File.Exists(PathFile) Then
                                Return _fileInfo.FileName
                            End If
                        Else
                            Throw New Exception("No fue posible crear el directorio temporal para el archivo de Crystal Reports.")
                        End If
                    End If
                End If
                Return PathFile
            Catch ex As Exception
                Throw New Exception(String.Format("LookForRPTPublished: {0}", ex.Message), ex)
            End Try
        End Function

    End Class
End Namespace
