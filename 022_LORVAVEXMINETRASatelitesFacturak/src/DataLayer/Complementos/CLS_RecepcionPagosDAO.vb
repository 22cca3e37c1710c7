' Reads and writes electronic-invoice payment complements, stored across six logical books whose
' physical table names are looked up at run time through CLS_MAESTRA.GetHeaderTableName and
' spliced into SQL text. The books form a tree linked by ids: each child row stores its parent's
' NUM_DOC in OperacionId, so GetEntityObject loads the top record, then its payments, then their
' related documents and tax groups, then withholdings and transfers, with one query for every
' child list. Removal never deletes rows: it negates NUM_DOC, and most readers filter on num_doc >
' 0. Other members install or refresh report procedures from embedded script resources, build
' report queries and check installment amounts.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace DataLayer.Complementos
    ''' <summary>
    ''' Most methods build their own CLS_MAESTRA, hand it Me.ConnectionString and resolve the books
    ''' they need before composing SQL, so no resolved table name is kept between calls.
    ''' </summary>
    Public Class CLS_RecepcionPagosDAO
        Inherits CLS_BaseDataObject

#Region "Constantes Miembro"
        ''' <summary>
        ''' Logical name of the top-level book; Insert, Update, GetComplementoByGenericId and
        ''' GetComplementoByOperationId resolve it to a table.
        ''' </summary>
        Private Const m_BookName As String = "RecepcionPagos"
