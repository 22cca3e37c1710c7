' Keeps the carta porte comprobante records and what they need. It creates the comprobante books
' for a year, saves records by inserting or updating after a duplicate check, registers predefined
' reports and installs stored procedures from embedded resource scripts. It also cancels CFDIs:
' CancelaComprobante and CancelaCFDIRetry both call CancelaCFDI. In one transaction, CancelaCFDI
' asks the configured provider to cancel, queries the CFDI status and assigns a folio from the
' CANC or CONS series, and the callers then update the operation and comprobante records.
' Instances share state through m_ComprobanteDAO, which holds the connection string, and
' m_ComprobanteCartaPorte_DAL, which several methods replace before use. The cancellation flag
' behind CanceloDocumento is Shared by all instances.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL.CONFIG
Imports LORVAVEX.PROCNASA.GLOBAL.constantes
Imports LORVAVEX.PROCNASA.GLOBAL.PROCNASAEnum

Imports CartaPorteCore.BusinessLayer
Imports CartaPorteCore.DataLayer
Imports CartaPorteCore.EntityObjects

Namespace BusinessLayer
Public Class CLS_ComprobanteCartaPorte_BAL

    ''' <summary>
    ''' Base name of the comprobante books. The yearly set is this prefix alone plus one book per
    ''' month named prefix, four-digit year and two-digit month, for example CP_Cfds202403 for March
    ''' 2024. The same string names the template used for monthly books and is the LIKE pattern in
    ''' VerifyExistingCFDBooks.
    ''' </summary>
    Public Const BookName_Prefix As String = "CP_Cfds"

    ''' <summary>
    ''' The DAO must be created first: the ConnectionString property read on the next line goes
    ''' through m_ComprobanteDAO and would fail on a null field if the order were swapped.
    ''' </summary>
    Public Sub New()
        m_ComprobanteDAO = New CLS_ComprobanteDAO
        m_ComprobanteCartaPorte_DAL = New CLS_ComprobanteCartaPorte_DAL With {.ConnectionString = ConnectionString}
    End Sub

    ''' <summary>
    ''' Holds the class's connection string (the ConnectionString property reads and writes it) and
    ''' runs field checks on books. CancelaComprobante replaces it with a new instance that carries
    ''' the same connection string.
    ''' </summary>
    Protected m_ComprobanteDAO As CLS_ComprobanteDAO
    'Acceso a BD para operaciones con complemento carta porte comprobante
    Protected m_ComprobanteCartaPorte_DAL As CLS_ComprobanteCartaPorte_DAL
    ''' <summary>
    ''' Comprobante logic from the invoicing layer; each cancellation method creates a new instance
    ''' here before using it.
    ''' </summary>
    Private ComprobanteFacturakBAL As CLS_ComprobanteBAL


    ''' <summary>
    ''' When True, CancelaComprobante calls the provider outside production, and neither
    ''' cancellation method takes its test-mode branch that throws after cancelling only in the
    ''' system.
    ''' </summary>
    Private IntegralTest As Boolean = False
    ''' <summary>
    ''' Delegates to m_ComprobanteDAO. The DAL built in the constructor received the value only at
    ''' construction time; assigning this property later writes to the DAO alone.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_ComprobanteDAO.ConnectionString
        End Get
        Set(ByVal value As String)
            m_ComprobanteDAO.ConnectionString = value
        End Set
    End Property
    ''' <summary>
    ''' Shared, so the last cancellation run on any instance decides the value seen by all of them.
    ''' </summary>
    Private Shared m_CanceloDocumento As Boolean
    ''' <summary>
    ''' Exposed as String over a Boolean. The setter runs CBool on the text, so "True", "False" or
    ''' numeric text are accepted and other text throws InvalidCastException; the getter returns
    ''' "True" or "False".
    ''' </summary>
    Public Property CanceloDocumento() As String
        Get
            Return m_CanceloDocumento
        End Get
        Set(ByVal value As String)
            m_CanceloDocumento = CBool(value)
        End Set
    End Property
    ''' <summary>
    ''' Checks the mail template book, then the comprobante books and template version, then the
    ''' operation book, in that order. Any failure is rethrown with a "ValidateDataBase:" prefix.
    ''' </summary>
    Public Shared Sub VerifyDataBase()
        Try
            'Verificando el configurador de Cuentas
            Dim TemplateBAL As CLS_MailTemplateBAL
            TemplateBAL = New CLS_MailTemplateBAL
            ' Single-line If: a missing book is created, and an existing one only has its fields
            ' checked.
            If TemplateBAL.CheckIfBookExists = False Then TemplateBAL.CreateBook() Else TemplateBAL.CheckFields()

            ' A fresh instance is needed because this method is Shared; it covers the comprobante
            ' books for the current and next year.
            Dim ComprobanteCP_BAL As CLS_ComprobanteCartaPorte_BAL = New CLS_ComprobanteCartaPorte_BAL
            ComprobanteCP_BAL.VerifyComprobanteBook()
            Dim OperacionBAL As New CLS_OperacionBAL
            If OperacionBAL.CheckIfBookExists = False Then OperacionBAL.CreateOperacionBook() Else OperacionBAL.CheckFields()

        Catch ex As Exception
            Throw New Exception(String.Format("ValidateDataBase: {0}", ex.Message))
        End Try
    End Sub

    Public Function VerifyComprobanteBook() As Boolean
        Try
            Dim Result As Boolean = True
            Dim theTemplate As New eBook.DataLayer.CLS_Template(BookName_Prefix)
            Result = (theTemplate.Cve_Doc > 0 AndAlso String.Compare("4.3.0.6", theTemplate.Version, True) > 0)

            If Result = True Then
                ' Runs before the yearly books are checked, so existing books have BLQxMES cleared
                ' and their fields restored first.
                VerifyExistingCFDBooks()
            End If

            'Verificando los libros para el Mes-Año Actual
            For Year As Integer = Now.Year To Now.Year + 1
                ' The loop covers two years, for example 2024 and 2025, so the coming year's
                ' monthly books exist before its first invoice is saved.
                If Not CheckIfBookExists(Year) Then
                    CreateComprobanteBook(Year)
                End If
            Next
            If Result = True Then
                ' The version is stamped only after the books are handled, so an exception above
                ' leaves the old version and the migration runs again on the next call.
                theTemplate.Version = "4.3.0.6"
                theTemplate.Update()
            End If

            Return True
        Catch ex As Exception
            Dim ErrorMessage As String = String.Format("CLS_ComprobanteBAL.VerifyComprobanteBook: {0}", ex.Message)
            Console.WriteLine(ErrorMessage)
            Throw New Exception(ErrorMessage)
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when the base book and all twelve monthly books of Year exist. All 13
    ''' names are checked with no early exit, and a single missing one leaves Result False because
    ''' it is ANDed with False.
    ''' </summary>
    Public Function CheckIfBookExists(ByVal Year As Integer) As Boolean
        Dim BookExists As Boolean = True
        Dim BookDoesNotExist As Boolean = False
        Try
            Dim Result As Boolean = True
            Dim BookName As String
            BookName = String.Format("{0}", BookName_Prefix)

            Dim theBook As New CLS_Book With {.ConnectionString = Me.ConnectionString}
            If theBook.ChkifBookExists(BookName) Then
                Result = Result And BookExists
            Else
                Result = Result And BookDoesNotExist
            End If
            ' "0#" pads to at least two digits: 2024 stays "2024" and month 3 becomes "03", which
            ' gives CP_Cfds202403.
            Dim StringYear As String = Format(Year, "0#")
            Dim StringMonth As String

            For MesId As Integer = 1 To 12
                StringMonth = Format(MesId, "0#")
                BookName = String.Format("{0}{1}{2}", BookName_Prefix, StringYear, StringMonth)
                If theBook.ChkifBookExists(BookName) Then
                    Result = Result And BookExists
                Else
                    Result = Result And BookDoesNotExist
                End If
            Next
            Return Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Creates whichever of the base book and the twelve monthly books of Year are missing. It
    ''' returns the last creation result, or 0 when every book already existed. Monthly books need
    ''' the template looked up by BookName_Prefix; if none is found, the method throws.
    ''' </summary>
    Public Function CreateComprobanteBook(ByVal Year As Integer) As Integer
        Try
            Dim Result As Integer
            Dim BookName As String
            BookName = String.Format("{0}", BookName_Prefix)

            Dim theBook As New CLS_Book With {.ConnectionString = Me.ConnectionString}
            If Not theBook.ChkifBookExists(BookName) Then
                ' Field checks on the base book run only when creation reports a positive result.
                Result = MOD_Funciones.CreateBook(BookName, "Comprobantes", True, False, 370, Me.ConnectionString)
                If Result > 0 Then m_ComprobanteDAO.CheckFields(BookName)
            End If

            Dim ComprobantesTemplate As New eBook.BusinessLayer.CLS_Template(BookName_Prefix)
            If ComprobantesTemplate.Id > 0 Then

                Dim StringYear As String = Format(Year, "0#")
                Dim StringMonth As String

                For MesId As Integer = 1 To 12
                    StringMonth = Format(MesId, "0#")
                    BookName = String.Format("{0}{1}{2}", BookName_Prefix, StringYear, StringMonth)
                    If Not theBook.ChkifBookExists(BookName) Then
                        ' The description combines the month name from
                        ' CLS_DateTime.GetMonthName_ESMX with the year text; each month book gets
                        ' only the template's fixed fields.
                        Result = MOD_Funciones.CreateBookOnlyWithFixedFields(BookName, String.Format("Comprobantes {0} de {1}", CLS_DateTime.GetMonthName_ESMX(MesId), StringYear), False, ComprobantesTemplate.Id, Me.ConnectionString)
                    End If
                    ' Result is not reset for each month, so this check follows the latest value
                    ' held in Result, which can come from a book created earlier in the loop.
                    If Result > 0 Then m_ComprobanteDAO.CheckFields(BookName)
                Next
            Else
                Throw New Exception("No fue posible encontrar la plantilla para los CFDs")
            End If

            Return Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Si existe un Libro de comprobantes con la bandera BLQxMES = 'Si'
    ''' se actualiza a BLQxMES = 'No'
    ''' Intenta restituir los campos a su estado original
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function VerifyExistingCFDBooks() As Boolean
        'Además, verificando si hay Libros con la bandera BLQxMES, para desactivarla!
        Dim SQLStatement As String
        ' Reads, from the system database, the active block entries whose description starts with
        ' the prefix, so it matches both the base book and monthly ones such as CP_Cfds202403.
        SQLStatement = String.Format("select b.cve_bloq, b.des_bloq from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and estatus = 'A';", BookName_Prefix)
        Dim BlqDt As DataTable = SqlHelper.ExecuteDatatable(SQLStatement, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        If BlqDt IsNot Nothing AndAlso BlqDt.Rows.Count > 0 Then
            For Each BlqDr As DataRow In BlqDt.Rows
                If Not IsDBNull(BlqDr("des_bloq")) Then
                    ' Only rows still flagged 'Si' change; the block key goes into the statement
                    ' as text taken from the query result.
                    SQLStatement = String.Format("Update dbconf_bloq set BLQxMES = 'No' where cve_bloq = {0} and BLQxMES = 'Si'", BlqDr("cve_bloq").ToString.Trim)
                    SqlHelper.ExecuteNonQuery(SQLStatement, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                    ' Fields are checked for every entry with a description, whether or not the
                    ' update above changed a row.
                    m_ComprobanteDAO.CheckFields(BlqDr("des_bloq").ToString.Trim)
                End If
            Next
        End If
        ' Always True; a failure in the queries propagates as an exception instead.
        Return True
    End Function

    ''' <summary>
    ''' Obtener tabla de comprobantes emitidos desde la tabla serie de facturak, ya que no están vinculadoss directamente a tabla de Operación.
    ''' Devuelve registros de comprobantes fiscales emitidos primero en GEN_CLAVESSAT_SERIE
    ''' </summary>
    ''' <param name="Anio">Anio al que pertenecería esa operación.</param>
    ''' <param name="Mes">Mes al que pertenecería esa operación.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetComprobantesEmitidosTable33(ByVal Anio As Integer, ByVal Mes As Integer, ByVal BaseDatos As String) As DataTable
        ' Reads, for Anio and Mes, the issued comprobantes from the series table through a new
        ' DAL. No ConnectionString is assigned to that DAL here, and it stays in the shared field
        ' for later calls.
        Try
            m_ComprobanteCartaPorte_DAL = New CLS_ComprobanteCartaPorte_DAL
            Dim ComprobantesDt As DataTable = m_ComprobanteCartaPorte_DAL.GetComprobantesEmitidosTable33(Anio, Mes, BaseDatos)
            Return ComprobantesDt

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Replaces the shared DAL with one that has no ConnectionString assigned here, then looks the
    ''' record up by UUID.
    ''' </summary>
    Public Function GetComprobante(ByVal UUID As String) As CLS_ComprobanteInfo
        m_ComprobanteCartaPorte_DAL = New CLS_ComprobanteCartaPorte_DAL
        Return m_ComprobanteCartaPorte_DAL.GetComprobante(UUID)
    End Function
    ''' <summary>
    ''' Actualiza estatus de cancelación del SAT en el Libro de Comprobantes
    ''' logrando con esto que todo sea consecuente y si modifica el estado del LC
    ''' automáticamente reflejará el estatus en todos los libros de Facturak.
    ''' </summary>
    ''' <param name="ComprobanteInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetComprobanteEmitidoVigente(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            ' A null record throws the "not found" message below instead of updating anything.
            If ComprobanteInfo IsNot Nothing Then
                m_ComprobanteCartaPorte_DAL = New CLS_ComprobanteCartaPorte_DAL With {.ConnectionString = Me.ConnectionString}
                Dim GeneralConfigBAL As CLS_GeneralConfigBAL = New CLS_GeneralConfigBAL With {.ConnectionString = Me.ConnectionString}
                Dim GeneralConfigInfo = GeneralConfigBAL.LoadGeneralConfiguracion

                ' When the general configuration stores PDFs in the database, PDFFile is blanked
                ' before the status update; otherwise the current value is kept. IIf evaluates
                ' both branches.
                ComprobanteInfo.PDFFile = IIf(GeneralConfigInfo.SavePDFInDB, String.Empty, ComprobanteInfo.PDFFile)

                ' The comprobante status is written first, and its result is what the method
                ' returns, whatever happens to the linked operation.
                Dim theResult As Integer = m_ComprobanteCartaPorte_DAL.UpdateStatusComprobante(ComprobanteInfo)

                Dim OperacionInfo As New CLS_OperacionInfo
                Dim OperacionDAO As New CLS_OperacionDAO
                Dim OperacionMain As New CLS_OperacionDAO
                Dim SerieInfo = New CLS_SerieInfo
                Dim SerieBAL = New CLS_SerieBAL()
                Dim theBook As New CLS_Book With {.ConnectionString = Me.ConnectionString}
                Dim BookName As String = theBook.GetBookName(ComprobanteInfo.OperationBookId)
                ' The operation is located through the series named in FolioSeries together with
                ' the comprobante's operation book and id.
                SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                ' When no operation matches, only the comprobante status is updated.
                OperacionInfo = OperacionMain.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                If OperacionInfo IsNot Nothing Then
                    ' A SAT cancellation marks the operation cancelled with the comprobante's
                    ' CancelledOn date and stamps the current time as the SAT date. Otherwise only
                    ' the SAT flag is cleared, and IsCancelled keeps its value.
                    If ComprobanteInfo.isCancelledSAT Then
                        OperacionInfo.IsCancelled = True
                        OperacionInfo.CancelledOn = ComprobanteInfo.CancelledOn
                        OperacionInfo.IsCancelledonSAT = True
                        OperacionInfo.CancelledOnSAT = Now
                    Else
                        OperacionInfo.IsCancelledonSAT = False
                    End If
                    ' actualiza el estado de cancelación en el SAT de la operación

                    m_ComprobanteCartaPorte_DAL.UpdateStatusCanceladoOnSATCFDI(OperacionInfo)
                End If
                Return theResult
            Else
                Throw New Exception("No se encontró la factura que intenta cancelar.")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Uses whichever DAL instance the shared field currently holds.
    ''' </summary>
    Public Function GetComprobante(ByVal SerieName As String, ByVal OperationId As Integer, ByVal MesesConsulta As Integer) As CLS_ComprobanteInfo
        Return m_ComprobanteCartaPorte_DAL.GetComprobante(SerieName, OperationId, MesesConsulta)
    End Function
    ''' <summary>
    ''' Saves a comprobante inside the caller's transaction and returns the DAL's insert or update
    ''' result.
    ''' </summary>
    Public Function Save(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Transaction As CLS_SqlCommandWithTransaction, Optional ByVal Fechafacturacion As Date = Nothing) As Integer
        Try
            Dim Result As Integer

            ' Book creation uses the class connection string, outside Transaction, so books
            ' created here remain even if the caller rolls back.
            If Not CheckIfBookExists(ComprobanteInfo.InvoiceDate.Year) Then CreateComprobanteBook(ComprobanteInfo.InvoiceDate.Year)
            ' ExisteComprobante also sets ComprobanteInfo.Id, which the Update branch relies on to
            ' target the existing row.
            If Not ExisteComprobante(ComprobanteInfo, Fechafacturacion) Then
                Result = m_ComprobanteCartaPorte_DAL.Insert(ComprobanteInfo, Transaction)
            Else
                Result = m_ComprobanteCartaPorte_DAL.Update(ComprobanteInfo, Transaction, Fechafacturacion)
            End If

            Return Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Esta función determina si el comprobante ya se había
    ''' Emitido, esto se determina no solo por la serieId y
    ''' el Folio, sino también comparando el UUID.
    ''' </summary>
    ''' <param name="ComprobanteInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExisteComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal Fechafacturacion As Date = Nothing) As Boolean
        ' Decides whether the comprobante is already stored and writes the found Id into
        ' ComprobanteInfo, or 0 when it is new.
        Try
            Dim comprobanteInfoSFolio As CLS_ComprobanteInfo
            'Validar si ya se emitió el CFDI bajo el criterio de SERIE FOLIO!
            If ComprobanteInfo.Version = "3.0" OrElse ComprobanteInfo.Version = "3.2" Then
                'Verificando si ya se emitió el CFD por UUID
                comprobanteInfoSFolio = m_ComprobanteCartaPorte_DAL.GetComprobanteByUUID(ComprobanteInfo)
            Else
                'Verificando si ya se emitió el CFD por Serie y Folio
                comprobanteInfoSFolio = m_ComprobanteCartaPorte_DAL.GetComprobanteBySerieFolio(ComprobanteInfo, Fechafacturacion)

                If comprobanteInfoSFolio IsNot Nothing Then
                    'Si la serie y el folio coinciden, no obstante, podrían estar duplicados
                    If comprobanteInfoSFolio.UUID <> ComprobanteInfo.UUID Then
                        'Verificar si está duplicado este comprobante!
                        comprobanteInfoSFolio = m_ComprobanteCartaPorte_DAL.GetComprobanteByUUID(ComprobanteInfo)

                    End If
                End If
            End If


            ' Example: a stored record with serie A, folio 10 and UUID X, and an incoming A-10
            ' with UUID Y. The UUID lookup for Y returns nothing, so Id becomes 0, the result is
            ' False and Save inserts a new row.
            If comprobanteInfoSFolio IsNot Nothing Then
                ComprobanteInfo.Id = comprobanteInfoSFolio.Id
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
    ''' Registers the predefined transfer report under a fixed name, reusing the existing record if
    ''' there is one, with two numeric equality filters for the operation book and operation id. The
    ''' report file is attached only when the record allows updates.
    ''' </summary>
    Public Sub GetOrCreateReporteComplementoCartaPorteTraslado()
        Try
            Dim ReportId As Integer = 0
            Dim ReportName As String = "Report_Fk_CCP_T"
            Dim ReportBAL As New CLS_ReportBAL

            Dim ReportInfo As CLS_ReportInfo = ReportBAL.GetReport(ReportName)

            ' The report definition stores this fixed statement; the report's data comes from the
            ' filters defined below.
            Dim SQLStatement As String = "Select 1"
            ' A missing report, or one with a non-positive Id, is replaced by a new definition
            ' object.
            If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then
                ReportInfo = New CLS_ReportInfo
            End If

            With ReportInfo
                .Name = ReportName
                .Description = "Datos generales Complemento Carta Porte Traslado"
                .ReportType = CLS_ReportInfo.eReportType.PreDefinido
                .SQLStatement = SQLStatement

                Dim Questions As New List(Of CLS_ReportQuestionInfo)
                Dim Question As New CLS_ReportQuestionInfo
                With Question
                    .FilterName = "@OPERACIONBOOKID"
                    .FilterPrompt = "Operacion book"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                Questions.Add(Question)
                Question = New CLS_ReportQuestionInfo
                With Question
                    .FilterName = "@OPERACIONID"
                    .FilterPrompt = "Operacion Id"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                Questions.Add(Question)
                ' The definition and its questions are saved only when ActualizarPorChk is set on
                ' the loaded or new record.
                If .ActualizarPorChk Then
                    ReportId = ReportBAL.Save(ReportInfo, Questions)
                End If
                ' An existing report keeps its own Id. A new one takes the Id returned by Save,
                ' and that value stays 0 if Save was skipped.
                If .Id > 0 Then
                    ReportId = .Id
                Else
                    ReportId = ReportId
                End If
            End With
            ' Guardar el Reporte adjunto dentro de la configuración de reportes  antes obtenido o creado
            If ReportInfo.ActualizarPorChk Then
                'Obteniendo el Archivo del Reporte:
                Dim rpt_data = My.Resources.Rpt_Fk_CCP_T_v1_6
                ' The attachment is linked to the report through ProgramSec "dbCONF_REPORTES" and
                ' IdSec, so ReportId must be known before this point.
                Dim FilesBAL As New CLS_FileAttach
                Dim FileAttach As New CLS_FileAttachInfo
                With FileAttach
                    .ProgramSec = "dbCONF_REPORTES"
                    .IdSec = ReportId
                    .AttachDate = Now
                    .FileName = "Rpt_Fk_CCP_T_v1_6.rpt"
                    .FileData = rpt_data
                    FilesBAL.Save(FileAttach)
                End With
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("GetOrCreateReporteComplementoCartaPorteTraslado: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Obtener el reporte para complemento Carta Porte
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetOrCreateReporteCartaPorte()
        ' Same registration as the transfer report, but the query comes from a resource script and
        ' there are four numeric filters: operation book, operation id, year and month.
        Try
            Dim ReportId As Integer = 0
            Dim ReportName As String = "Carta_Porte"
            Dim ReportBAL As New CLS_ReportBAL

            Dim ReportInfo As CLS_ReportInfo = ReportBAL.GetReport(ReportName)

            ' The script names its configuration database with the token "dbsConfig99"; it is
            ' replaced with the configured database name before being stored.
            Dim SQLStatement As String = My.Resources.usp_DatosGeneralesCartaPorte.Replace("dbsConfig99", LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbEstuder)

            If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then
                ReportInfo = New CLS_ReportInfo
            End If

            With ReportInfo
                .Name = ReportName
                .Description = "Datos generales Complemento Carta Porte"
                .ReportType = CLS_ReportInfo.eReportType.PreDefinido
                .SQLStatement = SQLStatement

                Dim Questions As New List(Of CLS_ReportQuestionInfo)
                Dim Question As New CLS_ReportQuestionInfo
                With Question
                    .FilterName = "@OPERACIONBOOKID"
                    .FilterPrompt = "Operacion book"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                Questions.Add(Question)
                Question = New CLS_ReportQuestionInfo
                With Question
                    .FilterName = "@OPERACIONID"
                    .FilterPrompt = "Operacion Id"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                Questions.Add(Question)

                Question = New CLS_ReportQuestionInfo
                With Question
                    .FilterName = "@ANIO"
                    .FilterPrompt = "Año"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                Questions.Add(Question)

                Question = New CLS_ReportQuestionInfo
                With Question
                    .FilterName = "@MES"
                    .FilterPrompt = "Mes"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                Questions.Add(Question)

                ' Saving is again limited to records with ActualizarPorChk set.
                If .ActualizarPorChk Then
                    ReportId = ReportBAL.Save(ReportInfo, Questions)
                End If
                ' Like the transfer report, an existing Id wins over the value returned by Save.
                If .Id > 0 Then
                    ReportId = .Id
                Else
                    ReportId = ReportId
                End If
            End With
            ' Guardar el Reporte adjunto dentro de la configuración de reportes  antes obtenido o creado
            If ReportInfo.ActualizarPorChk Then
                'Obteniendo el Archivo del Reporte:
                Dim rpt_data = My.Resources.Rpt_ComplementoCartaPortev1_2
                ' The report file is linked to the report configuration through ReportId and
                ' replaces nothing else.
                Dim FilesBAL As New CLS_FileAttach
                Dim FileAttach As New CLS_FileAttachInfo
                With FileAttach
                    .ProgramSec = "dbCONF_REPORTES"
                    .IdSec = ReportId
                    .AttachDate = Now
                    .FileName = "Rpt_ComplementoCartaPortev1_2.rpt"
                    .FileData = rpt_data
                    FilesBAL.Save(FileAttach)
                End With
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("GetOrCreateReporteCartaPorte: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Alterar o Crear Procedimiento almacenado "USP_CP_FK_COMPROBANTE"
    ''' que inserta o actualiza el comprobante de Carta Porte, en el Libro E
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AlterCreateProcedure_USP_CP_FK_Comprobante()
        ' Each AlterCreateProcedure method installs a stored procedure from a resource script that
        ' holds the placeholder "<CREATEALTER>". The method swaps in CREATE when the procedure is
        ' absent and ALTER when it exists, so the script can run again to deploy changes.
        Try
            Dim SQLStatement As String
            If Not SqlHelper.StoreProcedureExists("USP_CP_FK_COMPROBANTE") Then
                SQLStatement = My.Resources.USP_CP_FK_Comprobante.Replace("<CREATEALTER>", "CREATE")
            Else
                SQLStatement = My.Resources.USP_CP_FK_Comprobante.Replace("<CREATEALTER>", "ALTER")
            End If
            ' Runs against the class connection string; a failure is rethrown with the method
            ' name.
            SqlHelper.ExecuteNonQuery(SQLStatement, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Comprobante: {0}", ex.Message))
        End Try
    End Sub
    Public Sub AlterCreateProcedure_USP_CP_FK_Conceptos()
        Try
            Dim SQLStatement As String
            If Not SqlHelper.StoreProcedureExists("USP_CP_FK_CONCEPTOS") Then
                SQLStatement = My.Resources.USP_CP_FK_Conceptos.Replace("<CREATEALTER>", "CREATE")
            Else
                SQLStatement = My.Resources.USP_CP_FK_Conceptos.Replace("<CREATEALTER>", "ALTER")
            End If
            SqlHelper.ExecuteNonQuery(SQLStatement, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Conceptos: {0}", ex.Message))
        End Try
    End Sub
    Public Sub AlterCreateProcedure_USP_CP_FK_EsMaterialPeligroso()
        Try
            Dim SQLStatement As String
            If Not SqlHelper.StoreProcedureExists("USP_CP_FK_ESMATERIALPELIGROSO") Then
                SQLStatement = My.Resources.USP_CP_FK_EsMaterialPeligroso.Replace("<CREATEALTER>", "CREATE")
            Else
                SQLStatement = My.Resources.USP_CP_FK_EsMaterialPeligroso.Replace("<CREATEALTER>", "ALTER")
            End If
            SqlHelper.ExecuteNonQuery(SQLStatement, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_EsMaterialPeligroso: {0}", ex.Message))
        End Try
    End Sub
    Public Sub AlterCreateProcedure_USP_CP_FK_Maestra()
        Try
            Dim SQLStatement As String
            If Not SqlHelper.StoreProcedureExists("USP_CP_FK_MAESTRA") Then
                SQLStatement = My.Resources.USP_CP_FK_Maestra.Replace("<CREATEALTER>", "CREATE")
            Else
                SQLStatement = My.Resources.USP_CP_FK_Maestra.Replace("<CREATEALTER>", "ALTER")
            End If
            SqlHelper.ExecuteNonQuery(SQLStatement, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Maestra: {0}", ex.Message))
        End Try
    End Sub
    Public Sub AlterCreateProcedure_USP_CP_FK_Mercancias()
        Try
            Dim SQLStatement As String
            If Not SqlHelper.StoreProcedureExists("USP_CP_FK_MERCANCIAS") Then
                SQLStatement = My.Resources.USP_CP_FK_MERCANCIAS.Replace("<CREATEALTER>", "CREATE")
            Else
                SQLStatement = My.Resources.USP_CP_FK_MERCANCIAS.Replace("<CREATEALTER>", "ALTER")
            End If
            SqlHelper.ExecuteNonQuery(SQLStatement, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Mercancias: {0}", ex.Message))
        End Try
    End Sub
    Public Sub AlterCreateProcedure_USP_CP_FK_QrCode()
        Try
            Dim SQLStatement As String
            If Not SqlHelper.StoreProcedureExists("USP_CP_FK_QRCODE") Then
                SQLStatement = My.Resources.USP_CP_FK_QrCode.Replace("<CREATEALTER>", "CREATE")
            Else
                SQLStatement = My.Resources.USP_CP_FK_QrCode.Replace("<CREATEALTER>", "ALTER")
            End If
            SqlHelper.ExecuteNonQuery(SQLStatement, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_QrCode: {0}", ex.Message))
        End Try
    End Sub
    Public Sub AlterCreateProcedure_USP_CP_FK_Ubicacion()
        Try
            Dim SQLStatement As String
            If Not SqlHelper.StoreProcedureExists("USP_CP_FK_UBICACION") Then
                SQLStatement = My.Resources.USP_CP_FK_UBICACION.Replace("<CREATEALTER>", "CREATE")
            Else
                SQLStatement = My.Resources.USP_CP_FK_UBICACION.Replace("<CREATEALTER>", "ALTER")
            End If
            SqlHelper.ExecuteNonQuery(SQLStatement, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Ubicacion: {0}", ex.Message))
        End Try
    End Sub
    Public Sub AlterCreateProcedure_USP_CP_FK_Ubicaciones()
        Try
            Dim SQLStatement As String
            If Not SqlHelper.StoreProcedureExists("USP_CP_FK_UBICACIONES") Then
                SQLStatement = My.Resources.USP_CP_FK_UBICACIONES.Replace("<CREATEALTER>", "CREATE")
            Else
                SQLStatement = My.Resources.USP_CP_FK_UBICACIONES.Replace("<CREATEALTER>", "ALTER")
            End If
            SqlHelper.ExecuteNonQuery(SQLStatement, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Ubicaciones: {0}", ex.Message))
        End Try
    End Sub
    Public Sub AlterCreateProcedure_USP_CP_FK_TiposFigura()
        Try
            Dim SQLStatement As String
            If Not SqlHelper.StoreProcedureExists("USP_CP_FK_TIPOSFIGURA") Then
                SQLStatement = My.Resources.USP_CP_FK_TIPOSFIGURA.Replace("<CREATEALTER>", "CREATE")
            Else
                SQLStatement = My.Resources.USP_CP_FK_TIPOSFIGURA.Replace("<CREATEALTER>", "ALTER")
            End If
            SqlHelper.ExecuteNonQuery(SQLStatement, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_TiposFigura: {0}", ex.Message))
        End Try
    End Sub
    Public Sub AlterCreateProcedure_USP_CP_FK_CartaPorte()
        Try
            Dim SQLStatement As String
            If Not SqlHelper.StoreProcedureExists("USP_CP_FK_CartaPorte") Then
                SQLStatement = My.Resources.USP_CP_FK_CartaPorte.Replace("<CREATEALTER>", "CREATE")
            Else
                SQLStatement = My.Resources.USP_CP_FK_CartaPorte.Replace("<CREATEALTER>", "ALTER")
            End If
            SqlHelper.ExecuteNonQuery(SQLStatement, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_CartaPorte: {0}", ex.Message))
        End Try
    End Sub
    Public Sub AlterCreateProcedure_USP_CP_FK_Autotransporte()
        Try
            Dim SQLStatement As String
            If Not SqlHelper.StoreProcedureExists("USP_CP_FK_AUTOTRANSPORTE") Then
                SQLStatement = My.Resources.USP_CP_FK_AUTOTRANSPORTE.Replace("<CREATEALTER>", "CREATE")
            Else
                SQLStatement = My.Resources.USP_CP_FK_AUTOTRANSPORTE.Replace("<CREATEALTER>", "ALTER")
            End If
            SqlHelper.ExecuteNonQuery(SQLStatement, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_Autotransporte: {0}", ex.Message))
        End Try
    End Sub
    Public Sub AlterCreateProcedure_USP_CP_FK_AutotransporteDet()
        Try
            Dim SQLStatement As String
            If Not SqlHelper.StoreProcedureExists("USP_CP_FK_AUTOTRANSPORTEDET") Then
                SQLStatement = My.Resources.USP_CP_FK_AUTOTRANSPORTEDET.Replace("<CREATEALTER>", "CREATE")
            Else
                SQLStatement = My.Resources.USP_CP_FK_AUTOTRANSPORTEDET.Replace("<CREATEALTER>", "ALTER")
            End If
            SqlHelper.ExecuteNonQuery(SQLStatement, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("AlterCreateProcedure_USP_CP_FK_AutotransporteDet: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the AlterCreate methods, this only creates the procedure. An existing
    ''' usp_DATOS_MERCANCIAS is left unchanged even if the resource script differs, and the same
    ''' holds for GetFolAct and usp_CopyOperation below.
    ''' </summary>
    Public Sub CreateProcedure_DatosMercanciasCartaPorte()
        Try
            If Not SqlHelper.StoreProcedureExists("usp_DATOS_MERCANCIAS") Then
                Dim SQLStatement = My.Resources.usp_DatosMercancias
                SqlHelper.ExecuteNonQuery(SQLStatement, ConnectionString)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CreateProcedure_DatosMercanciasCartaPorte: {0}", ex.Message))
        End Try
    End Sub
    Public Sub CreateProcedure_GetFolAct()
        Try
            If Not SqlHelper.StoreProcedureExists("GetFolAct") Then
                Dim SQLStatement = My.Resources.dbo_GetFolAct
                SqlHelper.ExecuteNonQuery(SQLStatement, ConnectionString)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CreateProcedure_GetFolAct: {0}", ex.Message))
        End Try
    End Sub
    Public Sub CreateProcedure_CopyOperation()
        Try
            If Not SqlHelper.StoreProcedureExists("usp_CopyOperation") Then
                Dim SQLStatement = My.Resources.usp_CopyOperation
                SqlHelper.ExecuteNonQuery(SQLStatement, ConnectionString)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CreateProcedure_CopyOperation: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' desde la factura de carta porte se crear otra factura con la misma informacion 
    ''' pero para poder cobrar y solo queda como una pre factura o cotizacion para 
    ''' validar la informacion
    ''' </summary>
    ''' <param name="ComprobanteId"></param>
    ''' <param name="ComprobanteBookId"></param>
    ''' <param name="SerieName"></param>
    ''' <returns>
    ''' La salida es True si se copió y generó la Pre-Factura desde la factura proveniente de otro libro
    ''' </returns>
    ''' <remarks></remarks>
    Public Function CopyAndCreateOperationFromCartaPorte(ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, ByVal SerieName As String) As Boolean
        ' Makes a pre-invoice by copying the operation behind a comprobante through
        ' usp_CopyOperation. It returns True unless the lookup or the procedure fails.
        Try
            Dim ComprobanteBAL As New CLS_ComprobanteBAL

            Dim theComprobante As New CLS_ComprobanteInfo
            theComprobante.Id = ComprobanteId
            theComprobante.ComprobanteBookId = ComprobanteBookId
            theComprobante.FolioSeries = SerieName
            ' Loads the full record from the Id, book and series; the copy needs its
            ' OperationBookId and OperationId.
            theComprobante = ComprobanteBAL.GetComprobante(theComprobante)

            Dim Params As New Hashtable
            Params.Add("@OperacionBookId", theComprobante.OperationBookId)
            Params.Add("@OperacionId", theComprobante.OperationId)
            ' The copy is attributed to the logged-in user.
            Params.Add("@Usr", LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login)
            ' Runs on the system connection, with 900 as the last argument.
            Dim DtResult As DataTable = SqlHelper.GetTableFromStoredProcedure("usp_CopyOperation", Params, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 900)
            If DtResult.Rows.Count > 0 Then
                ' The procedure reports this error through its first result cell, so a SQL syntax
                ' error message is the one returned text that is turned into an exception.
                If DtResult.Rows(0).ItemArray(0).ToString.Contains("Incorrect syntax near") Then
                    Throw New Exception("No se realizo la copia de la pre-factura.")
                End If
            End If
            Return True
        Catch ex As Exception
            ' Failures are written to the console and rethrown with a fixed label.
            Dim theErrormessage As String = String.Format("CLS_ComprobanteBAL.CopyAndCreateOperationFromComprobante: {0}", ex.Message)
            Console.WriteLine(theErrormessage)
            Throw New Exception(theErrormessage)
        End Try
    End Function
    ''' <summary>
    ''' Obtiene el comprobante de carta porte por Serie y folio
    ''' </summary>
    ''' <param name="SerieName"></param>
    ''' <param name="FolioNumber"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetComprobanteBySerieFolioCP(ByVal SerieName As String, ByVal FolioNumber As String) As CLS_ComprobanteInfo
        Return m_ComprobanteCartaPorte_DAL.GetComprobanteBySerieFolioCP(SerieName, FolioNumber)
    End Function
    ''' <summary>
    ''' En base a lo configurado en la configuración general
    ''' Determina el ambiente de CFDI (Producción o Prueba)
    ''' Mandar a cancelar  a traves del PAC
    ''' Registra en Operaciones, la fecha de Cancelación si se canceló el documento
    ''' Registra la cancelación como pendiente si no se logra cancelar desde primer intento
    ''' </summary>
    ''' <param name="ComprobanteInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CancelaComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal EsPago As Boolean = False) As Integer
        ' ResInt stays 0 when the configured version is not CFD, CFDI22 or CFDI33, so the method
        ' returns 0 without doing anything. The Finally block turns ResInt into the Shared
        ' CanceloDocumento flag.
        Dim ResInt As Integer
        Try
            If ComprobanteInfo Is Nothing Then
                Throw New Exception("No se encontró la factura que intenta cancelar.")
            Else

                ' Two configurations are read: the carta porte one decides version, environment
                ' and provider, and the invoicing one decides PDF storage.
                Dim CartaPorteConfigBal As New CLS_GeneralConfig_BAL With {.ConnectionString = Me.ConnectionString}
                Dim GeneralConfigCPInfo = CartaPorteConfigBal.GetGeneralConfig

                Dim FacturakConfigBAL As New CLS_GeneralConfigBAL With {.ConnectionString = Me.ConnectionString}
                Dim GeneralConfigFkInfo = FacturakConfigBAL.LoadGeneralConfiguracion

                'SI se pretende emitir CFDs y es el módulo equivocado!
                Dim ComprobanteBOOKIdIsReceived As Boolean = IsInvoiceReceived(ComprobanteInfo.OperationBookId)
                ' The cancellation runs only for these three version values; any other value skips
                ' the whole block.
                If GeneralConfigCPInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD Or GeneralConfigCPInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI22 Or GeneralConfigCPInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                    Dim CancelCFD As Boolean = False
                    Try
                        Dim Result As Boolean = False

                        ' The provider is asked to cancel only for issued (not received)
                        ' comprobantes that have a UUID, in production or when IntegralTest is
                        ' set. Every other case goes straight to the local cancellation below.
                        If ComprobanteBOOKIdIsReceived = False AndAlso Not String.IsNullOrWhiteSpace(ComprobanteInfo.UUID) AndAlso (GeneralConfigCPInfo.EnProduccion OrElse Me.IntegralTest) Then
                            CancelaCFDI(ComprobanteInfo, GeneralConfigCPInfo, False)

                            Result = ComprobanteInfo.isCancelledSAT
                        Else
                            ' Local-only path: received invoices, records without a UUID, or test
                            ' mode without IntegralTest.
                            Result = True
                        End If

                        If Result Then
                            ResInt = 1
                            'OK :)
                            Dim SerieBAL = New CLS_SerieBAL()
                            ' Received invoices are matched through the "Recibidas" series; issued
                            ' ones through their own series.
                            Dim SerieInfo = If(ComprobanteBOOKIdIsReceived, SerieBAL.GetSeriesBySerie("Recibidas"), SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries))
                            ComprobanteFacturakBAL = New CLS_ComprobanteBAL
                            Dim OperacionMain As New CLS_OperacionDAO

                            ' Payments that arrive without an operation id get it from their
                            ' poliza, found by folio and UUID.
                            If EsPago AndAlso ComprobanteInfo.OperationId <= 0 Then
                                ComprobanteInfo.OperationId = ComprobanteFacturakBAL.GetOperationIdByPoliza(ComprobanteInfo.FolioNumber, ComprobanteInfo.UUID, SerieInfo, OperacionMain)
                            End If

                            'Cancelar Operación y Registrar Folio de Cancelación en Comprobante
                            Dim OperacionInfo As CLS_OperacionInfo = OperacionMain.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                            ' The operation is marked cancelled at the current time, whether or
                            ' not the SAT has confirmed.
                            If OperacionInfo IsNot Nothing Then
                                OperacionInfo.IsCancelled = True
                                OperacionInfo.CancelledOn = Now
                                OperacionMain.UpdateStatusCancelado(OperacionInfo)
                            End If

                            ' A new DAO with the same connection string is used for the remaining
                            ' updates in this branch.
                            m_ComprobanteDAO = New CLS_ComprobanteDAO With {.ConnectionString = Me.ConnectionString}
                            ComprobanteInfo.IsCancelled = True
                            ComprobanteInfo.CancelledOn = Now
                            ComprobanteInfo.SendToHub = False
                            ' With PDFs kept in the database, the PDFFile value is cleared and the
                            ' stored file attached to the comprobante book record is deleted.
                            If GeneralConfigFkInfo.SavePDFInDB Then ComprobanteInfo.PDFFile = String.Empty
                            Dim FileFieldAttachmentBAL = New CLS_FileFieldAttachmentBAL()
                            If GeneralConfigFkInfo.SavePDFInDB Then FileFieldAttachmentBAL.DeleteFile(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile")

                            ' Outside production, a status of NoEncontradoEnPendientes is recorded
                            ' as Cancelado.
                            If ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.NoEncontradoEnPendientes AndAlso Not GeneralConfigCPInfo.EnProduccion Then
                                ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                            End If
                            m_ComprobanteDAO.UpdateStatusCancelado(ComprobanteInfo)

                            ' Test mode: the comprobante and operation are already saved as
                            ' cancelled at this point.
                            If Not GeneralConfigCPInfo.EnProduccion AndAlso Not Me.IntegralTest Then
                                'Prueba
                                CancelCFD = True
                                ' ResInt is still 1 here, so the Finally block sets
                                ' CanceloDocumento True even though 0 is returned.
                                If EsPago Then
                                    Return 0
                                Else
                                    ' The exception signals a system-only cancellation. CancelCFD
                                    ' is True, so the catch keeps ResInt at 1 and the records stay
                                    ' cancelled.
                                    Throw New Exception("El proyecto está configurado en modo Prueba la cancelación solo se realiza en el Sistema.")
                                End If
                            Else
                                ' The SAT dates and flags are copied to the operation and the
                                ' comprobante only after a confirmed SAT cancellation.
                                If ComprobanteInfo.isCancelledSAT Then
                                    If OperacionInfo IsNot Nothing Then
                                        OperacionInfo.IsCancelledonSAT = ComprobanteInfo.isCancelledSAT
                                        OperacionInfo.CancelledOnSAT = ComprobanteInfo.CancelledOnSAT
                                        OperacionMain.UpdateStatusCanceladoOnSATCFDI(OperacionInfo)
                                    End If
                                    m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)

                                    Dim InvoiceControlBal = New CLS_InvoiceControlBAL()
                                    ' The invoice control entry for serie, folio and issuer RFC is
                                    ' removed, and only when that succeeds is the remote service
                                    ' told about the cancellation by RFC and UUID.
                                    Dim EliminaRES As Boolean = InvoiceControlBal.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC)

                                    If EliminaRES Then
                                        Dim FacturakServiceBAL = New CLS_FacturakServiceProxy()
                                        Dim RESDelete As Boolean = FacturakServiceBAL.CancelaCFDI(ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID)
                                    End If

                                End If

                            End If
                        Else
                            ' The provider did not confirm, so ResInt is -1 and the status
                            ' returned by CancelaCFDI is stored as pending.
                            ResInt = -1
                            m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)
                        End If
                    Catch ex As Exception
                        ' Errors before the test-mode branch turn ResInt into -1; the test-mode
                        ' exception keeps it at 1.
                        If Not CancelCFD Then ResInt = -1
                        Throw New Exception(String.Format("No fue posible cancelar el CFDI directamente con el SAT. {0}", ex.Message))
                    End Try
                End If
            End If
            Return ResInt
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs on every exit, including exceptions, so CanceloDocumento always reflects the
            ' final ResInt.
            CanceloDocumento = ResInt > 0


        End Try
    End Function
    ''' <summary>
    ''' Solo se encarga de Cancelar El Comprobante y los actualiza en la tabla de comprobantes
    ''' Se inicia una Transacción, se cancela el cfdi si es necesario contra el pac
    ''' si no se realizo la cancelación de forma autómatica se fue actualizado el procedimiento almacenado
    ''' getTimbrado etc... compara los estados de los documentos del SAT, y se manda llamar esta opcion
    ''' 
    ''' </summary>
    ''' <param name="ComprobanteInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CancelaCFDIRetry(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal EsPago As Boolean = False) As Integer
        ' Repeats the provider cancellation for a comprobante already cancelled in the system. On
        ' confirmation it updates only the SAT flags and dates, never IsCancelled. It returns 1 on
        ' success, -1 when still pending, and 0 for payments without a UUID or test-mode payments.
        Dim ResInt As Integer
        ' This configuration is loaded without assigning a connection string.
        Dim CartaPorteConfigBal As New CLS_GeneralConfig_BAL
        Dim GeneralConfigCPInfo = CartaPorteConfigBal.GetGeneralConfig


        'SI se pretende emitir CFDs y es el módulo equivocado!
        If GeneralConfigCPInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD Or GeneralConfigCPInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI22 Or GeneralConfigCPInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
            Dim CancelCFD As Boolean = False
            Try
                ' si el regitro es de un comprobante que no fue cancelado, se hace la cancelacion, pero como
                ' es creado solo para carta porte o para la nota de credito, es cancelar en el sistema,
                ' se regresa 0 y no se hace ni un cambio
                If EsPago AndAlso String.IsNullOrEmpty(ComprobanteInfo.UUID) Then
                    ' A payment created only in the system has no UUID, so there is nothing to
                    ' cancel with the provider and nothing changes.
                    Return 0
                End If
                Dim Result As Boolean = False
                ' Unlike CancelaComprobante, the provider is called here regardless of environment
                ' or IntegralTest.
                CancelaCFDI(ComprobanteInfo, GeneralConfigCPInfo, False)
                Result = ComprobanteInfo.isCancelledSAT
                If Result Then
                    ResInt = 1
                    ' Set as soon as the SAT confirms, before any test-mode exception below.
                    CanceloDocumento = True
                    If ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.NoEncontradoEnPendientes AndAlso Not GeneralConfigCPInfo.EnProduccion Then
                        ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                    End If
                    m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)
                    ' In test mode the SAT status is already stored; payments return 0 and other
                    ' documents throw.
                    If Not GeneralConfigCPInfo.EnProduccion AndAlso Not Me.IntegralTest Then
                        'Prueba
                        CancelCFD = True
                        If EsPago Then
                            Return 0
                        Else
                            Throw New Exception("El proyecto está configurado en modo Prueba la cancelación solo se realiza en el Sistema.")
                        End If
                    Else
                        If ComprobanteInfo.isCancelledSAT Then
                            Dim SerieBAL = New CLS_SerieBAL()
                            Dim SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                            ComprobanteFacturakBAL = New CLS_ComprobanteBAL
                            Dim OperacionMain As New CLS_OperacionDAO

                            ' For payments the operation id is always looked up again by poliza,
                            ' even when one is already set.
                            If EsPago Then
                                ComprobanteInfo.OperationId = ComprobanteFacturakBAL.GetOperationIdByPoliza(ComprobanteInfo.FolioNumber, ComprobanteInfo.UUID, SerieInfo, OperacionMain)
                            End If

                            'Cancelar Operación y Registrar Folio de Cancelación en Comprobante
                            Dim OperacionInfo As CLS_OperacionInfo = OperacionMain.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                            If OperacionInfo IsNot Nothing Then
                                OperacionInfo.IsCancelledonSAT = True
                                OperacionInfo.CancelledOnSAT = Now
                                OperacionMain.UpdateStatusCanceladoOnSATCFDI(OperacionInfo)
                            End If

                            ' The comprobante's SAT date is reset to the current time and saved a
                            ' second time after the operation update.
                            ComprobanteInfo.isCancelledSAT = True
                            ComprobanteInfo.CancelledOnSAT = Now
                            m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)

                            ' Same clean-up as CancelaComprobante: delete the invoice control
                            ' entry, then notify the service only if the delete succeeded.
                            Dim InvoiceControlBal = New CLS_InvoiceControlBAL()
                            Dim EliminaRES As Boolean = InvoiceControlBal.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC)

                            If EliminaRES Then
                                Dim FacturakServiceBAL = New CLS_FacturakServiceProxy()
                                Dim RESDelete As Boolean = FacturakServiceBAL.CancelaCFDI(ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID)
                            End If
                        End If
                    End If
                Else
                    ' Not yet confirmed: the status is stored and -1 tells the caller to retry
                    ' later.
                    ResInt = -1
                    m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)
                End If

                Return ResInt
            Catch ex As Exception
                If CancelCFD = False Then ResInt = -1
                Throw New Exception(String.Format("No fue posible cancelar el CFDI directamente con el SAT. {0}.", ex.Message))
            End Try
        Else
            ' Versions outside CFD, CFDI22 and CFDI33 throw here instead of returning 0 as
            ' CancelaComprobante does.
            Throw New Exception("Configuración general de Facturak está marcada como CFDs.")
        End If
    End Function
    ''' <summary>
    ''' Cancela el CFDI directamente contra el ambiente.
    ''' Registra el estatus de Cancelación solo de forma enunciativa Con Serie CONS ()
    ''' </summary>
    ''' <param name="ComprobanteInfo"></param>
    ''' <param name="GeneralConfigCPInfo">Configuración general para cfdi en Estuder NET</param>
    ''' <param name="EsNomina"></param>
    ''' <returns></returns>
    ''' 
    ''' <remarks></remarks>
    Public Function CancelaCFDI(ByRef ComprobanteInfo As CLS_ComprobanteInfo, ByVal GeneralConfigCPInfo As CartaPorteCore.EntityObjects.CLS_GeneralConfig_Info, Optional ByVal EsNomina As Boolean = False) As String
        ' Asks the provider to cancel, reads the SAT status back into ComprobanteInfo, and records
        ' the attempt with a folio from the CANC series when cancelled or the CONS series
        ' otherwise. Both series are locked in one transaction that is committed before the method
        ' returns the cancellation receipt XML.
        Dim RES As String = String.Empty
        Dim oTrans As CLS_SqlCommandWithTransaction = Nothing
        Try
            ' Callers may pass Nothing; the configuration is then loaded here, and if it is still
            ' missing the method throws.
            If GeneralConfigCPInfo Is Nothing Then
                Dim GeneralConfigCPBAL As New CLS_GeneralConfig_BAL
                GeneralConfigCPInfo = GeneralConfigCPBAL.GetGeneralConfig
            End If
            If GeneralConfigCPInfo Is Nothing Then
                Throw New Exception("No fue posible cargar la configuración general.")
            End If

            'Extraer Datos de la Compañía:
            Dim CompaniaBAL As New CLS_CompaniaBAL
            Dim CompaniaInfo = CompaniaBAL.GetCompaniaInfo

            'Cargar Certificados de Facturak:
            Dim CertificadoBAL As New CLS_CertificadoBAL
            ' The certificate active at the current time signs the cancellation request.
            Dim CertificadoInfo = CertificadoBAL.GetCertificadoActivo(Now)
            'Cargar la configuración del PAC:
            Dim ConfigurationPacBAL As New CLS_ConfiguracionPacBAL
            Dim ConfiguracionPacInfo = ConfigurationPacBAL.GetConfiguracionPAC
            Dim SerieBAL = New CLS_SerieBAL()
            Dim OperacionMain As New CLS_OperacionDAO

            Dim OperacionInfo As CLS_OperacionInfo = Nothing
            ' Payroll cancellations skip the operation lookup, so they also skip the receptor
            ' email and the pending-cancellation record.
            If Not EsNomina Then OperacionInfo = OperacionMain.GetOperacionByComprobante(SerieBAL.GetSerie(ComprobanteInfo.SerieId), ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)

            Dim EmailReceptor As String = String.Empty
            Dim SmtpLogin As String = String.Empty
            Dim EstuderConfigBal As New CLS_ClientConfiguration
            Dim ConfigInfo As CLS_EstuderConfigurationInfo = EstuderConfigBal.GetConfig
            ' The sender address comes from the client SMTP login when set, otherwise from a fixed
            ' fallback.
            If ConfigInfo IsNot Nothing Then SmtpLogin = ConfigInfo.SmtpLogin
            If String.IsNullOrWhiteSpace(SmtpLogin) Then
                SmtpLogin = "soporte@correo.example"
            End If
            ' The receptor email falls back to the sender address when the operation has none.
            If OperacionInfo IsNot Nothing Then EmailReceptor = OperacionInfo.Receptor.Email
            If String.IsNullOrWhiteSpace(EmailReceptor) Then EmailReceptor = SmtpLogin

            Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)

            ' First character of the document type's enum name, upper-cased; a name starting with
            ' "e" gives "E".
            Dim TipoRelacionTXT As String = TipoComprobanteInfo.TipoCfd.ToString.Substring(0, 1).ToUpper
            ' Everything from here to the commit, including the series folio reads and locks, runs
            ' in this transaction.
            oTrans = New CLS_SqlCommandWithTransaction(Me.ConnectionString)

            Dim SerieCancelacionInfo = SerieBAL.GetSeriesBySerieWithTransact("CANC", oTrans)
            If SerieCancelacionInfo Is Nothing Then Throw New Exception(String.Format("No se encontró la Serie para cancelaciones: {0}", "CANC"))
            ' Locking the series rows keeps two concurrent cancellations from taking the same CANC
            ' or CONS folio.
            LockBookByUpdate(CLS_SerieDAO.BookName, SerieCancelacionInfo.Id, oTrans)

            Dim SerieConsultasInfo = SerieBAL.GetSeriesBySerieWithTransact("CONS", oTrans)
            If SerieConsultasInfo Is Nothing Then Throw New Exception(String.Format("No se encontró la Serie para consultas de Estatus de cancelación: {0}", "CONS"))
            LockBookByUpdate(CLS_SerieDAO.BookName, SerieConsultasInfo.Id, oTrans)

            'Verificar si el consultar el Estatus de comprobante y la cancelación son compatibles
            Dim FoliosControlBAL As New CLS_FoliosControlBAL With {.ConnectionString = Me.ConnectionString}
            ' For CFDI33 outside production, an exception is thrown when the folio control is
            ' missing or more folios are consumed than bought.
            If GeneralConfigCPInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 AndAlso Not GeneralConfigCPInfo.EnProduccion Then
                Dim FoliosControlInfo = FoliosControlBAL.GetFoliosControl(oTrans)
                If FoliosControlInfo Is Nothing OrElse FoliosControlInfo.FolioConsumidos > FoliosControlInfo.FoliosComprados Then Throw New Exception("No hay folios disponibles. Favor de verificar.")
            End If


            Dim Result As New CFDLib.Bussines.FacturaHandler
            Dim Informacion As CFDLib.Bussines.FacturaHandler.CfdiStatusInfo = Nothing

            ' Foreign-currency totals are divided by the exchange rate: Total 20000 with Paridad
            ' 20 sends 1000. A zero rate leaves the total unchanged, and so does "MXN" in any
            ' letter case.
            Dim theTotal As Double = ComprobanteInfo.Total
            If String.Compare(ComprobanteInfo.Moneda, "MXN", True) <> 0 Then
                'Calculando el Total en Moneda Extranjera
                If ComprobanteInfo.Paridad <> 0 Then
                    theTotal = (ComprobanteInfo.Total / ComprobanteInfo.Paridad)
                End If
            End If

            ' The provider setting selects the cancellation call. A provider not listed leaves
            ' Informacion as Nothing, and the method then relies only on the status query.
            Select Case GeneralConfigCPInfo.PSECFDI
                Case CLS_GeneralConfigInfo.ePSECFDI.Edicom
                    Dim GeneralConfigFkBal As New CLS_GeneralConfigBAL With {.ConnectionString = Me.ConnectionString}
                    Dim GeneralConfigFkInfo = GeneralConfigFkBal.LoadGeneralConfiguracion
                    ' This provider uses the invoicing configuration's user and password with the
                    ' PFX certificate.
                    Informacion = Result.EdicomCancelaCFDI(GeneralConfigCPInfo.EnProduccion, GeneralConfigFkInfo.UserName, GeneralConfigFkInfo.Password, ComprobanteInfo.EmisorRFC, _
                                                        ComprobanteInfo.ReceptorRfc, ComprobanteInfo.UUID, theTotal, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword)
                Case CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                    If GeneralConfigCPInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        ' Under CFDI33 this provider also receives a document type text:
                        ' "reten1.0" for retention documents, otherwise "cfdi" plus the version,
                        ' for example "cfdi3.3". It is sent with the key and certificate as Base64
                        ' and both emails.
                        Dim ReciboTimbresStr = If(TipoComprobanteInfo.IsRetencion, "reten1.0", String.Format("cfdi{0}", ComprobanteInfo.Version))

                        Informacion = Result.ComercioDigitalCancelaCFDI33(GeneralConfigCPInfo.EnProduccion, ConfiguracionPacInfo.Usuario, ConfiguracionPacInfo.Password, ReciboTimbresStr, ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID, _
                                                           CertificadoInfo.Password, Convert.ToBase64String(CertificadoInfo.KeyFileBytes), Convert.ToBase64String(CertificadoInfo.CetificateFileBytes), SmtpLogin, EmailReceptor, ComprobanteInfo.ReceptorRfc, theTotal, TipoRelacionTXT)
                    Else
                        Informacion = Result.InvoiceOneCancelaCFDI(GeneralConfigCPInfo.EnProduccion, ConfiguracionPacInfo.Usuario, ConfiguracionPacInfo.Password, ComprobanteInfo.EmisorRFC, ComprobanteInfo.ReceptorRfc, theTotal, ComprobanteInfo.UUID, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword)
                    End If
                Case CLS_GeneralConfigInfo.ePSECFDI.IDColl1, CLS_GeneralConfigInfo.ePSECFDI.IDColl2, CLS_GeneralConfigInfo.ePSECFDI.SWSapien, CLS_GeneralConfigInfo.ePSECFDI.ecodex
                    ' These four providers share the generic call with the PAC credentials and the
                    ' PFX certificate.
                    Informacion = Result.InvoiceOneCancelaCFDI(GeneralConfigCPInfo.EnProduccion, ConfiguracionPacInfo.Usuario, ConfiguracionPacInfo.Password, ComprobanteInfo.EmisorRFC, ComprobanteInfo.ReceptorRfc, theTotal, ComprobanteInfo.UUID, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword)
            End Select

            Dim nextSerieCancelaFolio As Long
            ComprobanteFacturakBAL = New CLS_ComprobanteBAL

            'Analizando si ya devolvió el Estatus
            Dim CfdiStatusInfo As CLS_CfdiStatusInfo = CLS_ComprobanteBAL.GetCfdiStatus(ComprobanteInfo.EmisorRFC, ComprobanteInfo.ReceptorRfc, theTotal, ComprobanteInfo.UUID)
            ' The receipt XML is kept when present, and the status fields from the provider answer
            ' are overwritten by the separate status query when that query returned data.
            If Informacion IsNot Nothing Then
                If Not String.IsNullOrWhiteSpace(Informacion.AcuseXml) Then ComprobanteInfo.AcuseCancelado = Informacion.AcuseXml
                If CfdiStatusInfo IsNot Nothing Then
                    Informacion.CodigoEstatus = CfdiStatusInfo.CodigoEstatus
                    Informacion.EsCancelable = CfdiStatusInfo.EsCancelable
                    Informacion.Estatus = CfdiStatusInfo.Estado
                    Informacion.EstatusCancelacion = CfdiStatusInfo.EstatusCancelacion
                End If
            End If

            ' Treated as cancelable unless the status query says the document cannot be cancelled.
            Dim IsCancelable As Boolean = True
            If CfdiStatusInfo IsNot Nothing Then
                Dim EsCancelableEnum = CLS_CancelacionCFDI.GetEnumEsCancelable(CfdiStatusInfo.EsCancelable)
                If EsCancelableEnum = CLS_ComprobanteInfo.eEsCancelable.NoSePuedeCancelar Then
                    IsCancelable = False
                End If

                ' The cancellation status is written into ComprobanteInfo only when a status was
                ' obtained.
                ComprobanteFacturakBAL.SetComprobanteEstatusCancelacion(ComprobanteInfo, Informacion, GeneralConfigCPInfo.PSECFDI)
            End If

            ' Once cancelled, a folio already assigned to the comprobante is kept; otherwise the
            ' next CANC folio is used, so a retry reuses its earlier folio.
            If CLS_CancelacionCFDI.IsCancelled(ComprobanteInfo.EstatusCancelacion) Then
                SerieCancelacionInfo = SerieBAL.GetSerieFolio("CANC", ComprobanteInfo.FolioCancelacion, oTrans, False)
                nextSerieCancelaFolio = If(ComprobanteInfo.FolioCancelacion > 0, ComprobanteInfo.FolioCancelacion, SerieCancelacionInfo.NextFolio)
                ComprobanteInfo.FolioCancelacion = nextSerieCancelaFolio
                If Informacion IsNot Nothing Then
                    Dim PSECFDI As String = Informacion.PAC
                    ' The provider name returned is parsed into PSECFDICAN; on a failed parse
                    ' TryParse stores the enum default.
                    [Enum].TryParse(Of CLS_GeneralConfigInfo.ePSECFDI)(PSECFDI, ComprobanteInfo.PSECFDICAN)
                End If
            Else
                ' Not cancelled yet: the attempt takes the next folio from the CONS series.
                SerieCancelacionInfo = SerieBAL.GetSerieFolio("CONS", 0, oTrans, False)
                nextSerieCancelaFolio = SerieCancelacionInfo.NextFolio
            End If

            ' Records the attempt with the chosen series and folio, for both cancelled and pending
            ' outcomes.
            If Not EsNomina Then ComprobanteFacturakBAL.RegistrarCancelacionPendiente(ComprobanteInfo, SmtpLogin, EmailReceptor, TipoRelacionTXT, OperacionInfo, Informacion, SerieCancelacionInfo, nextSerieCancelaFolio)

            ' Committed before the cancelable check, so the recorded status and folio persist even
            ' when the exception below is thrown. Setting oTrans to Nothing keeps the catch and
            ' Finally blocks from rolling back or disposing it again.
            oTrans.CommitTransaction()
            oTrans.Dispose()
            oTrans = Nothing

            If Not IsCancelable Then
                Throw New Exception(String.Format("El comprobante Serie: {0} Folio: {1} No es cancelable. Primero cancele los documentos relacionados.", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber))
            End If

            ' ComprobanteInfo is updated in place, so callers read isCancelledSAT and
            ' EstatusCancelacion from it after this returns.
            Return ComprobanteInfo.AcuseCancelado
        Catch ex As Exception
            ' Rolls back only if the failure happened before the commit.
            If oTrans IsNot Nothing Then oTrans.RollBackTransaction()
            Throw New Exception(String.Format("CancelaCFDI: {0}", ex.Message))
        Finally
            If oTrans IsNot Nothing Then oTrans.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Determinar si una Operación es Cuenta por Pagar
    ''' a partir de la configuracion del libro de Facturak
    ''' </summary>
    ''' <param name="OperationBookId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsInvoiceReceived(ByVal OperationBookId As Integer) As Boolean
        ' An operation counts as a received invoice only when its book name equals
        ' "eFact_SRecibidas09" exactly, with case-sensitive string equality.
        Try
            Dim theBook As New CLS_Book With {.ConnectionString = Me.ConnectionString}
            Dim BookName As String = theBook.GetBookName(OperationBookId)
            Return (BookName = "eFact_SRecibidas09")

        Catch ex As Exception
            Throw New Exception(String.Format("IsInvoiceReceived:  {0}", ex.Message))
        End Try
    End Function


End Class
End Namespace