#Region "Tabla Temporal"
        ''' <summary>
        ''' Child books below the top record: payments (2) point at a top record, related documents
        ''' (3) and tax groups (4) point at a payment, and withholdings (5) and transfers (6) point
        ''' at a tax group, each through its OperacionId column.
        ''' </summary>
        Private Const m_BookName2 As String = "RecepcionPagosPago"
        Private Const m_BookName3 As String = "RecepcionPagosDoctoRelacionado"
        Private Const m_BookName4 As String = "RecepcionPagosImpuestos"
        Private Const m_BookName5 As String = "RecepcionPagosRetencion"
        Private Const m_BookName6 As String = "RecepcionPagosTraslado"
#End Region

#End Region

        ''' <summary>
        ''' Shared, so code without an instance can name the same book; the table name itself is
        ''' only known after resolution against a live connection.
        ''' </summary>
        Public Shared ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property

        ''' <summary>
        ''' Resolves the name again on every read; nothing is cached, and the result is an empty
        ''' string under the conditions checked in GetHeaderTableName.
        ''' </summary>
        Private ReadOnly Property m_HeaderTableName() As String
            Get
                Return GetHeaderTableName(BookName)
            End Get
        End Property
#Region "Tabla Temporal"
        ''' <summary>
        ''' The child book names are exposed the same way as BookName, each as a Shared property
        ''' backed by its constant.
        ''' </summary>
        Public Shared ReadOnly Property BookName2() As String
            Get
                Return m_BookName2
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName2() As String
            Get
                Return GetHeaderTableName(BookName2)
            End Get
        End Property
        Public Shared ReadOnly Property BookName3() As String
            Get
                Return m_BookName3
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName3() As String
            Get
                Return GetHeaderTableName(BookName3)
            End Get
        End Property
        Public Shared ReadOnly Property BookName4() As String
            Get
                Return m_BookName4
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName4() As String
            Get
                Return GetHeaderTableName(BookName4)
            End Get
        End Property
        Public Shared ReadOnly Property BookName5() As String
            Get
                Return m_BookName5
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName5() As String
            Get
                Return GetHeaderTableName(BookName5)
            End Get
        End Property
        Public Shared ReadOnly Property BookName6() As String
            Get
                Return m_BookName6
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName6() As String
            Get
                Return GetHeaderTableName(BookName6)
            End Get
        End Property
#End Region
        ''' <summary>
        ''' Returns an empty string when the global PROCNASA configuration is absent or this
        ''' instance has no connection string, so a caller testing String.IsNullOrEmpty on the
        ''' result can skip its query rather than build SQL around an empty table name.
        ''' </summary>
        Private Function GetHeaderTableName(ByVal book As String) As String
            Dim strResult As String = String.Empty
            If PROCNASA.[GLOBAL].CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(ConnectionString) Then
                    Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

                    strResult = obj.GetHeaderTableName(book)
                End If
            End If
            Return strResult
        End Function

        ''' <summary>
        ''' Looks the name up in sysobjects, which matches an object of any type with that name, not
        ''' only procedures; the scalar 1 or 0 is converted to Boolean by the implicit return
        ''' conversion.
        ''' </summary>
        Private Function VerifyIfStoredExist(ByVal StoredName As String) As Boolean
            Try
                Dim sSQL As New StringBuilder
                With sSQL
                    ' StoredName is pasted into the literal as given, so only fixed procedure
                    ' names from this class are passed in.
                    .AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" & StoredName & "') BEGIN")
                    .AppendLine("SELECT 1")
                    .AppendLine("END")
                    .AppendLine("ELSE BEGIN")
                    .AppendLine("SELECT 0")
                    .AppendLine("END")
                End With
                Return SqlHelper.ExecuteScalar(sSQL.ToString(), ConnectionString)
            Catch ex As Exception
                ' Rethrows with the message alone, so the original exception type and stack trace
                ' do not reach the caller.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Installs or refreshes SP_VALIDANET_PAGOS_RECIBIDOS from the embedded script: placeholder
        ''' words are swapped for this database's tables, and the script runs as CREATE when the
        ''' procedure is missing or as ALTER when it exists, so calling it again just rewrites the
        ''' same procedure.
        ''' </summary>
        Public Sub GetStoredProcedurePagosR()
            Dim _Result As String = My.Resources.SP_VALIDANET_PAGOS_RECIBIDOS
            Dim obj As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            obj = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            obj.ConnectionString = Me.ConnectionString
            Dim BookId = obj.GetHeaderTableName(Me.BookName2)
            Dim BookId2 = obj.GetHeaderTableName(Me.BookName3)
            ' eFact_SRECPAG09 and eFact_ReceivedCFD are book names passed straight through; when a
            ' lookup returns an empty string, the matching placeholder is simply removed from the
            ' script text.
            Dim BookId3 = obj.GetHeaderTableName("eFact_SRECPAG09")
            Dim BookId4 = obj.GetHeaderTableName("eFact_ReceivedCFD")
            If Not VerifyIfStoredExist("SP_VALIDANET_PAGOS_RECIBIDOS") Then
                ' String.Replace is ordinal and case-sensitive and replaces every occurrence, so
                ' each placeholder must appear in the script only where a table name belongs,
                ' spelled in exactly this case.
                _Result = _Result.Replace("PagosP", BookId)
                _Result = _Result.Replace("PagosR", BookId2)
                _Result = _Result.Replace("PreRECPAG", BookId3)
                _Result = _Result.Replace("PreRECFACT", BookId4)

                SqlHelper.ExecuteNonQuery(_Result, Me.ConnectionString)
            Else
                _Result = _Result.Replace("PagosP", BookId)
                _Result = _Result.Replace("PagosR", BookId2)
                _Result = _Result.Replace("PreRECPAG", BookId3)
                _Result = _Result.Replace("PreRECFACT", BookId4)
                ' The verb swap needs the script to spell CREATE PROCEDURE exactly this way; any
                ' other casing or spacing leaves CREATE in place, and SQL Server rejects CREATE
                ' for a procedure that already exists.
                _Result = _Result.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")

                SqlHelper.ExecuteNonQuery(_Result, Me.ConnectionString)
            End If
        End Sub

        ''' <summary>
        ''' Returns the first live payment whose NoDeControl matches, fully loaded by
        ''' GetEntityObject2, or Nothing when the book is unresolved or no row matches. Single
        ''' quotes in the value are doubled before it goes into the literal, so A'1 is sent as A''1.
        ''' </summary>
        Public Function GetPagoByNoDeControl(NoDeControl As String) As CLS_Pago
            Dim result As CLS_Pago = Nothing
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim CLI As DataTable
                Dim Book As String = obj.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(Book) Then
                    Dim sSQL As String = String.Format("Select * from {0} where NoDeControl = '{1}' and num_doc>0", Book, Replace(NoDeControl, "'", "''"))
                    CLI = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If Not CLI Is Nothing AndAlso CLI.Rows.Count > 0 Then
                        Dim row As DataRow = CLI.Rows(0)
                        result = GetEntityObject2(row)
                        Return result
                    End If
                End If
            Catch ex As Exception
                ' Errors from the query or from the child loading in GetEntityObject2 are passed
                ' on to the caller.
                Throw ex
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Same create-or-alter pattern for SP_RPT_PAGOS_SUB. ConFac and GralConfig both map to the
        ''' general-configuration table, ControlF to the folio table and DBCLI to the client book.
        ''' </summary>
        Public Sub GetStoredProcedureSub()

            Dim _Result As String = My.Resources.SP_RPT_PAGOS_SUB
            Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            obj.ConnectionString = Me.ConnectionString
            Dim BookId = obj.GetHeaderTableName(Me.BookName2)
            Dim BookId2 = obj.GetHeaderTableName(Me.BookName3)
            Dim BookId3 = obj.GetHeaderTableName("eFact_GralConfig")
            Dim BookId4 = obj.GetHeaderTableName("efact_Folios")
            Dim BookId5 = obj.GetHeaderTableName("eclient")

            ' The two branches differ only in the final verb swap; the placeholder replacements
            ' are identical and must be kept in step when a new token is added to the script.
            If Not VerifyIfStoredExist("SP_RPT_PAGOS_SUB") Then
                _Result = _Result.Replace("PagosP", BookId)
                _Result = _Result.Replace("PagosR", BookId2)
                _Result = _Result.Replace("ConFac", BookId3)
                _Result = _Result.Replace("ControlF", BookId4)
                _Result = _Result.Replace("GralConfig", BookId3)
                _Result = _Result.Replace("DBCLI", BookId5)
                SqlHelper.ExecuteNonQuery(_Result, Me.ConnectionString)
            Else
                _Result = _Result.Replace("PagosP", BookId)
                _Result = _Result.Replace("PagosR", BookId2)
                _Result = _Result.Replace("ConFac", BookId3)
                _Result = _Result.Replace("ControlF", BookId4)
                _Result = _Result.Replace("GralConfig", BookId3)
                _Result = _Result.Replace("DBCLI", BookId5)
                _Result = _Result.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
                SqlHelper.ExecuteNonQuery(_Result, Me.ConnectionString)
            End If

        End Sub

        ''' <summary>
        ''' Create-or-alter for the rpt_PagosFacturas script, checked under the name
        ''' SP_PagosFacturak; the existence check only picks the verb, so the script has to define a
        ''' procedure of that name for the ALTER branch to be reached.
        ''' </summary>
        Public Overridable Function GetStoredProcedureScript() As String
            Dim _Result As String = Nothing
            Try
                Dim _Script As String = My.Resources.rpt_PagosFacturas
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim BookId = obj.GetHeaderTableName(Me.BookName2)
                Dim BookId2 = obj.GetHeaderTableName(Me.BookName3)
                Dim BookId3 = obj.GetHeaderTableName("efact_Folios")
                ' SucursalName is replaced with the table of the branch book named by
                ' CLS_SucursalDAO.BookName.
                Dim BookId4 = obj.GetHeaderTableName(CLS_SucursalDAO.BookName)
                If Not VerifyIfStoredExist("SP_PagosFacturak") Then
                    _Script = _Script.Replace("PagosP", BookId)
                    _Script = _Script.Replace("PagosR", BookId2)
                    _Script = _Script.Replace("ControlF", BookId3)
                    _Script = _Script.Replace("SucursalName", BookId4)
                    SqlHelper.ExecuteNonQuery(_Script, Me.ConnectionString)
                Else
                    _Script = _Script.Replace("PagosP", BookId)
                    _Script = _Script.Replace("PagosR", BookId2)
                    _Script = _Script.Replace("ControlF", BookId3)
                    _Script = _Script.Replace("SucursalName", BookId4)
                    _Script = _Script.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
                    SqlHelper.ExecuteNonQuery(_Script, Me.ConnectionString)
                End If
            Catch ex As Exception
                Throw ex
            End Try
            Return _Result
        End Function

        ''' <summary>
        ''' Walks from a payment id to the invoice of one of its related documents and returns the
        ''' last row the walk reached: the payment's fechapago row, the active period-block row
        ''' holding cve_bloq, or the final row with NUM_DOC, BOOKID and FOLIOSERIES. A caller has to
        ''' check which columns the row carries before reading it.
        ''' </summary>
        Public Function PagoActual(ID As Integer) As DataRow
            Dim resul As DataRow = Nothing
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim BookId = obj.GetHeaderTableName(Me.m_BookName3)
                Dim BookId2 = obj.GetHeaderTableName(Me.m_BookName2)
                ' And rather than AndAlso evaluates both tests; with these plain Boolean operands
                ' the outcome is the same.
                If Not String.IsNullOrEmpty(BookId) And Not String.IsNullOrEmpty(BookId2) Then
                    Dim tSQL As String = String.Format("SELECT fechapago FROM {0} WHERE NUM_DOC={1}", BookId2, ID)
                    Dim dtDatosI As DataTable = ExecuteDatatable(tSQL, Nothing, Nothing)
                    If dtDatosI IsNot Nothing AndAlso dtDatosI.Rows.Count > 0 Then
                        resul = dtDatosI.Rows(0)

                        ' The period block is named eFact_Cfds followed by the four-digit payment
                        ' year and the month formatted with 0#, so month 3 gives 03 and month 11
                        ' gives 11; only blocks with estatus A match.
                        Dim sSQL As String = String.Format("select cve_bloq from dbconf_bloq where rtrim(des_bloq) = 'eFact_Cfds{0}{1}' and estatus = 'A'", Year(resul("fechapago")), Format(Month(resul("fechapago")), "0#"))
                        Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                        ' When no active block exists for that period, the fechapago row is what
                        ' the method returns.
                        If dt Is Nothing OrElse dt.Rows.Count = 0 Then

                        Else
                            resul = dt.Rows(0)

                            ' cve_bloq serves twice: as the literal BOOKID column and as the
                            ' suffix of the DBENC table that holds the invoices, joined to related
                            ' documents by IdDocumento = UUID. Only the first row is kept and the
                            ' query has no ORDER BY, so with several related documents the one
                            ' returned follows the server's row order.
                            Dim sSQL2 As String = String.Format("SELECT C.NUM_DOC,{0}  AS BOOKID,C.FOLIOSERIES FROM {1} PR LEFT OUTER JOIN {2} PP ON PR.OPERACIONID=PP.NUM_DOC LEFT OUTER JOIN DBENC{3} C ON PR.IdDocumento=C.UUID WHERE PP.NUM_DOC={4} ", resul("cve_bloq"), BookId, BookId2, resul("cve_bloq"), ID)
                            Dim dt2 As DataTable = ExecuteDatatable(sSQL2, Nothing, Nothing)
                            If dt2 IsNot Nothing AndAlso dt2.Rows.Count > 0 Then
                                resul = dt2.Rows(0)
                            End If

                        End If

                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try

            Return resul
        End Function

        ''' <summary>
        ''' Returns the CuentaPago account of a payment. An empty result makes Rows(0) throw and a
        ''' null column fails the conversion to String; the empty Catch turns these and any other
        ''' error into the empty string.
        ''' </summary>
        Public Function CuentaPago(ID As Integer) As String
            Dim resul As String = ""
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(Me.m_BookName2)
                If (Not String.IsNullOrEmpty(Book)) Then
                    Dim sSQL As String = String.Format("Select CuentaPago from {0} where NUM_DOC = {1}", Book, ID)
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    Dim DR As DataRow = dt.Rows(0)
                    resul = DR("CuentaPago")
                End If
            Catch ex As Exception

            End Try
            Return resul
        End Function

        ''' <summary>
        ''' Hides a payment and everything tied to it in one transaction by negating NUM_DOC: the
        ''' payment, its related documents, the invoice it produced in the series book, the series
        ''' rows sharing that invoice's FolioNumber, and the policy rows those series rows point to.
        ''' Returns 1 once the batch has been sent, and 0 when the payment's book name is not found
        ''' or any error occurs, since the Catch is empty.
        ''' </summary>
        Public Function SuprimirPago(ID As Integer) As Integer
            Dim _Result As Integer = 0
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString

                Dim BookPago As String = obj.GetHeaderTableName(BookName2)

                ' The series book name (DES_BLOQ) comes from the block id stored in the payment's
                ' ComprobanteBookId; it is then resolved to the invoice table like any other book
                ' name.
                Dim sSQL As String = String.Format("SELECT DES_BLOQ FROM dbCONF_BLOQ WHERE CVE_BLOQ = (SELECT ComprobanteBookId FROM {0} WHERE NUM_DOC = {1})", BookPago, ID)

                Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                    Dim li As DataRow = dt.Rows(0)

                    Dim Serie As String = li("DES_BLOQ")

                    Dim BookDocRel As String = obj.GetHeaderTableName(BookName3)
                    Dim BookPoliza As String = obj.GetHeaderTableName("ePoliza")
                    Dim BookSPAG As String = obj.GetHeaderTableName("eFact_SPAG09")
                    ' Serie is a book name read from the database, so the invoice table depends on
                    ' the data rather than on a fixed constant.
                    Dim BookFactura As String = obj.GetHeaderTableName(Serie)

                    Dim lSQL As New StringBuilder

                    With lSQL
                        ' XACT_ABORT ON makes any run-time error inside the batch roll back the
                        ' whole transaction, so the negations take effect together or not at all.
                        .AppendLine("SET XACT_ABORT ON; BEGIN TRAN;")
                        ' Both variables are read before any update because the later statements
                        ' change NUM_DOC: once the invoice row is negated, the join M.NUM_DOC =
                        ' PA.ComprobanteId in the FolioNumber query no longer finds it.
                        .AppendLine(String.Format("DECLARE @ComprobanteId AS int = (SELECT ComprobanteId FROM {0} WHERE NUM_DOC = {1})", BookPago, ID))
                        .AppendLine(String.Format("DECLARE @FolioNumber AS int = (SELECT top 1 FolioNumber FROM {0} M INNER JOIN {1} PA ON M.NUM_DOC = PA.ComprobanteId WHERE M.NUM_DOC = @ComprobanteId)", BookFactura, BookPago))
                        ' Example: payment 42 becomes -42; the row stays in the table, and readers
                        ' that filter num_doc > 0 no longer see it.
                        .AppendLine(String.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}", BookPago, ID))
                        .AppendLine(String.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE OperacionID = {1}", BookDocRel, ID))
                        ' This join still finds the invoice after the payment update because only
                        ' the payment's NUM_DOC changed, not its ComprobanteId.
                        .AppendLine(String.Format("UPDATE M SET M.NUM_DOC = (M.NUM_DOC * -1) FROM {0} M INNER JOIN {1} PA ON M.NUM_DOC = PA.ComprobanteId WHERE M.NUM_DOC = @ComprobanteId", BookFactura, BookPago))
                        ' Series and policy rows are reached through FolioNumber and
                        ' cxcFolioPoliza, which the negation leaves untouched, so these two
                        ' statements still match after the invoice update.
                        .AppendLine(String.Format("UPDATE PF SET PF.NUM_DOC = (PF.NUM_DOC * -1) FROM {0} PF INNER JOIN {1} M ON PF.FolioNumber = M.FolioNumber WHERE PF.FolioNumber = @FolioNumber", BookSPAG, BookFactura))
                        .AppendLine(String.Format("UPDATE EP SET EP.NUM_DOC = (EP.NUM_DOC * -1) FROM {0} EP INNER JOIN {1} PF ON EP.FolioPoliza = PF.cxcFolioPoliza WHERE PF.FolioNumber = @FolioNumber", BookPoliza, BookSPAG))
                        .AppendLine("COMMIT TRAN;")
                    End With
                    SqlHelper.ExecuteNonQuery(lSQL.ToString, Me.ConnectionString)
                    _Result = 1
                End If
            Catch ex As Exception

            End Try
            Return _Result
        End Function

        ''' <summary>
        ''' Finds the invoice a payment produced and joins its receptor RFC to the client book to
        ''' get an email address, along with NUM_DOC, OperationType, FolioSeries, ReceptorRFC and
        ''' the book id. Returns that invoice row when found, the payment's own
        ''' ComprobanteBookId/ComprobanteId row when the invoice lookup is empty, and Nothing when
        ''' the books are unresolved or the payment is missing.
        ''' </summary>
        Public Function EmailPago(IdP As Integer) As DataRow
            Dim resul As DataRow = Nothing
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                Dim BookPago2 As String

                obj.ConnectionString = Me.ConnectionString
                BookPago2 = obj.GetHeaderTableName(m_BookName3)
                Dim BookP As String = obj.GetHeaderTableName(m_BookName2)
                Dim BookClient As String = obj.GetHeaderTableName("eclient")
                If Not String.IsNullOrEmpty(BookPago2) And Not String.IsNullOrEmpty(BookP) Then

                    Dim tSQL As String = String.Format("Select P.ComprobanteBookId,P.ComprobanteId from {0} P  where P.NUM_DOC = {1}", BookP, IdP)
                    Dim dtDatosI As DataTable = ExecuteDatatable(tSQL, Nothing, Nothing)
                    If dtDatosI IsNot Nothing And dtDatosI.Rows.Count > 0 Then
                        resul = dtDatosI.Rows(0)
                        Dim Book As String = resul("ComprobanteBookId")
                        Dim BookId As String = resul("ComprobanteId")
                        ' ComprobanteBookId feeds both the literal ComprobanteBookID column and
                        ' the dbENC table suffix; the left join keeps the invoice even when no
                        ' client has that RFC, in which case Email is null.
                        Dim sSQL As String = String.Format("select C.NUM_DOC, Cli.Email,C.OperationType,C.FolioSeries,C.ReceptorRFC,{0} as ComprobanteBookID from dbENC{1} C left outer join {2} Cli on C.ReceptorRFC = Cli.RFC where C.NUM_DOC = {3}", Book, Book, BookClient, BookId)
                        Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                            resul = dt.Rows(0)
                        End If
                        Return resul
                    End If
                End If
                Return Nothing
            Catch Ex As Exception
                Throw Ex
            End Try
        End Function

        ''' <summary>
        ''' Fetches the stored CFDXML for a UUID from the table registered in dbMaestra (tab_enc)
        ''' for the payment's invoice book. No return type is declared, so the result is an Object:
        ''' the CFDXML row when found, otherwise the dbMaestra row holding tab_enc, or Nothing when
        ''' that row is missing or its tab_enc is null.
        ''' </summary>
        Public Function GetCFDXMLFactByPago(Num_Doc As String, UUID As String)
            Dim resul As DataRow = Nothing
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(Book) Then
                    ' Num_Doc arrives as text and is compared as a quoted literal, with its single
                    ' quotes doubled first.
                    Dim sSQL As String = String.Format("select tab_enc from dbMaestra where cve_bloq = (select ComprobanteBookId from {0} where num_doc = '{1}')", Book, Replace(Num_Doc, "'", "''"))
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        If Not IsDBNull(dt.Rows(0)("tab_enc")) Then
                            resul = dt.Rows(0)

                            Dim FolioBook As String = IIf(Not String.IsNullOrEmpty(resul("tab_enc")), resul("tab_enc"), 0)

                            Dim sSQL2 As String = String.Format("select CFDXML from {0} where UUID = '{1}'", FolioBook, Replace(UUID, "'", "''"))

                            Dim dt2 As DataTable = ExecuteDatatable(sSQL2, Nothing, Nothing)

                            If dt2 IsNot Nothing AndAlso dt2.Rows.Count > 0 Then
                                If Not IsDBNull(dt2.Rows(0)("CFDXML")) Then
                                    resul = dt2.Rows(0)
                                End If
                            End If

                        End If
                    End If
                End If
                Return resul
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Takes a payment id, matched as the OperacionId of its related documents, and returns the
        ''' CFDXML and UUID of the invoice the payment produced. The result is an Object: the final
        ''' row when found, otherwise the first-stage row with comprobantebookid, or Nothing when no
        ''' related document exists or its payment has no book id.
        ''' </summary>
        Public Function GetXMLByOperationID(OpID As Integer)
            Dim resul As DataRow = Nothing
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                Dim BookDocRel As String
                obj.ConnectionString = Me.ConnectionString
                BookDocRel = obj.GetHeaderTableName(m_BookName3)
                Dim BookPago As String = obj.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(BookDocRel) And Not String.IsNullOrEmpty(BookPago) Then
                    ' The join starts from the related documents, so a payment with no related
                    ' documents yields Nothing even if the payment row exists.
                    Dim tSQL2 As String = String.Format("Select p.comprobantebookid from {0} PR left outer join {1} P on PR.operacionid = p.num_doc where(PR.operacionid = {2})", BookDocRel, BookPago, OpID)
                    Dim DT2 As DataTable = ExecuteDatatable(tSQL2, Nothing, Nothing)
                    If DT2 IsNot Nothing AndAlso DT2.Rows.Count > 0 Then
                        If Not IsDBNull(DT2.Rows(0)("comprobantebookid")) Then
                            resul = DT2.Rows(0)
                            ' A book id of zero or less is replaced by 0, which makes the table
                            ' name dbENC0; positive ids are used as they are.
                            Dim Book As String = IIf(resul("ComprobanteBookId") > 0, resul("ComprobanteBookId"), 0)
                            Dim sSQL As String = String.Format("Select CFDXML,UUID from {0} PR left outer join {1} P on PR.operacionid = p.num_doc left outer join dbENC{2} C on p.comprobanteid = c.num_doc where PR.operacionid = {3}", BookDocRel, BookPago, Book, OpID)
                            Dim DT As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                            If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                                resul = DT.Rows(0)
                            End If
                        End If
                    End If
                End If
                Return resul
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' The OpID argument is matched against the payment's own Num_Doc, not an OperacionId; the
        ''' row returned carries that live payment's ComprobanteBookId and ComprobanteId, or
        ''' Nothing.
        ''' </summary>
        Public Function GetNum_DocBookIdByOperationID(OpID As Integer)
            Dim resul As DataRow = Nothing
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(Me.m_BookName2)
                If Not String.IsNullOrEmpty(Book) Then
                    Dim sSQL As String = String.Format("Select ComprobanteBookId,ComprobanteId from {0} where Num_Doc = {1} And Num_Doc > 0;", Book, OpID)
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        resul = dt.Rows(0)
                    End If
                End If
                Return resul
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Live payments for one RFC, each loaded with its child rows. An empty Generated skips the
        ''' IsGenerated filter; any other value is compared as text, so 1 selects the payments that
        ''' UpdatePagoGen has marked.
        ''' </summary>
        Public Function GetComplementoByRFC(RFC As String, Generated As String) As List(Of CLS_Pago)
            Dim result As New List(Of CLS_Pago)
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(Book) Then
                    Dim sSQL As String = String.Format("select * from {0} where num_doc > 0 and RFC='{1}'", Book, Replace(RFC, "'", "''"))
                    If Generated <> "" Then sSQL = sSQL & String.Format(" and IsGenerated = '{0}'", Replace(Generated, "'", "''"))
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            result.Add(GetEntityObject2(row))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Live related-document rows that point at invoice UUID, lowest NUM_DOC first, mapped by
        ''' GetEntityObject3, which converts the text and amount columns with ToString.
        ''' </summary>
        Public Function GetDocumentsByUUID(UUID As String) As List(Of CLS_DoctoRelacionado)
            Dim result As New List(Of CLS_DoctoRelacionado)
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(m_BookName3)
                If Not String.IsNullOrEmpty(Book) Then
                    Dim sSQL As String = String.Format("select * from {0} where (num_doc > 0) and (IdDocumento='{1}') order by num_doc;", Book, Replace(UUID, "'", "''"))
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            result.Add(GetEntityObject3(row))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Runs the same query as GetDocumentsByUUID; only the mapper differs, as described at
        ''' GetEntityObj3.
        ''' </summary>
        Public Function GetDocByUUID(UUID As String) As List(Of CLS_DoctoRelacionado)
            Dim result As New List(Of CLS_DoctoRelacionado)
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(m_BookName3)
                If Not String.IsNullOrEmpty(Book) Then
                    Dim sSQL As String = String.Format("select * from {0} where (num_doc > 0) and (IdDocumento='{1}') order by num_doc;", Book, Replace(UUID, "'", "''"))
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            result.Add(GetEntityObj3(row))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Despite the Saldo naming, returns the total paid on invoice UUID: the sum of ImpPagado
        ''' over live related documents whose paying invoice still exists and is not cancelled.
        ''' Returns 0 when the books are unresolved, no related document matches, or the sum is null
        ''' or zero.
        ''' </summary>
        Public Function GetSaldoByUUID(UUID As String) As Double
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim BookId = obj.GetHeaderTableName(Me.m_BookName3)
                Dim BookId2 = obj.GetHeaderTableName(Me.m_BookName2)
                Dim dt As DataTable
                Dim dtTotalPagado As DataTable = Nothing
                If Not String.IsNullOrEmpty(BookId) AndAlso Not String.IsNullOrEmpty(BookId2) Then
                    Dim sSQL As New StringBuilder
                    With sSQL
                        ' The temp table stores amounts and ids as nvarchar; they are spliced back
                        ' into the next batch as text, so ImpPagado must hold a value SQL accepts
                        ' as a numeric literal.
                        .AppendLine(String.Format("create table #TMPSaldos (ImpPagado nvarchar(50), ComprobanteId nvarchar(50), comprobanteBookId nvarchar(50) )"))
                        .AppendLine(String.Format("insert into #TMPSaldos select isnull(doc.ImpPagado,0), pago.ComprobanteId ,pago.ComprobanteBookId from {0} doc inner join {1}  pago on doc.OperacionID = pago.NUM_DOC", BookId, BookId2))
                        .AppendLine(String.Format("where doc.num_doc > 0 and doc.IdDocumento='{0}'", Replace(UUID, "'", "''")))
                        .AppendLine(String.Format("select * from #TMPSaldos"))
                        .AppendLine(String.Format("drop table #TMPSaldos"))
                    End With
                    ' The temp table is created and dropped inside this one batch, so nothing is
                    ' left on the connection between calls.
                    dt = ExecuteDatatable(sSQL.ToString, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        sSQL = New StringBuilder
                        With sSQL
                            .AppendLine(String.Format("create table #TMP2 (Saldo float)"))
                            ' One CLS_Book lookup per row gives the header table of that payment's
                            ' invoice book; the INSERT copies the amount only when that invoice
                            ' row exists and IsCancelled is 0 or null. Example: payments of 100
                            ' and 50 where the second invoice is cancelled give TotalPagado 100.
                            For Each dr As DataRow In dt.Rows
                                Dim objFac As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book() With {.ConnectionString = Me.ConnectionString}
                                Dim infoFac As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = objFac.GetBook(Convert.ToInt32(dr("comprobanteBookId")))
                                .AppendLine(String.Format("insert into #TMP2 select {0} from {1} where Num_doc={2} and isnull(IsCancelled,0) = 0", dr("ImpPagado"), infoFac.HeaderTableName, dr("ComprobanteId")))
                            Next
                            .AppendLine(String.Format("select SUM(Saldo) AS TotalPagado from #TMP2"))
                            .AppendLine(String.Format("drop table #TMP2"))
                        End With
                        dtTotalPagado = ExecuteDatatable(sSQL.ToString(), Nothing, Nothing)
                    End If
                    If dtTotalPagado IsNot Nothing AndAlso dtTotalPagado.Rows.Count > 0 Then
                        If Not IsDBNull(dtTotalPagado.Rows(0)("TotalPagado")) Then
                            ' A zero total falls through to the final Return 0, giving the same
                            ' result as no payments.
                            If dtTotalPagado.Rows(0)("TotalPagado") <> 0 Then
                                Return dtTotalPagado.Rows(0)("TotalPagado")
                            End If
                        End If
                    End If

                End If
                Return 0
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Lists each live payment that settled invoice UUID, as string columns: payment id, the
        ''' UUID, the paying invoice's UUID, date, amount, folio series and number, and the cancel
        ''' flag. When nothing matches, or the first query throws, the DataTable comes back with no
        ''' columns at all, so callers check Columns before reading.
        ''' </summary>
        Public Function GetComprobantesByUUID(UUID As String) As DataTable

            Dim resul As DataTable = New DataTable

            Try

                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim BookIdPago As String = obj.GetHeaderTableName(m_BookName2)
                Dim BookIdDocRel As String = obj.GetHeaderTableName(m_BookName3)
                If Not String.IsNullOrEmpty(BookIdPago) Then

                    ' The WHERE on B.IdDocumento discards rows the LEFT JOIN would add without a
                    ' related document, so this behaves as an inner join.
                    Dim tSQL As String = String.Format("select A.NUM_DOC, A.FHA_ALTA, ISNULL(A.ComprobanteId, '') AS ComprobanteId, ISNULL(A.ComprobanteBookId, '') AS ComprobanteBookId, B.ImpPagado, A.FechaPago from {0} A LEFT JOIN {1} B ON A.NUM_DOC = B.OperacionId where B.IdDocumento='{2}' and A.num_doc > 0", BookIdPago, BookIdDocRel, Replace(UUID, "'", "''"))
                    Dim dtDatos As DataTable
                    Try
                        ' A failing query is treated the same as an empty one.
                        dtDatos = ExecuteDatatable(tSQL, Nothing, Nothing)
                    Catch
                        dtDatos = Nothing
                    End Try
                    If dtDatos IsNot Nothing AndAlso dtDatos.Rows.Count > 0 Then

                        resul.Columns.Add("idPago", Type.GetType("System.String"))
                        resul.Columns.Add("UUID", Type.GetType("System.String"))
                        resul.Columns.Add("PUUID", Type.GetType("System.String"))
                        resul.Columns.Add("PFecha", Type.GetType("System.String"))
                        resul.Columns.Add("PImporte", Type.GetType("System.String"))
                        resul.Columns.Add("FolioSeries", Type.GetType("System.String"))
                        resul.Columns.Add("FolioNumber", Type.GetType("System.String"))
                        resul.Columns.Add("IsCancelled", Type.GetType("System.String"))

                        For Each row As DataRow In dtDatos.Rows

                            ' A payment with an invoice book gets a row only when that invoice is
                            ' found in its dbENC table, dated by FechaPago; a payment without one
                            ' always gets a row, dated by the record's FHA_ALTA, with an empty
                            ' PUUID and null folio and cancel columns.
                            If (row("ComprobanteBookId").ToString().Trim <> "") Then
                                tSQL = String.Format("select UUID, InvoiceDate, FolioSeries, FolioNumber, IsCancelled from dbENC{0} where num_doc ={1}", row("ComprobanteBookId"), row("ComprobanteId"))
                                Dim dtFactPAG As DataTable = ExecuteDatatable(tSQL, Nothing, Nothing)
                                If dtFactPAG IsNot Nothing AndAlso dtFactPAG.Rows.Count > 0 Then
                                    Dim drPAG As DataRow = resul.NewRow
                                    drPAG("idPago") = row("NUM_DOC").ToString().Trim
                                    drPAG("UUID") = UUID
                                    drPAG("PUUID") = dtFactPAG.Rows(0)("UUID").ToString().Trim
                                    drPAG("PFecha") = row("FechaPago").ToString().Trim
                                    drPAG("PImporte") = row("ImpPagado").ToString().Trim
                                    drPAG("FolioSeries") = dtFactPAG.Rows(0)("FolioSeries").ToString().Trim
                                    drPAG("FolioNumber") = dtFactPAG.Rows(0)("FolioNumber").ToString().Trim
                                    drPAG("IsCancelled") = dtFactPAG.Rows(0)("IsCancelled").ToString().Trim
                                    resul.Rows.Add(drPAG)
                                End If
                            Else
                                Dim drPAG As DataRow = resul.NewRow
                                drPAG("idPago") = row("NUM_DOC").ToString().Trim
                                drPAG("UUID") = UUID
                                drPAG("PUUID") = ""
                                drPAG("PFecha") = row("FHA_ALTA").ToString().Trim
                                drPAG("PImporte") = row("ImpPagado").ToString().Trim
                                resul.Rows.Add(drPAG)
                            End If

                        Next

                    End If
                Else
                    Return resul
                End If
                Return resul
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Batch version for many invoices: UUIDs is pasted into IN ( ), so it must already be a
        ''' quoted, comma-separated list such as 'a','b'. It loads payment/related-document pairs,
        ''' fetches the paying invoices of all books with one UNION ALL query, and joins them back
        ''' in memory, adding policy folios from the series book chosen by CFDDirection.
        ''' </summary>
        Public Function GetComprobantesByUUIDs(ByVal UUIDs As String, ByVal CFDDirection As CLS_ComprobanteInfo.eCFDDirection) As DataTable
            Dim Where As String
            Dim Query As String
            Dim BookIdPagoTmp As String
            Dim comprobanteCount As Integer
            Dim result As DataTable = New DataTable

            Try

                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim BookIdPago As String = obj.GetHeaderTableName(m_BookName2)
                Dim BookIdDocRel As String = obj.GetHeaderTableName(m_BookName3)
                Dim objSerie As New eBook.DataLayer.Facturak.CLS_SerieDAL
                Dim dtseries As DataTable = objSerie.GetSeriesPAG
                Dim biz As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                ' BookIdPagoTmp is the table joined for cxcFolioPoliza: the issued-payment series
                ' book for FacturasEmitidas and the received-payment series book for
                ' FacturasRecibidas.
                If CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas Then
                    BookIdPagoTmp = obj.GetHeaderTableName("eFact_SPAG09")
                ElseIf CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas Then
                    BookIdPagoTmp = obj.GetHeaderTableName("eFact_SRECPAG09")
                End If
                If Not String.IsNullOrEmpty(BookIdPago) Then
                    ' gGeneralConfig is loaded only while it is Nothing, so later calls reuse the
                    ' settings already loaded; TipoPagoClientes decides whether the tip and
                    ' grand-total columns are selected and output.
                    If gGeneralConfig Is Nothing Then
                        Dim daoGeneralConfig As New CLS_GeneralConfigDAO
                        gGeneralConfig = daoGeneralConfig.GetGeneralConfiguracion
                    End If
                    If gGeneralConfig.TipoPagoClientes Then
                        ' isnull(A.ComprobanteBookId,'') <> '' keeps only payments that already
                        ' point at an invoice book, and B.num_doc > 0 excludes removed related
                        ' documents as well as removed payments.
                        Where = "select B.IdDocumento,A.FHA_ALTA, ISNULL(A.ComprobanteId, '') AS ComprobanteId, ISNULL(A.ComprobanteBookId, '') AS ComprobanteBookId, cast(B.ImpPagado as float) as ImpPagado, A.FechaPago,B.PropinaPagada as Propina,B.GranTotal  from {0} A LEFT JOIN {1} B ON A.NUM_DOC = B.OperacionId where B.IdDocumento in ({2}) and A.num_doc > 0 and B.num_doc>0 and  isnull(A.ComprobanteBookId,'') <> '' "
                    Else
                        Where = "select B.IdDocumento,A.FHA_ALTA, ISNULL(A.ComprobanteId, '') AS ComprobanteId, ISNULL(A.ComprobanteBookId, '') AS ComprobanteBookId, cast(B.ImpPagado as float) as ImpPagado, A.FechaPago from {0} A LEFT JOIN {1} B ON A.NUM_DOC = B.OperacionId where B.IdDocumento in ({2}) and A.num_doc > 0 and B.num_doc>0 and isnull(A.ComprobanteBookId,'') <> '' "
                    End If
                    Dim tSQL As String = String.Format(Where, BookIdPago, BookIdDocRel, UUIDs)
                    Dim dtDatos As DataTable
                    Try
                        ' A failing query is treated like an empty one, leaving the result table
                        ' with no columns.
                        dtDatos = ExecuteDatatable(tSQL, Nothing, Nothing)
                    Catch
                        dtDatos = Nothing
                    End Try
                    If dtDatos IsNot Nothing AndAlso dtDatos.Rows.Count > 0 Then

                        result.Columns.Add("UUID", Type.GetType("System.String"))
                        result.Columns.Add("PUUID", Type.GetType("System.String"))
                        result.Columns.Add("PFecha", Type.GetType("System.String"))
                        result.Columns.Add("TFecha", Type.GetType("System.String"))
                        ' PImporte is Decimal here and IsCancelled Boolean, unlike the all-string
                        ' table of GetComprobantesByUUID.
                        result.Columns.Add("PImporte", Type.GetType("System.Decimal"))
                        result.Columns.Add("FolioSeries", Type.GetType("System.String"))
                        result.Columns.Add("FolioNumber", Type.GetType("System.String"))
                        result.Columns.Add("IsCancelled", Type.GetType("System.Boolean"))
                        result.Columns.Add("PBookId", Type.GetType("System.String"))
                        result.Columns.Add("PId", Type.GetType("System.String"))
                        result.Columns.Add("cxcFolioPoliza", Type.GetType("System.Decimal"))
                        result.Columns.Add("cxcFolioPolizaCanc", Type.GetType("System.Decimal"))
                        If gGeneralConfig.TipoPagoClientes Then
                            result.Columns.Add("Propina", Type.GetType("System.Decimal"))
                            result.Columns.Add("GranTotal", Type.GetType("System.Decimal"))
                        End If

                        'Obtiene los Pagos
                        Dim BookIdList As List(Of String) = New List(Of String)
                        ' Collects each distinct ComprobanteBookId so that every invoice book is
                        ' queried once.
                        For Each row As DataRow In dtDatos.Rows
                            If Not BookIdList.Contains(row("ComprobanteBookId").ToString()) Then
                                BookIdList.Add(row("ComprobanteBookId").ToString())
                            End If
                        Next
                        Query = String.Empty
                        For Each BookId As String In BookIdList
                            ' Books listed by GetSeriesPAG are skipped, so their payment rows find
                            ' no match below and are left out of the result.
                            Dim cols() As DataRow = dtseries.Select("BookId=" & BookId)
                            If cols.Length > 0 Then
                                Continue For
                            End If
                            Dim rows() As DataRow = dtDatos.Select(String.Format("ComprobanteBookId = '{0}'", BookId))
                            ' Builds the comma list of invoice ids for one book; rows with
                            ' ComprobanteId 3 and 7 give 3,7 and the clause num_doc in (3,7).
                            Dim Numdocs As String = String.Empty
                            If Not rows Is Nothing AndAlso rows.Length > 0 Then
                                For Each dr As DataRow In rows
                                    If String.IsNullOrEmpty(Numdocs) Then
                                        Numdocs = dr("ComprobanteId").ToString()
                                    Else
                                        Numdocs &= String.Format(",{0}", dr("ComprobanteId").ToString())
                                    End If
                                Next
                            End If
                            If Not String.IsNullOrEmpty(Numdocs) Then
                                If Not String.IsNullOrEmpty(Query) Then
                                    Query &= " UNION ALL "
                                End If
                                ' With at most one PAG series the folio join uses BookIdPagoTmp;
                                ' otherwise the OperationBookId of the book's first invoice row
                                ' names the book whose header table supplies cxcFolioPoliza and
                                ' cxcFolioPolizaCanc.
                                If dtseries.Rows.Count() <= 1 Then
                                    If CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas = CFDDirection Then
                                        BookIdPagoTmp = obj.GetHeaderTableName("eFact_SRECPAG09")
                                    End If
                                    ' Each book contributes one SELECT tagged with its id as
                                    ' BookId, and the parts are chained with UNION ALL, so one
                                    ' round trip fetches every book's invoices. Example: book 15
                                    ' with ids 3,7 adds select 15 as BookId ... from dbENC15 C ...
                                    ' where C.num_doc in (3,7).
                                    Query &= String.Format("select {0} as BookId, C.num_doc, C.UUID, C.InvoiceDate, C.FolioSeries, C.FolioNumber, C.IsCancelled,OP.cxcFolioPoliza,OP.cxcFolioPolizaCanc from dbENC{0} C LEFT OUTER JOIN {1} OP ON C.FolioNumber = OP.FolioNumber AND C.FolioSeries= OP.FolioSerie where C.num_doc in ({2})", BookId, BookIdPagoTmp, Numdocs)
                                Else
                                    Dim rgNumdocs() As String = Numdocs.Split(",")
                                    Dim sql As String = String.Format("Select num_doc,OperationId,OperationBookId from dbENC{0} where num_doc In ({1})", BookId, Numdocs)
                                    Dim dtSerie As DataTable = ExecuteDatatable(sql, Nothing, Nothing)
                                    comprobanteCount = dtSerie.Rows(0)("OperationBookId")
                                    Dim BookPagoInfo = biz.GetBook(comprobanteCount)
                                    Query &= String.Format("Select {0} As BookId, C.num_doc, C.UUID, C.InvoiceDate, C.FolioSeries, C.FolioNumber, C.IsCancelled,OP.cxcFolioPoliza,OP.cxcFolioPolizaCanc  from dbENC{0} C LEFT OUTER JOIN {1} OP On C.FolioNumber = OP.FolioNumber And C.FolioSeries= OP.FolioSerie where C.num_doc in ({2})", BookId, BookPagoInfo.HeaderTableName, Numdocs)
                                End If
                            End If
                        Next
                        Dim dtPAG As DataTable = Nothing
                        If Not String.IsNullOrEmpty(Query) Then
                            ' With no book left to query, dtPAG stays Nothing and no payment row
                            ' finds a match below.
                            dtPAG = ExecuteDatatable(Query, Nothing, Nothing)
                        End If

                        For Each row As DataRow In dtDatos.Rows
                            If Not String.IsNullOrEmpty(row("ComprobanteBookId").ToString().Trim()) Then
                                ' Matches the in-memory union by BookId and num_doc; a payment
                                ' whose invoice was not returned gets no output row.
                                Dim dr() As DataRow = If(dtPAG Is Nothing, Nothing, dtPAG.Select(String.Format("BookId = '{0}' and num_doc = '{1}'", row("ComprobanteBookId"), row("ComprobanteId"))))
                                If dr IsNot Nothing AndAlso dr.Length > 0 Then
                                    Dim drPAG As DataRow = result.NewRow
                                    drPAG("UUID") = row("IdDocumento").ToString()
                                    drPAG("PUUID") = dr(0)("UUID").ToString().Trim
                                    drPAG("PFecha") = row("FechaPago").ToString().Trim
                                    drPAG("TFecha") = dr(0)("InvoiceDate").ToString().Trim
                                    ' Null amounts become 0 so the Decimal column always holds a
                                    ' number.
                                    drPAG("PImporte") = If(IsDBNull(row("ImpPagado")), 0D, CDec(row("ImpPagado")))
                                    drPAG("FolioSeries") = dr(0)("FolioSeries").ToString().Trim
                                    drPAG("FolioNumber") = dr(0)("FolioNumber").ToString().Trim
                                    ' IsCancelled is left null in the output when the source value
                                    ' is null.
                                    If Not IsDBNull(dr(0)("IsCancelled")) Then
                                        drPAG("IsCancelled") = dr(0)("IsCancelled")
                                    End If
                                    drPAG("PBookId") = row("ComprobanteBookId")
                                    drPAG("PId") = row("ComprobanteId")
                                    drPAG("cxcFolioPoliza") = dr(0)("cxcFolioPoliza")
                                    drPAG("cxcFolioPolizaCanc") = dr(0)("cxcFolioPolizaCanc")
                                    If gGeneralConfig.TipoPagoClientes Then
                                        ' The tip and grand-total values are read only when
                                        ' TipoPagoClientes is set, because only then does the
                                        ' query select those columns.
                                        drPAG("Propina") = If(IsDBNull(row("Propina")), 0D, CDec(row("Propina")))
                                        drPAG("GranTotal") = If(IsDBNull(row("GranTotal")), 0D, CDec(row("GranTotal")))
                                    End If
                                    result.Rows.Add(drPAG)
                                End If
                            Else
                                Dim drPAG As DataRow = result.NewRow
                                Dim iddoc = row("IdDocumento").ToString()

                                drPAG("PFecha") = row("FHA_ALTA").ToString().Trim
                                drPAG("PImporte") = row("ImpPagado").ToString().Trim
                                result.Rows.Add(drPAG)
                            End If

                        Next

                    End If
                Else
                    Return result
                End If

            Catch ex As Exception
                Throw ex
            End Try
            Return result
        End Function


        ''' <summary>
        ''' Returns the first live top-level record with this OperacionGenericId, with its payments
        ''' loaded, or Nothing when none matches; unlike the lookups around it, it does not test the
        ''' resolved table name before querying.
        ''' </summary>
        Public Function GetComplementoByGenericId(GenericOperationId As Integer) As CLS_RecepcionPagosInfo
            Dim result As CLS_RecepcionPagosInfo = Nothing
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(m_BookName)
                Dim sSQL As String = String.Format("select * from {0} where (num_doc > 0) and (OperacionGenericId={1});", Book, GenericOperationId)
                Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    result = GetEntityObject(dt.Rows(0))
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Returns a list, but top(1) limits it to zero or one payment with this NumOperacion that
        ''' is marked generated.
        ''' </summary>
        Public Function GetComplementoByNumOperacion2(NumOperacion As String) As List(Of CLS_Pago)
            Dim result As New List(Of CLS_Pago)
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(Book) Then
                    Dim sSQL As String = String.Format("select top(1) * from {0} where (num_doc > 0) and (NumOperacion='{1}' and isGenerated = 1);", Book, Replace(NumOperacion, "'", "''"))
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            result.Add(GetEntityObject2(row))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Finds the top-level record for an operation by OperacionId and OperacionBookId. When
        ''' nothing matches it returns a new, empty CLS_RecepcionPagosInfo rather than Nothing, so
        ''' callers test its fields instead of testing for Nothing.
        ''' </summary>
        Public Function GetComplementoByOperationId(OperationBookId As Integer, OperationId As Integer) As CLS_RecepcionPagosInfo
            Dim result As CLS_RecepcionPagosInfo = New CLS_RecepcionPagosInfo
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(m_BookName)
                If Not String.IsNullOrEmpty(Book) Then
                    Dim sSQL As String = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1} and OperacionBookId={2});", Book, OperationId, OperationBookId)
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        result = GetEntityObject(dt.Rows(0))
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps a top-level row and at once loads its payments, whose OperacionId equals this row's
        ''' NUM_DOC; the empty list assigned first is replaced straight away by the query result.
        ''' Null OperacionBookId and OperacionGenericId become 0, while OperacionId is read without
        ''' a null check.
        ''' </summary>
        Private Function GetEntityObject(ByVal row As DataRow) As CLS_RecepcionPagosInfo
            Dim result As CLS_RecepcionPagosInfo = Nothing
            If Not row Is Nothing Then
                result = New CLS_RecepcionPagosInfo
                result.Id = row("NUM_DOC")
                result.Version = row("Version").ToString
                result.Pagos = New List(Of CLS_Pago)
                result.Pagos = GetComplementoByOperationId2(result.Id)
                result.OperacionId = row("OperacionId")
                result.OperacionBookId = IIf(Not IsDBNull(row("OperacionBookId")), row("OperacionBookId"), 0)
                result.OperacionGenericId = IIf(Not IsDBNull(row("OperacionGenericId")), row("OperacionGenericId"), 0)
            End If
            Return result
        End Function

        ''' <summary>
        ''' Live payments whose OperacionId is the NUM_DOC of a top-level record, each loaded with
        ''' its documents and taxes.
        ''' </summary>
        Public Function GetComplementoByOperationId2(OperationId As Integer) As List(Of CLS_Pago)
            Dim result As New List(Of CLS_Pago)
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(Book) Then
                    Dim sSQL As String = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", Book, OperationId)
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            result.Add(GetEntityObject2(row))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps a payment row, putting defaults in place of nulls: empty text for most fields, 1
        ''' for TipoCambioP, and 0 for amounts, ids and IsGenerated. It then loads related documents
        ''' and tax groups by this payment's NUM_DOC, so each mapped payment costs two more queries
        ''' plus those of its tax children.
        ''' </summary>
        Private Function GetEntityObject2(ByVal row As DataRow) As CLS_Pago
            Dim result As CLS_Pago = Nothing
            If Not row Is Nothing Then
                result = New CLS_Pago
                result.Id = row("NUM_DOC")
                result.CuentaPago = IIf(IsDBNull(row("CuentaPago")), "", row("CuentaPago").ToString().Trim)
                result.FechaPago = IIf(IsDBNull(row("FechaPago")), "", row("FechaPago"))
                result.FormaDePagoP = IIf(IsDBNull(row("FormaDePagoP")), "", row("FormaDePagoP"))
                result.MonedaP = IIf(IsDBNull(row("MonedaP")), "", row("MonedaP"))
                ' IIf evaluates both arguments before choosing, which is harmless here because
                ' reading a null column does not throw; only the chosen value is assigned.
                result.TipoCambioP = IIf(IsDBNull(row("TipoCambioP")), "1", row("TipoCambioP"))
                result.Monto = IIf(IsDBNull(row("Monto")), "0", row("Monto"))
                result.NumOperacion = IIf(IsDBNull(row("NumOperacion")), "", row("NumOperacion"))
                result.RfcEmisorCtaOrd = IIf(IsDBNull(row("RfcEmisorCtaOrd")), "", row("RfcEmisorCtaOrd"))
                result.NomBancoOrdExt = IIf(IsDBNull(row("NomBancoOrdExt")), "", row("NomBancoOrdExt"))
                result.CtaOrdenante = IIf(IsDBNull(row("CtaOrdenante")), "", row("CtaOrdenante"))
                result.RfcEmisorCtaBen = IIf(IsDBNull(row("RfcEmisorCtaBen")), "", row("RfcEmisorCtaBen"))
                result.CtaBeneficiario = IIf(IsDBNull(row("CtaBeneficiario")), "", row("CtaBeneficiario"))
                result.TipoCadPago = IIf(IsDBNull(row("TipoCadPago")), "", row("TipoCadPago"))
                result.CertPago = IIf(IsDBNull(row("CertPago")), "", row("CertPago"))
                result.CadPago = IIf(IsDBNull(row("CadPago")), "", row("CadPago"))
                result.SelloPago = IIf(IsDBNull(row("SelloPago")), "", row("SelloPago"))
                result.Documentos = New List(Of CLS_DoctoRelacionado)
                result.Documentos = GetComplementoByOperationId3(result.Id)
                result.Impuestos = New List(Of CLS_Impuestos)
                result.Impuestos = GetComplementoByOperationId4(result.Id)
                result.RFC = IIf(IsDBNull(row("RFC")), "", row("RFC"))
                result.IsGenerated = IIf(IsDBNull(row("IsGenerated")), "0", row("IsGenerated"))
                result.ComprobanteId = IIf(IsDBNull(row("ComprobanteId")), "0", row("ComprobanteId"))
                result.ComprobanteBookId = IIf(IsDBNull(row("ComprobanteBookId")), "0", row("ComprobanteBookId"))
                result.OperacionId = IIf(IsDBNull(row("OperacionId")), "0", row("OperacionId"))
                result.TotalPropina = IIf(IsDBNull(row("TotalPropina")), "0", row("TotalPropina"))
                result.GranTotalPago = IIf(IsDBNull(row("GranTotalPago")), "0", row("GranTotalPago"))
                result.NoDeControl = IIf(IsDBNull(row("NoDeControl")), "", row("NoDeControl"))
            End If
            Return result
        End Function

        ''' <summary>
        ''' Live related documents whose OperacionId is the NUM_DOC of a payment.
        ''' </summary>
        Public Function GetComplementoByOperationId3(ByVal OperationId As Integer) As List(Of CLS_DoctoRelacionado)
            Dim result As New List(Of CLS_DoctoRelacionado)
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(m_BookName3)
                If Not String.IsNullOrEmpty(Book) Then
                    Dim sSQL As String = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", Book, OperationId)
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            result.Add(GetEntityObject3(row))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps a related-document row: text and amount columns go through ToString, so nulls
        ''' become empty strings; null TipoCambioDR and NumParcialidad become empty strings and null
        ''' tip and total columns become 0. IdDocumento and OperacionId are assigned without null
        ''' checks.
        ''' </summary>
        Private Function GetEntityObject3(ByVal row As DataRow) As CLS_DoctoRelacionado
            Dim result As CLS_DoctoRelacionado = Nothing
            If Not row Is Nothing Then
                result = New CLS_DoctoRelacionado
                result.Id = row("NUM_DOC")
                result.IdDocumento = row("IdDocumento")
                result.Serie = row("Serie").ToString
                result.Folio = row("Folio").ToString
                result.MonedaDR = row("MonedaDR").ToString
                result.TipoCambioDR = IIf(Not IsDBNull(row("TipoCambioDR")), row("TipoCambioDR"), "")
                result.MetodoDePagoDR = row("MetodoDePagoDR").ToString
                result.NumParcialidad = IIf(Not IsDBNull(row("NumParcialidad")), row("NumParcialidad"), "")
                result.ImpSaldoAnt = row("ImpSaldoAnt").ToString
                result.ImpPagado = row("ImpPagado").ToString
                result.ImpSaldoInsoluto = row("ImpSaldoInsoluto").ToString
                result.OperacionId = row("OperacionId")
                result.PropinaAnt = IIf(Not IsDBNull(row("PropinaAnt")), row("PropinaAnt"), "0")
                result.PropinaPagada = IIf(Not IsDBNull(row("PropinaPagada")), row("PropinaPagada"), "0")
                result.PropinaInsoluto = IIf(Not IsDBNull(row("PropinaInsoluto")), row("PropinaInsoluto"), "0")
                result.GranTotal = IIf(Not IsDBNull(row("GranTotal")), row("GranTotal"), "0")
                ' ?. only guards against Nothing; a DBNull value still goes through ToString and
                ' yields an empty string.
                result.ObjetoImpDR = row("ObjetoImpDR")?.ToString
            End If
            Return result
        End Function
        ''' <summary>
        ''' Differs from GetEntityObject3 only in passing MetodoDePagoDR, ImpSaldoAnt, ImpPagado and
        ''' ImpSaldoInsoluto as raw column objects rather than strings, so their conversion is left
        ''' to the property types.
        ''' </summary>
        Private Function GetEntityObj3(ByVal row As DataRow) As CLS_DoctoRelacionado
            Dim result As CLS_DoctoRelacionado = Nothing
            If Not row Is Nothing Then
                result = New CLS_DoctoRelacionado
                result.Id = row("NUM_DOC")
                result.IdDocumento = row("IdDocumento")
                result.Serie = row("Serie").ToString
                result.Folio = row("Folio").ToString
                result.MonedaDR = row("MonedaDR").ToString
                result.TipoCambioDR = IIf(Not IsDBNull(row("TipoCambioDR")), row("TipoCambioDR"), "")
                result.MetodoDePagoDR = row("MetodoDePagoDR")
                result.NumParcialidad = IIf(Not IsDBNull(row("NumParcialidad")), row("NumParcialidad"), "")
                result.ImpSaldoAnt = row("ImpSaldoAnt")
                result.ImpPagado = row("ImpPagado")
                result.ImpSaldoInsoluto = row("ImpSaldoInsoluto")
                result.OperacionId = row("OperacionId")
                result.PropinaAnt = IIf(Not IsDBNull(row("PropinaAnt")), row("PropinaAnt"), "0")
                result.PropinaPagada = IIf(Not IsDBNull(row("PropinaPagada")), row("PropinaPagada"), "0")
                result.PropinaInsoluto = IIf(Not IsDBNull(row("PropinaInsoluto")), row("PropinaInsoluto"), "0")
                result.GranTotal = IIf(Not IsDBNull(row("GranTotal")), row("GranTotal"), "0")
                result.ObjetoImpDR = row("ObjetoImpDR")?.ToString
            End If
            Return result
        End Function

        ''' <summary>
        ''' Live tax groups whose OperacionId is the NUM_DOC of a payment.
        ''' </summary>
        Public Function GetComplementoByOperationId4(ByVal OperationId As Integer) As List(Of CLS_Impuestos)
            Dim result As New List(Of CLS_Impuestos)
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(m_BookName4)
                If Not String.IsNullOrEmpty(Book) Then
                    Dim sSQL As String = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", Book, OperationId)
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            result.Add(GetEntityObject4(row))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps a tax-group row and loads its withholdings and transfers by the group's own
        ''' NUM_DOC; both totals are read without null checks.
        ''' </summary>
        Private Function GetEntityObject4(ByVal row As DataRow) As CLS_Impuestos
            Dim result As CLS_Impuestos = Nothing
            If Not row Is Nothing Then
                result = New CLS_Impuestos
                result.Id = row("NUM_DOC")
                result.TotalImpuestosRetenidos = row("TotalImpuestosRetenidos")
                result.TotalImpuestosTrasladados = row("TotalImpuestosTrasladados")
                result.Retenciones = New List(Of CLS_Retencion)
                result.Retenciones = GetComplementoByOperationId5(result.Id)
                result.Traslados = New List(Of CLS_Traslado)
                result.Traslados = GetComplementoByOperationId6(result.Id)
            End If
            Return result
        End Function
        ''' <summary>
        ''' Live withholdings whose OperacionId is the NUM_DOC of a tax group.
        ''' </summary>
        Public Function GetComplementoByOperationId5(ByVal OperationId As Integer) As List(Of CLS_Retencion)
            Dim result As New List(Of CLS_Retencion)
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(m_BookName5)
                If Not String.IsNullOrEmpty(Book) Then
                    Dim sSQL As String = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", Book, OperationId)
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            result.Add(GetEntityObject5(row))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Base and TasaOCuota are set only when not null, otherwise keeping the CLS_Retencion
        ''' defaults; Impuesto and Importe are assigned directly.
        ''' </summary>
        Private Function GetEntityObject5(ByVal row As DataRow) As CLS_Retencion
            Dim result As CLS_Retencion = Nothing
            If Not row Is Nothing Then
                result = New CLS_Retencion

                result.Id = row("NUM_DOC")
                result.Impuesto = row("Impuesto")
                result.Importe = row("Importe")
                If Not IsDBNull(row("Base")) Then
                    result.Base = Convert.ToDecimal(row("Base"))
                End If
                result.TipoFactor = row("TipoFactor")?.ToString
                If Not IsDBNull(row("TasaOCuota")) Then
                    result.TasaOCuota = Convert.ToDecimal(row("TasaOCuota"))
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Live transfers whose OperacionId is the NUM_DOC of a tax group.
        ''' </summary>
        Public Function GetComplementoByOperationId6(ByVal OperationId As Integer) As List(Of CLS_Traslado)
            Dim result As New List(Of CLS_Traslado)
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(m_BookName6)
                If Not String.IsNullOrEmpty(Book) Then
                    Dim sSQL As String = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", Book, OperationId)
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            result.Add(GetEntityObject6(row))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Unlike the withholding mapper, TipoFactor and TasaOCuota are assigned directly; only
        ''' Base is guarded against null.
        ''' </summary>
        Private Function GetEntityObject6(ByVal row As DataRow) As CLS_Traslado
            Dim result As CLS_Traslado = Nothing
            If Not row Is Nothing Then
                result = New CLS_Traslado
                result.Id = row("NUM_DOC")
                result.Impuesto = row("Impuesto")
                result.TipoFactor = row("TipoFactor")
                result.TasaOCuota = row("TasaOCuota")
                result.Importe = row("Importe")
                If Not IsDBNull(row("Base")) Then
                    result.Base = Convert.ToDecimal(row("Base"))
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Loads one payment by exact NUM_DOC without a num_doc &gt; 0 filter, so a removed payment
        ''' can still be read through its negative number. An unmatched id returns a new, empty
        ''' CLS_Pago.
        ''' </summary>
        Public Function GetComplementoByNumDoc(NumDoc As Integer) As CLS_Pago
            Try
                Dim result As CLS_Pago = New CLS_Pago
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(Book) Then
                    Dim sSQL As String = String.Format("select * from {0} where (NUM_DOC={1});", Book, NumDoc)
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        result = GetEntityObject2(dt.Rows(0))
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Same exact-NUM_DOC query as GetComplementoByNumDoc, returned as a list that is empty
        ''' when nothing matches.
        ''' </summary>
        Public Function GetComplementoByNumDocmMulti(NumDoc As Integer) As List(Of CLS_Pago)
            Dim result As New List(Of CLS_Pago)
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(Book) Then
                    Dim sSQL As String = String.Format("Select * From {0} Where NUM_DOC={1};", Book, NumDoc)
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            result.Add(GetEntityObject2(row))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Finds a payment's NUM_DOC from a NoControl in two hops: the dbENC table of BookId, or
        ''' the book of series PAG when that has no match, gives ComprobanteId and
        ''' ComprobanteBookId, and the payment book is then searched for that pair. Returns 0 when
        ''' either hop finds nothing.
        ''' </summary>
        Public Function GetNumDocByNoControl(NoControl As String, BookId As Integer) As Integer
            Dim resul As Integer = 0
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(Me.m_BookName2)
                If Not String.IsNullOrEmpty(Book) Then
                    Dim sSQL As String = String.Format("Select ComprobanteId, ComprobanteBookId from dbENC{0} where NoControl = '{1}' And ComprobanteId > 0 And Num_Doc > 0;", BookId, Replace(NoControl, "'", "''"))
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Dim Facturano = dt.Rows(0)("ComprobanteId")
                        Dim BookIdFac = dt.Rows(0)("ComprobanteBookId")
                        sSQL = String.Format("SELECT Num_Doc FROM {0} where ComprobanteId = {1} And ComprobanteBookId = {2}", Book, Facturano, BookIdFac)
                        dt = ExecuteDatatable(sSQL, Nothing, Nothing)
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                            Dim li As DataRow = dt.Rows(0)
                            resul = li("Num_Doc")
                        End If
                    Else
                        ' The PAG fallback runs only when the first book has no matching row, not
                        ' when the payment lookup after a first-book match comes up empty.
                        Dim dao As New BusinessLayer.CLS_SerieBAL
                        Dim obj2 As CLS_SerieInfo = dao.GetSeriesBySerie("PAG")
                        sSQL = String.Format("Select ComprobanteId, ComprobanteBookId from dbENC{0} where NoControl = '{1}' And ComprobanteId > 0 And Num_Doc > 0;", obj2.BookId, Replace(NoControl, "'", "''"))
                        dt = ExecuteDatatable(sSQL, Nothing, Nothing)
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                            Dim Facturano = dt.Rows(0)("ComprobanteId")
                            Dim BookIdFac = dt.Rows(0)("ComprobanteBookId")
                            sSQL = String.Format("SELECT Num_Doc FROM {0} where ComprobanteId = {1} And ComprobanteBookId = {2}", Book, Facturano, BookIdFac)
                            dt = ExecuteDatatable(sSQL, Nothing, Nothing)
                            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                                Dim li As DataRow = dt.Rows(0)
                                resul = li("Num_Doc")
                            End If
                        End If
                    End If
                End If
                Return resul
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Writes only Version, OperacionId and OperacionBookId, so OperacionGenericId is not set
        ''' here; returns InsertinBook's value unchanged.
        ''' </summary>
        Public Function Insert(ByVal RecepcionPagos As CLS_RecepcionPagosInfo) As Integer
            Try
                Dim fieldValueList As New List(Of CLS_FieldValues)
                With RecepcionPagos
                    fieldValueList.Add(New CLS_FieldValues("Version", .Version))
                    fieldValueList.Add(New CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.INT))
                    fieldValueList.Add(New CLS_FieldValues("OperacionBookId", .OperacionBookId, eBOOK.DataLayer.ModEnums.FieldType.INT))
                End With

                Dim resul As Integer = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookName, fieldValueList, Nothing, Me.ConnectionString)
                Return resul
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Rewrites only Version for the record with this Id; returns the Id when UpdateinBook
        ''' reports a value above 0, otherwise 0.
        ''' </summary>
        Public Function Update(ByVal RecepcionPagos As CLS_RecepcionPagosInfo) As Integer
            Try
                Dim li As New List(Of CLS_FieldValues)
                Dim resul As Integer

                With RecepcionPagos
                    li.Add(New CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.INT))
                    li.Add(New CLS_FieldValues("Version", .Version))
                End With

                resul = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookName, li, Nothing, RecepcionPagos.Id, Me.ConnectionString)
                Return IIf(resul > 0, RecepcionPagos.Id, 0)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Creates a payment row whose OperacionId must be the NUM_DOC of its top-level record for
        ''' GetComplementoByOperationId2 to find it. ComprobanteId, ComprobanteBookId and
        ''' IsGenerated are not written here; UpdatePagoGen and
        ''' UpdateComprobanteBookIdAndComprobanteId set them.
        ''' </summary>
        Public Function Insert2(ByVal Pago As CLS_Pago) As Integer
            Try
                Dim fieldValueList As New List(Of CLS_FieldValues)

                With Pago
                    fieldValueList.Add(New CLS_FieldValues("CuentaPago", .CuentaPago, eBOOK.DataLayer.ModEnums.FieldType.STRING))
                    ' FechaPago and CuentaPago carry explicit field types; the other fields go to
                    ' CLS_FieldValues without one.
                    fieldValueList.Add(New CLS_FieldValues("FechaPago", .FechaPago, eBOOK.DataLayer.ModEnums.FieldType.DATETIME))
                    fieldValueList.Add(New CLS_FieldValues("FormaDePagoP", .FormaDePagoP))
                    fieldValueList.Add(New CLS_FieldValues("MonedaP", .MonedaP))
                    fieldValueList.Add(New CLS_FieldValues("TipoCambioP", .TipoCambioP))
                    fieldValueList.Add(New CLS_FieldValues("Monto", .Monto))
                    fieldValueList.Add(New CLS_FieldValues("NumOperacion", .NumOperacion))
                    fieldValueList.Add(New CLS_FieldValues("RfcEmisorCtaOrd", .RfcEmisorCtaOrd))
                    fieldValueList.Add(New CLS_FieldValues("NomBancoOrdExt", .NomBancoOrdExt))
                    fieldValueList.Add(New CLS_FieldValues("CtaOrdenante", .CtaOrdenante))
                    fieldValueList.Add(New CLS_FieldValues("RfcEmisorCtaBen", .RfcEmisorCtaBen))
                    fieldValueList.Add(New CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario))
                    fieldValueList.Add(New CLS_FieldValues("TipoCadPago", .TipoCadPago))
                    fieldValueList.Add(New CLS_FieldValues("CertPago", .CertPago))
                    fieldValueList.Add(New CLS_FieldValues("CadPago", .CadPago))
                    fieldValueList.Add(New CLS_FieldValues("SelloPago", .SelloPago))
                    fieldValueList.Add(New CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.INT))
                    fieldValueList.Add(New CLS_FieldValues("RFC", .RFC))
                    fieldValueList.Add(New CLS_FieldValues("TotalPropina", .TotalPropina))
                    fieldValueList.Add(New CLS_FieldValues("GranTotalPago", .GranTotalPago))
                    fieldValueList.Add(New CLS_FieldValues("NoDeControl", .NoDeControl))
                End With

                Dim resul As Integer = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookName2, fieldValueList, Nothing, Me.ConnectionString)
                Return resul
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Rewrites the payment's fields but not OperacionId, RFC, NoDeControl or the invoice link,
        ''' which keep their stored values; returns the payment Id on success, otherwise 0.
        ''' </summary>
        Public Function Update2(ByVal Pago As CLS_Pago) As Integer
            Try
                Dim li As New List(Of CLS_FieldValues)
                Dim resul As Integer

                With Pago
                    li.Add(New CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.INT))
                    li.Add(New CLS_FieldValues("CuentaPago", .CuentaPago, eBOOK.DataLayer.ModEnums.FieldType.STRING))
                    li.Add(New CLS_FieldValues("FechaPago", .FechaPago, eBOOK.DataLayer.ModEnums.FieldType.DATETIME))
                    li.Add(New CLS_FieldValues("FormaDePagoP", .FormaDePagoP))
                    li.Add(New CLS_FieldValues("MonedaP", .MonedaP))
                    li.Add(New CLS_FieldValues("TipoCambioP", .TipoCambioP))
                    li.Add(New CLS_FieldValues("Monto", .Monto))
                    li.Add(New CLS_FieldValues("NumOperacion", .NumOperacion))
                    li.Add(New CLS_FieldValues("RfcEmisorCtaOrd", .RfcEmisorCtaOrd))
                    li.Add(New CLS_FieldValues("NomBancoOrdExt", .NomBancoOrdExt))
                    li.Add(New CLS_FieldValues("CtaOrdenante", .CtaOrdenante))
                    li.Add(New CLS_FieldValues("RfcEmisorCtaBen", .RfcEmisorCtaBen))
                    li.Add(New CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario))
                    li.Add(New CLS_FieldValues("TipoCadPago", .TipoCadPago))
                    li.Add(New CLS_FieldValues("CertPago", .CertPago))
                    li.Add(New CLS_FieldValues("CadPago", .CadPago))
                    li.Add(New CLS_FieldValues("SelloPago", .SelloPago))
                    li.Add(New CLS_FieldValues("TotalPropina", .TotalPropina))
                    li.Add(New CLS_FieldValues("GranTotalPago", .GranTotalPago))

                End With
                resul = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookName2, li, Nothing, Pago.Id, Me.ConnectionString)
                Return IIf(resul > 0, Pago.Id, 0)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' OperacionId must be the owning payment's NUM_DOC; GetComplementoByOperationId3,
        ''' SuprimirPago and DeleteDocrelPrepagos all find documents through it.
        ''' </summary>
        Public Function Insert3(ByVal Doc As CLS_DoctoRelacionado) As Integer
            Try
                Dim fieldValueList As New List(Of CLS_FieldValues)

                With Doc
                    fieldValueList.Add(New CLS_FieldValues("IdDocumento", .IdDocumento))
                    fieldValueList.Add(New CLS_FieldValues("Serie", .Serie))
                    fieldValueList.Add(New CLS_FieldValues("Folio", .Folio))
                    fieldValueList.Add(New CLS_FieldValues("MonedaDR", .MonedaDR))
                    fieldValueList.Add(New CLS_FieldValues("TipoCambioDR", .TipoCambioDR))
                    fieldValueList.Add(New CLS_FieldValues("MetodoDePagoDR", .MetodoDePagoDR))
                    fieldValueList.Add(New CLS_FieldValues("NumParcialidad", .NumParcialidad))
                    fieldValueList.Add(New CLS_FieldValues("ImpSaldoAnt", .ImpSaldoAnt))
                    fieldValueList.Add(New CLS_FieldValues("ImpPagado", .ImpPagado))
                    fieldValueList.Add(New CLS_FieldValues("ImpSaldoInsoluto", .ImpSaldoInsoluto))
                    fieldValueList.Add(New CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.INT))
                    fieldValueList.Add(New CLS_FieldValues("PropinaAnt", .PropinaAnt))
                    fieldValueList.Add(New CLS_FieldValues("PropinaPagada", .PropinaPagada))
                    fieldValueList.Add(New CLS_FieldValues("PropinaInsoluto", .PropinaInsoluto))
                    fieldValueList.Add(New CLS_FieldValues("GranTotal", .GranTotal))
                    fieldValueList.Add(New CLS_FieldValues("ObjetoImpDR", .ObjetoImpDR))
                End With

                Dim resul As Integer = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookName3, fieldValueList, Nothing, Me.ConnectionString)
                Return resul
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Returns UpdateinBook's raw value, not the Id as Update and Update2 do; OperacionId keeps
        ''' its stored value.
        ''' </summary>
        Public Function Update3(ByVal Doc As CLS_DoctoRelacionado) As Integer
            Try
                Dim li As New List(Of CLS_FieldValues)
                Dim resul As Integer

                With Doc
                    li.Add(New CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.INT))
                    li.Add(New CLS_FieldValues("IdDocumento", .IdDocumento))
                    li.Add(New CLS_FieldValues("Serie", .Serie))
                    li.Add(New CLS_FieldValues("Folio", .Folio))
                    li.Add(New CLS_FieldValues("MonedaDR", .MonedaDR))
                    li.Add(New CLS_FieldValues("TipoCambioDR", .TipoCambioDR))
                    li.Add(New CLS_FieldValues("MetodoDePagoDR", .MetodoDePagoDR))
                    li.Add(New CLS_FieldValues("NumParcialidad", .NumParcialidad))
                    li.Add(New CLS_FieldValues("ImpSaldoAnt", .ImpSaldoAnt))
                    li.Add(New CLS_FieldValues("ImpPagado", .ImpPagado))
                    li.Add(New CLS_FieldValues("ImpSaldoInsoluto", .ImpSaldoInsoluto))
                    li.Add(New CLS_FieldValues("PropinaAnt", .PropinaAnt))
                    li.Add(New CLS_FieldValues("PropinaPagada", .PropinaPagada))
                    li.Add(New CLS_FieldValues("PropinaInsoluto", .PropinaInsoluto))
                    li.Add(New CLS_FieldValues("GranTotal", .GranTotal))
                    li.Add(New CLS_FieldValues("ObjetoImpDR", .ObjetoImpDR))
                End With

                resul = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookName3, li, Nothing, Doc.Id, Me.ConnectionString)
                Return resul
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' OperacionId ties the tax group to its payment's NUM_DOC, which
        ''' GetComplementoByOperationId4 queries.
        ''' </summary>
        Public Function Insert4(ByVal Impuestos As CLS_Impuestos) As Integer
            Try
                Dim fieldValueList As New List(Of CLS_FieldValues)

                With Impuestos
                    fieldValueList.Add(New CLS_FieldValues("TotalImpuestosRetenidos", .TotalImpuestosRetenidos))
                    fieldValueList.Add(New CLS_FieldValues("TotalImpuestosTrasladados", .TotalImpuestosTrasladados))
                    fieldValueList.Add(New CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.INT))
                End With

                Dim resul As Integer = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookName4, fieldValueList, Nothing, Me.ConnectionString)
                Return resul
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Returns UpdateinBook's raw value; OperacionId keeps its stored value.
        ''' </summary>
        Public Function Update4(ByVal Impuestos As CLS_Impuestos) As Integer
            Try
                Dim li As New List(Of CLS_FieldValues)
                Dim resul As Integer

                With Impuestos
                    li.Add(New CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.INT))
                    li.Add(New CLS_FieldValues("TotalImpuestosRetenidos", .TotalImpuestosRetenidos))
                    li.Add(New CLS_FieldValues("TotalImpuestosTrasladados", .TotalImpuestosTrasladados))
                End With

                resul = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookName4, li, Nothing, Impuestos.Id, Me.ConnectionString)
                Return resul
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' OperacionId is the NUM_DOC of the owning tax group. Base and TasaOCuota are turned into
        ''' text with ToString before being passed with the INT field type.
        ''' </summary>
        Public Function Insert5(ByVal Retencion As CLS_Retencion) As Integer
            Try
                Dim fieldValueList As New List(Of CLS_FieldValues)

                With Retencion
                    fieldValueList.Add(New CLS_FieldValues("Impuesto", .Impuesto))
                    fieldValueList.Add(New CLS_FieldValues("Importe", .Importe))
                    fieldValueList.Add(New CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.INT))
                    fieldValueList.Add(New CLS_FieldValues("Base", .Base.ToString, eBOOK.DataLayer.ModEnums.FieldType.INT))
                    fieldValueList.Add(New CLS_FieldValues("TipoFactor", .TipoFactor.ToString))
                    fieldValueList.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota.ToString, eBOOK.DataLayer.ModEnums.FieldType.INT))
                End With

                Dim resul As Integer = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookName5, fieldValueList, Nothing, Me.ConnectionString)
                Return resul
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Returns UpdateinBook's raw value; OperacionId keeps its stored value.
        ''' </summary>
        Public Function Update5(ByVal Retencion As CLS_Retencion) As Integer
            Try
                Dim li As New List(Of CLS_FieldValues)
                Dim resul As Integer

                With Retencion
                    li.Add(New CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.INT))
                    li.Add(New CLS_FieldValues("Impuesto", .Impuesto))
                    li.Add(New CLS_FieldValues("Importe", .Importe))
                    li.Add(New CLS_FieldValues("Base", .Base.ToString, eBOOK.DataLayer.ModEnums.FieldType.INT))
                    li.Add(New CLS_FieldValues("TipoFactor", .TipoFactor.ToString))
                    li.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota.ToString, eBOOK.DataLayer.ModEnums.FieldType.INT))
                End With

                resul = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookName5, li, Nothing, Retencion.Id, Me.ConnectionString)
                Return resul
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' OperacionId is the NUM_DOC of the owning tax group, the key GetComplementoByOperationId6
        ''' queries.
        ''' </summary>
        Public Function Insert6(ByVal Traslado As CLS_Traslado) As Integer
            Try
                Dim fieldValueList As New List(Of CLS_FieldValues)

                With Traslado
                    fieldValueList.Add(New CLS_FieldValues("Impuesto", .Impuesto))
                    fieldValueList.Add(New CLS_FieldValues("TipoFactor", .TipoFactor))
                    fieldValueList.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota))
                    fieldValueList.Add(New CLS_FieldValues("Importe", .Importe))
                    fieldValueList.Add(New CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.INT))
                    fieldValueList.Add(New CLS_FieldValues("Base", .Base.ToString, eBOOK.DataLayer.ModEnums.FieldType.INT))

                End With
                Dim resul As Integer = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookName6, fieldValueList, Nothing, Me.ConnectionString)
                Return resul
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns UpdateinBook's raw value; OperacionId keeps its stored value.
        ''' </summary>
        Public Function Update6(ByVal Traslado As CLS_Traslado) As Integer
            Try
                Dim li As New List(Of CLS_FieldValues)
                Dim resul As Integer
                With Traslado
                    li.Add(New CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.INT))
                    li.Add(New CLS_FieldValues("Impuesto", .Impuesto))
                    li.Add(New CLS_FieldValues("TipoFactor", .TipoFactor))
                    li.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota))
                    li.Add(New CLS_FieldValues("Importe", .Importe))
                    li.Add(New CLS_FieldValues("Base", .Base.ToString, eBOOK.DataLayer.ModEnums.FieldType.INT))

                End With

                resul = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookName6, li, Nothing, Traslado.Id, Me.ConnectionString)
                Return resul
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Partial update that leaves date, form of payment, currency, amount and links untouched
        ''' and writes only the exchange rate, operation number, account and payment-chain fields;
        ''' returns PagoId on success, otherwise 0.
        ''' </summary>
        Public Function UpdatePago(ByVal PagoId As Integer, ByVal Pago As CLS_Pago) As Integer
            Try
                Dim li As New List(Of CLS_FieldValues)
                Dim resul As Integer
                With Pago
                    li.Add(New CLS_FieldValues("TipoCambioP", .TipoCambioP))
                    li.Add(New CLS_FieldValues("NumOperacion", .NumOperacion))
                    li.Add(New CLS_FieldValues("RfcEmisorCtaOrd", .RfcEmisorCtaOrd))
                    li.Add(New CLS_FieldValues("NomBancoOrdExt", .NomBancoOrdExt))
                    li.Add(New CLS_FieldValues("CtaOrdenante", .CtaOrdenante))
                    li.Add(New CLS_FieldValues("RfcEmisorCtaBen", .RfcEmisorCtaBen))
                    li.Add(New CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario))
                    li.Add(New CLS_FieldValues("TipoCadPago", .TipoCadPago))
                    li.Add(New CLS_FieldValues("CertPago", .CertPago))
                    li.Add(New CLS_FieldValues("CadPago", .CadPago))
                    li.Add(New CLS_FieldValues("SelloPago", .SelloPago))
                End With
                resul = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookName2, li, Nothing, PagoId, Me.ConnectionString)
                Return IIf(resul > 0, PagoId, 0)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Writes only TipoCambioDR and NumParcialidad of one related document and returns
        ''' UpdateinBook's raw value.
        ''' </summary>
        Public Function UpdateParcialidadDoc(DocId As Integer, Doc As CLS_DoctoRelacionado) As Integer
            Try
                Dim li As New List(Of CLS_FieldValues)
                With Doc
                    li.Add(New CLS_FieldValues("TipoCambioDR", .TipoCambioDR))
                    li.Add(New CLS_FieldValues("NumParcialidad", .NumParcialidad))
                End With
                Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookName3, li, Nothing, DocId, Me.ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' IIf clamps any non-positive UpdateinBook result to 0, so -1 comes back as 0.
        ''' </summary>
        Public Function UpdatePagoCuenta(PagoId As Integer, CuentaPago As String) As Integer
            Try
                Dim li As New List(Of CLS_FieldValues)
                Dim resul As Integer
                li.Add(New CLS_FieldValues("CuentaPago", CuentaPago))
                resul = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookName2, li, Nothing, PagoId, Me.ConnectionString)
                Return IIf(resul > 0, resul, 0)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Marks a payment as generated (IsGenerated 1) and records the invoice it produced and its
        ''' OperacionId; the ComprobanteId and ComprobanteBookId written here are what SuprimirPago,
        ''' EmailPago and the report lookups follow.
        ''' </summary>
        Public Function UpdatePagoGen(PagoId As Integer, ComprobanteId As Integer, ComprobanteBookId As Integer, OperacionId As Integer) As Integer
            Try
                Dim li As New List(Of CLS_FieldValues)
                Dim resul As Integer
                li.Add(New CLS_FieldValues("OperacionId", OperacionId, eBOOK.DataLayer.ModEnums.FieldType.INT))
                li.Add(New CLS_FieldValues("IsGenerated", 1))
                li.Add(New CLS_FieldValues("ComprobanteId", ComprobanteId))
                li.Add(New CLS_FieldValues("ComprobanteBookId", ComprobanteBookId))
                resul = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookName2, li, Nothing, PagoId, Me.ConnectionString)
                Return IIf(resul > 0, resul, 0)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Takes IsGenerated from the payment instead of forcing 1, and also rewrites Monto.
        ''' </summary>
        Public Function UpdatePagoGen(Pago As CLS_Pago, ComprobanteId As Integer, ComprobanteBookId As Integer, OperacionId As Integer) As Integer
            Try
                Dim li As New List(Of CLS_FieldValues)
                Dim resul As Integer
                li.Add(New CLS_FieldValues("OperacionId", OperacionId, eBOOK.DataLayer.ModEnums.FieldType.INT))
                li.Add(New CLS_FieldValues("IsGenerated", Pago.IsGenerated))
                li.Add(New CLS_FieldValues("ComprobanteId", ComprobanteId))
                li.Add(New CLS_FieldValues("ComprobanteBookId", ComprobanteBookId))
                li.Add(New CLS_FieldValues("Monto", Pago.Monto))

                resul = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookName2, li, Nothing, Pago.Id, Me.ConnectionString)
                Return IIf(resul > 0, resul, 0)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns False when the PagoEncabezado table already holds a processed, error-free header
        ''' with this NoDeControl, True otherwise. The query runs on ConnString rather than this
        ''' instance's connection, and the table name is fixed instead of being resolved from a
        ''' book; NoDeControl is ByRef but is not changed.
        ''' </summary>
        Public Function VerificaPago(ByRef NoDeControl As String, Optional ConnString As String = "") As Boolean
            Try
                Dim result As Object = True
                Dim strTABLAVENCABEZADO As String = "PagoEncabezado"
                Dim Sql As String
                Sql = String.Format("Select * From {0} Where FacturakProcesado = 1 And FacturakError = 0 And NoDeControl = '{1}'", strTABLAVENCABEZADO, Replace(NoDeControl, "'", "''"))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Sql, ConnString)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    result = False
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps a clave to its CuentaContable in the RecepcionPagosCuenta book; an unresolved book,
        ''' no match or a null value give the empty string.
        ''' </summary>
        Public Function VerificaCtaContable(ByRef CuentaPagoDefault As String) As String
            Dim resul As String = ""
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim BookPagoCuenta As String = obj.GetHeaderTableName("RecepcionPagosCuenta")
                If Not String.IsNullOrEmpty(BookPagoCuenta) Then
                    Dim sSQL As String = String.Format("Select CuentaContable From {0} Where Clave = '{1}'", BookPagoCuenta, Replace(CuentaPagoDefault, "'", "''"))
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        resul = IIf(IsDBNull(dt.Rows(0)("CuentaContable")), "", dt.Rows(0)("CuentaContable"))
                    End If
                End If
                Return resul
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Calls usp_RPT_VALIDANET_PAGOSRECIBIDAS with UUIDs pasted after exec, so the caller must
        ''' write the argument as a complete T-SQL literal.
        ''' </summary>
        Public Function GetComprobantesByUUIDs(ByVal UUIDs As String) As DataTable
            Try

                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString

                Dim ht As New Hashtable
                ' The empty literal '' is replaced by '''''', which T-SQL reads as a string of two
                ' quote characters, so the procedure receives the text '' rather than an empty
                ' string.
                If UUIDs = "''" Then
                    UUIDs = "''''''"
                End If
                ht.Add("@UUID", UUIDs)
                Dim tSQL As String
                tSQL = String.Format("exec usp_RPT_VALIDANET_PAGOSRECIBIDAS {0}", UUIDs)
                Dim dt As DataTable = ExecuteDatatable(tSQL, Nothing, Nothing)
                Return dt

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function QueryRepPagosRecibidos() As String

            Try
                Dim Resul As String = String.Empty
                Dim query As New Text.StringBuilder

                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim BookIdPago As String = obj.GetHeaderTableName(m_BookName2)
                Dim BookIdDocRel As String = obj.GetHeaderTableName(m_BookName3)
                Dim BookIdPagoTmp As String = obj.GetHeaderTableName("eFact_SRECPAG09")


                query.AppendLine("Declare @QUERY NVARCHAR(MAX)")
                query.AppendLine("Declare @IDDOCUMENTO NVARCHAR(50)")
                query.AppendLine("Declare @UUID_P NVARCHAR(50)")
                query.AppendLine("Declare @FECHAPAGO DATETIME")
                query.AppendLine("Declare @IMPPAGADO DECIMAL")
                query.AppendLine("Declare @FOLIOSERIES NVARCHAR(50)")
                query.AppendLine("Declare @FOLIONUMBER NVARCHAR(50)")
                query.AppendLine("Declare @ISCANCELLED BIT")

                query.AppendLine("Set @QUERY =''")
                query.AppendLine("Set @IDDOCUMENTO =''")
                query.AppendLine("Set @UUID_P =''")
                query.AppendLine("Set @FECHAPAGO =''")
                query.AppendLine("Set @IMPPAGADO =0")
                query.AppendLine("Set @FOLIOSERIES =''")
                query.AppendLine("Set @FOLIONUMBER =''")
                query.AppendLine("Set @ISCANCELLED =0")

                ' #DOCREL holds the payment/related-document pairs, #TEMP the invoices found per
                ' book and #CONCENTRADO the output rows; all three are dropped at the end of the
                ' batch.
                query.AppendLine("CREATE TABLE #TEMP (BOOKID INT, NUM_DOC INT, UUID NVARCHAR(50), INVOICEDATE DATETIME, FOLIOSERIES NVARCHAR(100), FOLIONUMBER NVARCHAR(100), ISCANCELLED BIT)")
                query.AppendLine("CREATE TABLE #CONCENTRADO (UUID NVARCHAR(50),PUUID NVARCHAR(50),PFECHA DATETIME, PIMPORTE Decimal,FOLIOSERIES NVARCHAR(50),FOLIONUMBER NVARCHAR(50),ISCANCELLED BIT,PBOOKID INT,PID INT)")
                query.AppendLine("CREATE TABLE  #DOCREL (IdDocumento NVARCHAR(100),FHA_ALTA DATETIME, ComprobanteId INT, ComprobanteBookId INT,ImpPagado FLOAT,FechaPago  DATETIME)")

                ' The IN list comes from @UUID by string concatenation, which is why this insert
                ' runs through SP_EXECUTESQL rather than as a static statement.
                query.AppendLine("Set @QUERY='INSERT INTO #DOCREL SELECT B.IDDOCUMENTO,A.FHA_ALTA, ISNULL(A.COMPROBANTEID, 0) AS COMPROBANTEID, ")
                query.AppendLine("ISNULL(A.COMPROBANTEBOOKID, 0) AS COMPROBANTEBOOKID, CAST(B.IMPPAGADO AS FLOAT) AS IMPPAGADO,A.FECHAPAGO ")
                query.AppendLine(String.Format("FROM {0} A LEFT JOIN {1} B On A.NUM_DOC = B.OPERACIONID WHERE B.IDDOCUMENTO In ('+@UUID+') AND A.NUM_DOC > 0'", BookIdPago, BookIdDocRel))
                query.AppendLine("EXECUTE SP_EXECUTESQL @QUERY")

                query.AppendLine("IF ((SELECT COUNT(*) FROM #DOCREL)>0) BEGIN ")

                query.AppendLine("Declare @COMPROBANTEBOOKID INT")
                query.AppendLine("Declare @COMPROBANTEID INT")
                query.AppendLine("set @COMPROBANTEBOOKID=0")
                query.AppendLine("Set @COMPROBANTEID =0")

                query.AppendLine("/*CURSOR PARA OBTENER PAGOS*/")
                ' The first cursor runs one dynamic INSERT per distinct invoice book, because the
                ' book id is part of the table name DBENC<id>.
                query.AppendLine("Declare #COMP_BOOKID CURSOR LOCAL")
                query.AppendLine(vbTab & "For SELECT DISTINCT COMPROBANTEBOOKID FROM #DOCREL")
                query.AppendLine(vbTab & "OPEN #COMP_BOOKID")
                query.AppendLine(vbTab & "FETCH #COMP_BOOKID INTO @COMPROBANTEBOOKID")
                query.AppendLine(vbTab & "While @@FETCH_STATUS=0")
                query.AppendLine(vbTab & "BEGIN")
                query.AppendLine(vbTab & vbTab & "IF ((SELECT COUNT(*) FROM #DOCREL WHERE COMPROBANTEBOOKID=@COMPROBANTEBOOKID)>0) BEGIN ")
                query.AppendLine(vbTab & vbTab & vbTab & "SET @QUERY='INSERT INTO #TEMP SELECT '+ CAST(@COMPROBANTEBOOKID AS NVARCHAR(50))+' AS BOOKID, C.NUM_DOC, C.UUID, C.INVOICEDATE, C.FOLIOSERIES, C.FOLIONUMBER, C.ISCANCELLED ")
                ' The folio join uses the received-payment series table resolved from
                ' eFact_SRECPAG09, but no column from it is copied into #TEMP.
                query.AppendLine(String.Format(vbTab & vbTab & "FROM DBENC'+CAST(@COMPROBANTEBOOKID AS NVARCHAR(50))+' C LEFT OUTER JOIN {0} OP ON C.FOLIONUMBER = OP.FOLIONUMBER AND C.FOLIOSERIES= OP.FOLIOSERIE WHERE C.NUM_DOC IN (SELECT COMPROBANTEID FROM #DOCREL WHERE COMPROBANTEBOOKID='+CAST(@COMPROBANTEBOOKID AS NVARCHAR(50))+')'", BookIdPagoTmp))
                query.AppendLine(vbTab & vbTab & "    EXECUTE SP_EXECUTESQL @QUERY")
                query.AppendLine(vbTab & vbTab & "END")
                query.AppendLine(vbTab & "FETCH #COMP_BOOKID INTO @COMPROBANTEBOOKID")
                query.AppendLine(vbTab & "END")
                query.AppendLine(vbTab & "CLOSE #COMP_BOOKID")
                query.AppendLine(vbTab & "DEALLOCATE #COMP_BOOKID")

                query.AppendLine(vbTab & "/*CURSOR PARA  RELACIONAR PAGOS CON FACTURAS*/")
                ' The second cursor pairs each related-document row with its invoice in #TEMP;
                ' rows whose invoice was not found are skipped, not written with blanks.
                query.AppendLine("DECLARE #COMP_REL CURSOR LOCAL")
                query.AppendLine(vbTab & vbTab & "FOR SELECT COMPROBANTEBOOKID,COMPROBANTEID,IDDOCUMENTO,ISNULL(IMPPAGADO,0),FECHAPAGO FROM #DOCREL")
                query.AppendLine("OPEN #COMP_REL")
                query.AppendLine("FETCH #COMP_REL INTO @COMPROBANTEBOOKID,@COMPROBANTEID,@IDDOCUMENTO,@IMPPAGADO,@FECHAPAGO")
                query.AppendLine("WHILE @@FETCH_STATUS=0")
                query.AppendLine("BEGIN")
                query.AppendLine(vbTab & "IF ((SELECT COUNT(*) FROM #TEMP WHERE BOOKID=@COMPROBANTEBOOKID And NUM_DOC=@COMPROBANTEID)>0) BEGIN ")
                query.AppendLine(vbTab & vbTab & "SELECT @UUID_P=ISNULL(UUID,''),@FOLIOSERIES=ISNULL(FOLIOSERIES,''),@FOLIONUMBER=ISNULL(FOLIONUMBER,''),@ISCANCELLED=ISNULL(ISCANCELLED,0) FROM #TEMP WHERE BOOKID=@COMPROBANTEBOOKID AND NUM_DOC=@COMPROBANTEID" & vbTab)
                query.AppendLine(vbTab & vbTab & "INSERT INTO #CONCENTRADO (UUID,PUUID ,PFECHA, PIMPORTE ,FOLIOSERIES ,FOLIONUMBER,ISCANCELLED ,PBOOKID ,PID )")
                query.AppendLine(vbTab & vbTab & "VALUES (@IDDOCUMENTO,@UUID_P,@FECHAPAGO,@IMPPAGADO,@FOLIOSERIES,@FOLIONUMBER,@ISCANCELLED,@COMPROBANTEBOOKID,@COMPROBANTEID)")
                query.AppendLine(" END")
                query.AppendLine(" FETCH #COMP_REL INTO @COMPROBANTEBOOKID,@COMPROBANTEID,@IDDOCUMENTO,@IMPPAGADO,@FECHAPAGO")
                query.AppendLine("END")
                query.AppendLine("CLOSE #COMP_REL")
                query.AppendLine("DEALLOCATE #COMP_REL")

                query.AppendLine("END")

                query.AppendLine("SELECT * FROM  #CONCENTRADO")
                query.AppendLine("DROP TABLE #DOCREL")
                query.AppendLine("DROP TABLE #TEMP")
                query.AppendLine("DROP TABLE #CONCENTRADO")

                Return query.ToString


            Catch ex As Exception

            End Try

        End Function

        ''' <summary>
        ''' Create-or-alter for SP_RPT_PAGOS_SUB2, using the placeholders of GetStoredProcedureSub
        ''' except the client book.
        ''' </summary>
        Public Sub GetStoredProcedureSubAlmacenDrogas()
            Dim _Result As String = My.Resources.SP_RPT_PAGOS_SUB2
            Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            obj.ConnectionString = Me.ConnectionString
            Dim BookId = obj.GetHeaderTableName(Me.BookName2)
            Dim BookId2 = obj.GetHeaderTableName(Me.BookName3)
            Dim BookId3 = obj.GetHeaderTableName("eFact_GralConfig")
            Dim BookId4 = obj.GetHeaderTableName("efact_Folios")
            If Not VerifyIfStoredExist("SP_RPT_PAGOS_SUB2") Then
                _Result = _Result.Replace("PagosP", BookId)
                _Result = _Result.Replace("PagosR", BookId2)
                _Result = _Result.Replace("ConFac", BookId3)
                _Result = _Result.Replace("ControlF", BookId4)
                _Result = _Result.Replace("GralConfig", BookId3)
                SqlHelper.ExecuteNonQuery(_Result, Me.ConnectionString)
            Else
                _Result = _Result.Replace("PagosP", BookId)
                _Result = _Result.Replace("PagosR", BookId2)
                _Result = _Result.Replace("ConFac", BookId3)
                _Result = _Result.Replace("ControlF", BookId4)
                _Result = _Result.Replace("GralConfig", BookId3)
                _Result = _Result.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
                SqlHelper.ExecuteNonQuery(_Result, Me.ConnectionString)
            End If

        End Sub

        ''' <summary>
        ''' Returns stamped, non-cancelled, live payment invoices from each invoice book that has
        ''' payments dated in the range, marked Valido and tagged with their BookId. The range only
        ''' chooses which books are scanned; rows inside a chosen book are filtered by operation
        ''' type, not by date.
        ''' </summary>
        Public Function GetComprobantesPagoByFechas(ByVal FHAINI As DateTime, ByVal FHAFIN As DateTime) As DataTable
            Try

                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim BookIdPagos As String = obj.GetHeaderTableName(m_BookName2)
                Dim BookIdfolios As String = obj.GetHeaderTableName("efact_Folios")

                Dim sSQL As New StringBuilder
                With sSQL
                    .AppendLine("DECLARE @OPERTYPE NVARCHAR(50)")
                    .AppendLine("DECLARE @BOOKOPERTYPE NVARCHAR(50)")
                    .AppendLine("DECLARE @queryOT NVARCHAR(1000)")
                    .AppendLine("DECLARE @BookIdPago INT")
                    .AppendLine("DECLARE @QUERY NVARCHAR(MAX)")
                    .AppendLine("DECLARE @BookIdRec int")
                    .AppendLine("CREATE TABLE #PAGO (NUM_DOC INT,FolioSeries NVARCHAR(50),FolioNumber NVARCHAR(50),CertificateSerialNumber NVARCHAR(200),InvoiceDate DATETIME,FechaTimbrado DATETIME ,OperationBookId INT,OperationId INT ,ReceptorRFC NVARCHAR(50),ReceptorName NVARCHAR(4000),UUID NVARCHAR(100), Valido BIT,BookId int)")
                    ' Block ids are read from DBCONF_BLOQ by name: eFact_OperType gives the
                    ' operation-type table and eFact_ReceivedCFD the received-invoice book
                    ' excluded below.
                    .AppendLine("SELECT @BOOKOPERTYPE = CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'eFact_OperType'")
                    .AppendLine("SELECT @BookIdRec = CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'eFact_ReceivedCFD'")
                    ' The PAGOS operation type is fetched through SP_EXECUTESQL with an output
                    ' parameter because its table name, dbENC plus the block id, is only known at
                    ' run time.
                    .AppendLine(String.Format("SET @queryOT = 'SELECT @OPERTYPEOUT = operationType FROM {0} where operationType = (Select NUM_DOC from dbENC' + @BOOKOPERTYPE + ' WHERE TypeDescription = ''PAGOS'')' ", BookIdfolios))
                    .AppendLine("EXECUTE SP_EXECUTESQL @queryOT,N'@OPERTYPEOUT nvarchar(50) output',@OPERTYPEOUT = @OPERTYPE output")
                    .AppendLine("SET @BookIdPago=0")
                    .AppendLine("DECLARE #SeriesPagos CURSOR LOCAL  ")
                    ' dateadd(dd, datediff(dd, 0, x), 0) drops the time of day, so both bounds
                    ' count as whole days and are inclusive; the dates are written as yyyy-MM-dd
                    ' literals.
                    .AppendLine(String.Format("FOR SELECT distinct COMPROBANTEBOOKID FROM {0} WHERE ComprobanteBookId <> @BookIdRec and dateadd(dd, datediff(dd, 0, FechaPago), 0) BETWEEN dateadd(dd, datediff(dd, 0,'{1}'), 0) and dateadd(dd, datediff(dd, 0, '{2}'), 0) AND COMPROBANTEID IS NOT NULL AND COMPROBANTEBOOKID IS NOT NULL", BookIdPagos, FHAINI.ToString("yyyy-MM-dd"), FHAFIN.ToString("yyyy-MM-dd")))
                    .AppendLine("OPEN #SeriesPagos ")
                    .AppendLine("FETCH #SeriesPagos INTO @BookIdPago")
                    .AppendLine("WHILE @@FETCH_STATUS=0  ")
                    .AppendLine("BEGIN")
                    .AppendLine("     SET @QUERY=N'INSERT INTO #PAGO SELECT NUM_DOC,FolioSeries,FolioNumber,CertificateSerialNumber,FHA_ALTA,FechaTimbrado,OperationBookId,OperationId,ReceptorRFC, ReceptorName,UUID,cast((1)as bit) as Valido, '+ CAST(@BookIdPago AS NVARCHAR(10)) +'  FROM DBENC'+ CAST(@BookIdPago AS NVARCHAR(10)) + ' WHERE  OperationType='+ @OPERTYPE + ' and num_doc>0 and IsCancelled =0 and isnull(UUID,'''')<>''''' ")
                    .AppendLine("     EXECUTE SP_EXECUTESQL @QUERY")
                    .AppendLine("     FETCH #SeriesPagos INTO @BookIdPago")
                    .AppendLine("END")
                    .AppendLine("CLOSE #SeriesPagos")
                    .AppendLine("DEALLOCATE #SeriesPagos  ")
                    .AppendLine("SELECT * from #PAGO")
                    .AppendLine("DROP TABLE #PAGO")
                End With
                Dim dt As DataTable = ExecuteDatatable(sSQL.ToString, Nothing, Nothing)
                Return dt
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Given an invoice id and its book, returns the NUM_DOC of one live payment pointing at
        ''' it, or 0.
        ''' </summary>
        Public Function GetComplementoByNumDocP(NumDoc As Integer, BookId As Integer) As Integer
            Try
                Dim _Result As Integer = 0
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(Book) Then
                    Dim sSQL As String = String.Format("select top 1 * from {0} where ComprobanteId= {1} and ComprobanteBookId={2} and (NUM_DOC>0);", Book, NumDoc, BookId)
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        _Result = dt.Rows(0)("Num_doc")
                    End If
                End If
                Return _Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Shares its name with the one-argument overload but matches ComprobanteBookId and
        ''' ComprobanteId instead of NUM_DOC, and does not filter removed rows.
        ''' </summary>
        Public Function GetComplementoByNumDocmMulti(NumDoc As Integer, BookId As Integer) As List(Of CLS_Pago)
            Dim result As New List(Of CLS_Pago)
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(Book) Then
                    Dim sSQL As String = String.Format("select * from {0} where ComprobanteBookId={1} and ComprobanteId = {2};", Book, BookId, NumDoc)
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            result.Add(GetEntityObject2(row))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Create-or-alter for the SP_RPT_Fact_Pagos script, checked under the name
        ''' SP_RPT_FACTURAS_PAGO; the ALTER branch is taken only when an object of that name exists.
        ''' </summary>
        Public Sub GetStoredProcedureFactPAG()
            Dim _Result As String = My.Resources.SP_RPT_Fact_Pagos
            Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            obj.ConnectionString = Me.ConnectionString
            Dim BookId = obj.GetHeaderTableName(Me.BookName2)
            Dim BookId2 = obj.GetHeaderTableName(Me.BookName3)
            Dim BookId3 = obj.GetHeaderTableName("efact_Folios")

            If Not VerifyIfStoredExist("SP_RPT_FACTURAS_PAGO") Then
                _Result = _Result.Replace("PagosP", BookId)
                _Result = _Result.Replace("PagosR", BookId2)
                _Result = _Result.Replace("ControlF", BookId3)
                SqlHelper.ExecuteNonQuery(_Result, Me.ConnectionString)
            Else
                _Result = _Result.Replace("PagosP", BookId)
                _Result = _Result.Replace("PagosR", BookId2)
                _Result = _Result.Replace("ControlF", BookId3)
                _Result = _Result.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
                SqlHelper.ExecuteNonQuery(_Result, Me.ConnectionString)
            End If
        End Sub

        Public Function GetStoredProcedurePagAnt(Anio As String, Mes As String) As DataTable
            Try
                Dim resul As DataTable = Nothing
                Dim _Result As String = My.Resources.SP_RPT_PAGOSEMITIDOSEXCEL.ToString
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim BookId2 = obj.GetHeaderTableName(Me.BookName2)
                Dim BookId3 = obj.GetHeaderTableName(Me.BookName3)
                Dim BookId4 = obj.GetHeaderTableName("efact_Folios")
                Dim BookId5 = obj.GetHeaderTableName("eFact_GralConfig")
                _Result = _Result.Replace("PAGOSPAGO", BookId2)
                _Result = _Result.Replace("DOCTOREL", BookId3)
                _Result = _Result.Replace("EFACT_FOLIOS", BookId4)
                _Result = _Result.Replace("CONF_FACTURAK", BookId5)
                ' Markers are replaced in sequence over the whole text, so a value inserted
                ' earlier that contains a later marker would itself be rewritten.
                _Result = _Result.Replace("@AN_ACT", Anio)
                _Result = _Result.Replace("@MES", Mes)
                resul = SqlHelper.ExecuteDatatable(_Result, Me.ConnectionString)
                Return resul
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Received-payments counterpart of GetStoredProcedurePagAnt, also filling in the received
        ''' series, received-invoice and received-series books.
        ''' </summary>
        Public Function GetStoredProcedurePagAntRECPAG(Anio As String, Mes As String) As DataTable
            Try
                Dim resul As DataTable = Nothing
                Dim _Result As String = My.Resources.SP_RPT_PAGOSRECIBIDOSEXCEL.ToString
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim BookId2 = obj.GetHeaderTableName(Me.BookName2)
                Dim BookId3 = obj.GetHeaderTableName(Me.BookName3)
                Dim BookId4 = obj.GetHeaderTableName("eFact_SRECPAG09")
                Dim BookId5 = obj.GetHeaderTableName("eFact_ReceivedCFD")
                Dim BookId6 = obj.GetHeaderTableName("eFact_SRecibidas09")
                _Result = _Result.Replace("PAGOSPAGO", BookId2)
                _Result = _Result.Replace("DOCTOREL", BookId3)
                _Result = _Result.Replace("SRECPAG09", BookId4)
                _Result = _Result.Replace("RECEIVEDCFD", BookId5)
                _Result = _Result.Replace("SRECIBIDAS09", BookId6)
                _Result = _Result.Replace("@AN_ACT", Anio)
                _Result = _Result.Replace("@MES", Mes)
                resul = SqlHelper.ExecuteDatatable(_Result, Me.ConnectionString)
                Return resul
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Create-or-alter for the received invoices-by-payment script, checked under the name
        ''' SP_VALIDANET_FACTURAS_PAGOS_RECIBIDOS.
        ''' </summary>
        Public Sub GetStoredProcedureFactRECPAG()
            Dim _Result As String = My.Resources.SP_VALIDANET_FACTURASXPAGOS_RECIBIDOS
            Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            obj.ConnectionString = Me.ConnectionString
            Dim BookId = obj.GetHeaderTableName(Me.BookName2)
            Dim BookId2 = obj.GetHeaderTableName(Me.BookName3)
            Dim BookId3 = obj.GetHeaderTableName("eFact_SRECPAG09")
            Dim BookId4 = obj.GetHeaderTableName("eFact_ReceivedCFD")
            If Not VerifyIfStoredExist("SP_VALIDANET_FACTURAS_PAGOS_RECIBIDOS") Then
                _Result = _Result.Replace("PagosP", BookId)
                _Result = _Result.Replace("PagosR", BookId2)
                _Result = _Result.Replace("PreRECPAG", BookId3)
                _Result = _Result.Replace("PreRECFACT", BookId4)

                SqlHelper.ExecuteNonQuery(_Result, Me.ConnectionString)
            Else
                _Result = _Result.Replace("PagosP", BookId)
                _Result = _Result.Replace("PagosR", BookId2)
                _Result = _Result.Replace("PreRECPAG", BookId3)
                _Result = _Result.Replace("PreRECFACT", BookId4)
                _Result = _Result.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")

                SqlHelper.ExecuteNonQuery(_Result, Me.ConnectionString)
            End If
        End Sub

        ''' <summary>
        ''' Create-or-alter for SP_RPT_FACTURAS_PAGO_ALM_DROGAS; of the general-configuration
        ''' placeholders only GralConfig is replaced in this script.
        ''' </summary>
        Public Sub GetStoredProcedureFACxPAGSubAlmacenDrogas()
            Dim _Result As String = My.Resources.SP_RPT_FACTURAS_PAGO_ALM_DROGAS
            Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            obj.ConnectionString = Me.ConnectionString
            Dim BookId = obj.GetHeaderTableName(Me.BookName2)
            Dim BookId2 = obj.GetHeaderTableName(Me.BookName3)
            Dim BookId3 = obj.GetHeaderTableName("eFact_GralConfig")
            Dim BookId4 = obj.GetHeaderTableName("efact_Folios")
            If Not VerifyIfStoredExist("SP_RPT_FACTURAS_PAGO_ALM_DROGAS") Then
                _Result = _Result.Replace("PagosP", BookId)
                _Result = _Result.Replace("PagosR", BookId2)
                _Result = _Result.Replace("ControlF", BookId4)
                _Result = _Result.Replace("GralConfig", BookId3)
                SqlHelper.ExecuteNonQuery(_Result, Me.ConnectionString)
            Else
                _Result = _Result.Replace("PagosP", BookId)
                _Result = _Result.Replace("PagosR", BookId2)
                _Result = _Result.Replace("ControlF", BookId4)
                _Result = _Result.Replace("GralConfig", BookId3)
                _Result = _Result.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
                SqlHelper.ExecuteNonQuery(_Result, Me.ConnectionString)
            End If
        End Sub

        ''' <summary>
        ''' Lists pre-payment documents not yet generated (IsGenerated = 0) from every active folio
        ''' series of the PAGOS operation type, with their payment details joined from the payment
        ''' book. Returns Nothing, not an empty table, when none exist.
        ''' </summary>
        Public Function GetPrepagosXEmitir() As DataTable
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim BookIdpagos As String = obj.GetHeaderTableName(m_BookName2)
                Dim BookIdFolios As String = obj.GetHeaderTableName("efact_Folios")

                Dim Query As String = String.Empty
                Query &= "DECLARE @BOOKNAME AS NVARCHAR(50)" & vbCrLf
                Query &= "DECLARE @OPERTYPE NVARCHAR(50)" & vbCrLf
                Query &= "DECLARE @queryOT NVARCHAR(2000)" & vbCrLf
                Query &= "DECLARE @BookIdPago INT" & vbCrLf
                Query &= "DECLARE @Seriepago nvarchar(20)" & vbCrLf
                Query &= "DECLARE @QUERY AS NVARCHAR(MAX)" & vbCrLf
                Query &= "SET @BookIdPago=0" & vbCrLf
                Query &= "Set @Seriepago=''" & vbCrLf
                Query &= "SET @QUERY=''" & vbCrLf
                Query &= "CREATE TABLE #PREPAGOS(Num_Doc INT,FolioSeries NVARCHAR(50), Fecha DATETIME,RFC NVARCHAR(50),RazonSocial NVARCHAR(1000),CuentaPago NVARCHAR(50),FormaDePagoP NVARCHAR(10),MonedaP NVARCHAR(10),TipoDeCambioP FLOAT,Monto FLOAT,NoControl nvarchar(50))" & vbCrLf
                ' Here the operation-type table is found through dbMaestra.tab_enc of the active
                ' eFact_OperType block, unlike GetComprobantesPagoByFechas, which builds dbENC
                ' plus the block id.
                Query &= "SELECT @BOOKNAME=tab_enc FROM dbMaestra m inner join dbconf_bloq b ON m.cve_bloq = b.cve_bloq WHERE b.estatus = 'A' and b.des_bloq = 'eFact_OperType'" & vbCrLf
                Query &= String.Format("SET @queryOT = 'SELECT @OPERTYPEOUT = operationType FROM {0} where operationType = (Select NUM_DOC from ' + @BOOKNAME + ' WHERE TypeDescription = ''PAGOS'')' ", BookIdFolios) & vbCrLf
                Query &= "EXECUTE SP_EXECUTESQL @queryOT,N'@OPERTYPEOUT nvarchar(50) output',@OPERTYPEOUT = @OPERTYPE output" & vbCrLf
                Query &= "DECLARE #SeriesPagos CURSOR LOCAL " & vbCrLf
                Query &= String.Format("FOR SELECT  F.BookId,F.Series FROM {0} F   where F.active=1 and F.num_doc>0 and F.operationType=@OPERTYPE", BookIdFolios) & vbCrLf
                Query &= "OPEN #SeriesPagos " & vbCrLf
                Query &= "FETCH #SeriesPagos INTO @BookIdPago,@Seriepago" & vbCrLf
                Query &= "WHILE @@FETCH_STATUS=0" & vbCrLf
                Query &= "BEGIN  " & vbCrLf
                ' The payment row is joined by ComprobanteBookId = the document's CVE_BLOQ and
                ' ComprobanteId = its NUM_DOC; the left join keeps documents that have no payment
                ' row, with null payment fields and a TipoDeCambioP of 1.
                Query &= String.Format("    SET @QUERY = N'INSERT INTO #PREPAGOS SELECT P.NUM_DOC,P.FolioSerie,P.InvoiceDate,P.RFC,P.RazonSocial,PP.CuentaPago,PP.FormaDePagoP,PP.MonedaP,ISNULL(PP.TipoCambioP,1),PP.Monto,P.NoControl from DBENC'+CAST(@BookIdPago AS NVARCHAR(10)) +' P left outer join {0} PP on PP.ComprobanteBookId=P.CVE_BLOQ and PP.ComprobanteId= P.NUM_DOC", BookIdpagos) & vbCrLf
                Query &= "                 WHERE P.IsGenerated=0 AND P.num_doc>0' " & vbCrLf
                Query &= "    EXECUTE SP_EXECUTESQL @QUERY" & vbCrLf
                Query &= "    FETCH #SeriesPagos INTO @BookIdPago,@Seriepago " & vbCrLf
                Query &= "END" & vbCrLf
                Query &= "CLOSE #SeriesPagos " & vbCrLf
                Query &= "DEALLOCATE #SeriesPagos" & vbCrLf
                Query &= "SELECT * from #PREPAGOS" & vbCrLf
                Query &= "DROP TABLE #PREPAGOS " & vbCrLf


                Dim dt As DataTable = ExecuteDatatable(Query.ToString, Nothing, Nothing)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Return dt
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Hides all live payments attached to one document (ComprobanteBookId, ComprobanteId) and
        ''' then their related documents by negating NUM_DOC. Returns 1 when payments were found and
        ''' 0 otherwise; the two updates run as separate commands, not inside one transaction.
        ''' </summary>
        Public Function DeletePagosPagoPrepago(BookId As Integer, OperacionId As Integer) As Integer
            Dim bookid2 As String
            Dim sqlupdate As String
            Dim ListPagos As String = String.Empty
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                bookid2 = obj.GetHeaderTableName(Me.m_BookName2)
                If Not String.IsNullOrEmpty(bookid2) Then
                    Dim sSQL As String = String.Format("Select num_doc From {0} where ComprobanteBookId={1} and ComprobanteId={2} and num_doc>0", bookid2, BookId, OperacionId)
                    Dim dr As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dr IsNot Nothing AndAlso dr.Rows.Count > 0 Then
                        For Each rw As DataRow In dr.Rows
                            ListPagos = ListPagos & String.Format("{0},", rw("num_doc"))
                        Next
                        ' Payments 5 and 9 build 5,9, with a trailing comma that Mid drops to
                        ' leave 5,9 for the IN list.
                        ListPagos = Mid(ListPagos, 1, ListPagos.Length - 1)
                        ' The ids are collected before this update because afterwards the num_doc
                        ' > 0 filter would no longer find them.
                        sqlupdate = String.Format("update {0} set num_doc=(num_doc*(-1)) where ComprobanteBookId={1} and ComprobanteId={2} and num_doc>0", bookid2, BookId, OperacionId)
                        ExecuteNonQuery(sqlupdate, Nothing, Nothing)
                        DeleteDocrelPrepagos(ListPagos)
                        Return 1
                    End If

                End If
                Return 0
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' ListaPagosPago is pasted into IN ( ), so it must be a non-empty comma list of payment
        ''' ids. num_doc &gt; 0 stops a repeated call from turning -5 back into 5. Returns the
        ''' affected count, or 0 when the book is unresolved, since the function then ends without a
        ''' Return.
        ''' </summary>
        Public Function DeleteDocrelPrepagos(ListaPagosPago As String) As Integer
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim bookid3 As String = obj.GetHeaderTableName(Me.m_BookName3)
                If Not String.IsNullOrEmpty(bookid3) Then
                    Dim sqlUpdate = String.Format("update {0} set num_doc=(num_doc*(-1)) where OperacionID in ({1}) and num_doc>0", bookid3, ListaPagosPago)
                    Dim i As Integer = ExecuteNonQuery(sqlUpdate, Nothing, Nothing)
                    Return i
                End If

            Catch Ex As Exception
                Throw Ex
            End Try
        End Function

        ''' <summary>
        ''' All live payments that point at one document, each fully loaded; the list is empty when
        ''' none exist.
        ''' </summary>
        Public Function GetComplementoByPrepago(BookId As Integer, OperacionId As Integer) As List(Of CLS_Pago)
            Dim objCLS As New CLS_Pago
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim bookid2 As String = obj.GetHeaderTableName(Me.m_BookName2)
                Dim lista As New List(Of CLS_Pago)
                If Not String.IsNullOrEmpty(bookid2) Then
                    Dim sSQL As String = String.Format("select * from {0} where ComprobanteBookId={1} and ComprobanteId={2} and num_doc>0;", bookid2, BookId, OperacionId)
                    Dim dt As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each li As DataRow In dt.Rows
                            objCLS = GetEntityObject2(li)
                            lista.Add(objCLS)
                        Next
                    End If
                End If
                Return lista
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Links live payment ID to a document; returns True once the statement has run, even if no
        ''' row matched, and False on any exception.
        ''' </summary>
        Public Function UpdateComprobanteBookIdAndComprobanteId(ByVal ID As Integer, ByVal BookId As Integer, ByVal ComprobanteId As Integer) As Boolean
            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                Dim Book As String = obj.GetHeaderTableName(Me.m_BookName2)

                Dim sSQL As String = String.Format("update {0} set ComprobanteBookId={1} , ComprobanteId={2} where num_doc>0 and Num_doc={3}", Book, BookId, ComprobanteId, ID)

                ExecuteNonQuery(sSQL, Nothing, Nothing)
                Return True
            Catch Ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Checks a proposed installment for invoice UUID against the latest recorded one and
        ''' returns the concatenated Spanish messages of the failed checks, or an empty string when
        ''' all pass or no earlier installment exists. The latest is chosen by highest
        ''' NumParcialidad, then ImpSaldoAnt, then FHA_ALTA, among related documents whose paying
        ''' invoice exists and is not cancelled.
        ''' </summary>
        Public Function GetValidaCantidadesPagadas(UUID As String, ImpPagado As Decimal, ImpSaldoAnt As Decimal, ImpSaldoInsoluto As Decimal, Parcialidad As Integer) As String

            Dim BookIdDocRel As String
            Dim BookIdPago As String
            Dim CheckSaldoInsoluto As String

            Try
                Dim obj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                obj.ConnectionString = Me.ConnectionString
                BookIdDocRel = obj.GetHeaderTableName(m_BookName3)
                BookIdPago = obj.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(BookIdDocRel) AndAlso Not String.IsNullOrEmpty(BookIdPago) Then

                    Dim sSQL As New StringBuilder
                    With sSQL
                        .AppendLine(String.Format("create table #TMPSaldos (FHA_ALTA datetime,ImpPagado nvarchar(50), ComprobanteId nvarchar(50), comprobanteBookId nvarchar(50),NumParcialidad int,ImpSaldoAnt nvarchar(50), ImpSaldoInsoluto nvarchar(50) )"))
                        ' Only live related documents for this UUID are gathered, each with the
                        ' payment's invoice ids so the next batch can check that invoice.
                        .AppendLine(String.Format("insert into #TMPSaldos select doc.FHA_ALTA, isnull(doc.ImpPagado,0), pago.ComprobanteId ,pago.ComprobanteBookId, doc.NumParcialidad,doc.ImpSaldoAnt, doc.ImpSaldoInsoluto  from {0} doc inner join {1}  pago on doc.OperacionID = pago.NUM_DOC", BookIdDocRel, BookIdPago))
                        .AppendLine(String.Format("where doc.num_doc > 0 and doc.IdDocumento='{0}'", Replace(UUID, "'", "''")))
                        .AppendLine(String.Format("select * from #TMPSaldos"))
                        .AppendLine(String.Format("drop table #TMPSaldos"))
                    End With

                    Dim dt As DataTable = ExecuteDatatable(sSQL.ToString, Nothing, Nothing)
                    Dim dtTotalPagado As DataTable
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                        sSQL = New StringBuilder
                        With sSQL
                            .AppendLine(String.Format("create table #TMP2 (Saldo nvarchar(50),FHA_ALTA datetime,NumParcialidad int,ImpSaldoAnt nvarchar(50), ImpSaldoInsoluto nvarchar(50) )"))
                            For Each dr As DataRow In dt.Rows
                                Dim objFac As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book() With {.ConnectionString = Me.ConnectionString}
                                Dim infoFac As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = objFac.GetBook(Convert.ToInt32(dr("comprobanteBookId")))
                                ' Each row is copied into #TMP2 only when its payment's invoice
                                ' exists in the CLS_Book header table and is not cancelled; the
                                ' amounts are spliced in as text.
                                .AppendLine(String.Format("insert into #TMP2 select {0},'{1}',{2},{3},{4} from {5} where Num_doc={6} and isnull(IsCancelled,0) = 0", dr("ImpPagado"), Convert.ToDateTime(dr("FHA_ALTA")).ToString("yyyy-MM-dd HH: mm:ss"), dr("NumParcialidad"), dr("ImpSaldoAnt"), dr("ImpSaldoInsoluto"), infoFac.HeaderTableName, dr("ComprobanteId")))
                            Next
                            ' The top row after this ordering is the installment the new one is
                            ' compared with.
                            .AppendLine(String.Format("select top 1 Saldo,FHA_ALTA,NumParcialidad,ImpSaldoAnt,ImpSaldoInsoluto from #TMP2 order by NumParcialidad desc,ImpSaldoAnt  desc,FHA_ALTA desc"))
                            .AppendLine(String.Format("drop table #TMP2"))
                        End With

                        dtTotalPagado = ExecuteDatatable(sSQL.ToString(), Nothing, Nothing)
                    End If

                    CheckSaldoInsoluto = ""
                    If dtTotalPagado IsNot Nothing AndAlso dtTotalPagado.Rows.Count > 0 Then

                        ' Worked example: installment 2 left 500 unpaid, and a new installment 3
                        ' with ImpSaldoAnt 500, ImpPagado 200 and ImpSaldoInsoluto 300 passes
                        ' every check. ImpSaldoAnt 450 fails this check and, since 300 > 450 -
                        ' 200, also the first balance check; ImpSaldoInsoluto 350 fails both
                        ' balance checks.
                        If ImpSaldoAnt <> Convert.ToDecimal(dtTotalPagado.Rows(0)("ImpSaldoInsoluto")) Then
                            CheckSaldoInsoluto = "El saldo anterior no coincide con el saldo insoluto de la parcialidad anterior. "
                        End If
                        ' Flags a payment larger than either the previous unpaid balance or the
                        ' stated ImpSaldoAnt.
                        If ImpPagado > Convert.ToDecimal(dtTotalPagado.Rows(0)("ImpSaldoInsoluto")) Or ImpPagado > ImpSaldoAnt Then
                            CheckSaldoInsoluto = CheckSaldoInsoluto & "El saldo anterior no coincide con el saldo insoluto de la parcialidad anterior. "
                        End If
                        If ImpSaldoInsoluto > (ImpSaldoAnt - ImpPagado) Then
                            CheckSaldoInsoluto = CheckSaldoInsoluto & "El saldo insoluto no cuadra con el calculo importe anterior menos importe pagado."
                        End If
                        If ImpSaldoInsoluto > (Convert.ToDecimal(dtTotalPagado.Rows(0)("ImpSaldoInsoluto")) - ImpPagado) Then
                            CheckSaldoInsoluto = CheckSaldoInsoluto & "El saldo insoluto no cuadra con el calculo importe anterior menos importe pagado, de la parcialidad anterior. "
                        End If
                        ' The new installment number must be strictly greater than the previous
                        ' one, so an equal number fails too.
                        If Not Parcialidad > Convert.ToInt32(dtTotalPagado.Rows(0)("NumParcialidad")) Then
                            CheckSaldoInsoluto = CheckSaldoInsoluto & "El Num. Parcialidad no puede ser menor o igual ala parcialidad anterior. "
                        End If
                        Return CheckSaldoInsoluto
                    Else
                        Return ""
                    End If
                End If
                Return ""
            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class

End Namespace
